Friend Class cObjectFactory

#Region "Model object factory "
    Public Shared Function _
        NewModelObject _
        (ByVal classType As String) As cModelBase

        ' The type name is resolved by FindType. An unresolved name gives Nothing and
        ' CreateInstance throws. The type needs a public parameterless constructor, and a type
        ' that is not a cModelBase fails the DirectCast.
        Return DirectCast(Activator.CreateInstance(FindType(classType)), cModelBase)

    End Function

    Public Shared Sub _
        NewModelObject(Of T As cModelBase) _
        (ByVal classType As String, ByRef value As T)

        value = DirectCast(Activator.CreateInstance(FindType(classType)), T)

    End Sub
#End Region

#Region "Utility object factory "
    Public Shared Function _
        NewUtilityObject _
        (ByVal classType As String) As cUtilityBase

        Return DirectCast(Activator.CreateInstance(FindType(classType)), cUtilityBase)

    End Function

    Public Shared Sub _
        NewUtilityObject(Of T As cUtilityBase) _
        (ByVal classType As String, ByRef value As T)

        value = DirectCast(Activator.CreateInstance(FindType(classType)), T)

    End Sub

#End Region

    ''' <summary>
    ''' A full type name as the streams write it (Type.ToString), looked up in this library and
    ''' mscorlib, then in every loaded assembly, so a caller's own model classes are found too.
    ''' </summary>
    Private Shared Function FindType(ByVal classType As String) As System.Type
        If System.Type.GetType(classType) IsNot Nothing Then Return System.Type.GetType(classType)
        For Each MyAssembly As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            If MyAssembly.GetType(classType) IsNot Nothing Then Return MyAssembly.GetType(classType)
        Next
        Return Nothing
    End Function

#Region "Any object factory "
    Public Shared Function _
        NewObjectAny _
        (ByVal classType As String) As Object

        Return Activator.CreateInstance(FindType(classType))

    End Function


#End Region

End Class
