Friend Class cObjectFactory

#Region "Model object factory "
    Public Shared Function _
        NewModelObject _
        (ByVal classType As String) As cModelBase

        ' The type name must resolve through Type.GetType: a plain name is searched only in the
        ' calling assembly and mscorlib. An unresolved name gives Nothing and CreateInstance
        ' throws. The type needs a public parameterless constructor, and a type that is not a
        ' cModelBase fails the DirectCast.
        Return DirectCast(Activator.CreateInstance(System.Type.GetType(classType)), cModelBase)

    End Function

    Public Shared Sub _
        NewModelObject(Of T As cModelBase) _
        (ByVal classType As String, ByRef value As T)

        value = DirectCast(Activator.CreateInstance(System.Type.GetType(classType)), T)

    End Sub
#End Region

#Region "Utility object factory "
    Public Shared Function _
        NewUtilityObject _
        (ByVal classType As String) As cUtilityBase

        Return DirectCast(Activator.CreateInstance(System.Type.GetType(classType)), cUtilityBase)

    End Function

    Public Shared Sub _
        NewUtilityObject(Of T As cUtilityBase) _
        (ByVal classType As String, ByRef value As T)

        value = DirectCast(Activator.CreateInstance(System.Type.GetType(classType)), T)

    End Sub

#End Region

#Region "Any object factory "
    Public Shared Function _
        NewObjectAny _
        (ByVal classType As String) As Object

        Return Activator.CreateInstance(System.Type.GetType(classType))

    End Function


#End Region

End Class
