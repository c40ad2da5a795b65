' Adds a name to a cUtilityBase and tells an owning container about name changes. When Container
' is assigned, the object walks up the container chain and remembers the first one that implements
' IUpdate. The Name setter calls that container's UpdateName while the old name is still in place,
' then stores the new one. Copying and reading set the name field directly, so they never notify a
' container. The nested attribute classes tie the property-grid attributes on Name to this class.
Imports Cc = ZENLELIX.Common

''' <summary>
''' Still MustInherit, so concrete classes must supply Clone.
''' </summary>
Public MustInherit _
Class cUtilityNamed
    Inherits _
        cUtilityBase

#Region " Constructors "

#Region " NameNew() "

    Public Sub New()

        MyClass.New(True)

    End Sub

#End Region

#Region " NameNew(ByVal DoInitialize As Boolean) "

    Public Sub New(ByVal DoInitialize As Boolean)

        MyBase.New(False)
        ' Cleared before Initialize, so there is no name-change link until a Container is
        ' assigned.
        m_IUpdate = Nothing
        If DoInitialize Then
            Initialize()
        End If

    End Sub

#End Region

#Region " NameInitializeMeFrom(ByVal value as cUtilityNamed) "

    Protected Overrides Sub _
       InitializeMeFrom(ByVal value As cUtilityBase)

        MyBase.InitializeMeFrom(value)

        If Not value Is Nothing Then
            Dim aNamed = TryCast(value, cUtilityNamed)
            If Not aNamed Is Nothing Then
                With aNamed
                    ' Copied into the field rather than through Name, so no container is told
                    ' about a copy's name.
                    m_Name = .m_Name
                End With
                Exit Sub
            End If
        End If

        ' Value not nothing but cast failed
        '   or value = nothing:
        m_Name = ""

    End Sub

#End Region

#End Region

#Region " Members "
    Private Const s_ClassVersion As Integer = 1
    Private Const CategoryName As String = "Name\5"
#End Region

#Region "Propertes"

#Region "Name"
''' <summary>
''' cUtilityNamed.cDescription and the other short names resolve to the nested attribute classes
''' below, because Visual Basic lets attribute names drop the Attribute suffix.
''' </summary>
<cUtilityNamed.cDescription("Item name"), _
 cUtilityNamed.cCategory(CategoryName), _
 System.ComponentModel.ReadOnly(False), _
 cUnit(cDisplayUnit.eType.TextRegular, _
          cUnitAttribute.eCheckMin.None, _
          cUnitAttribute.eCheckMax.None, 0, 0, 0), _
 System.ComponentModel.Browsable(True), _
 cUtilityNamed.cDisplayName("Name")> _
    Public Property _
        Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            ' UpdateName runs while m_Name still holds the old name, so the container can find the
            ' item by it. If UpdateName throws, the name is not changed. Because name is ByRef,
            ' any value the container writes back is what gets stored.
            If Not m_IUpdate Is Nothing Then
                m_IUpdate.UpdateName(Me, value)
            End If
            m_Name = value
        End Set
    End Property
    Private m_Name As String


#End Region

#Region "Container"
<System.ComponentModel.ReadOnly(False), _
 System.ComponentModel.Browsable(False)> _
   Public Overrides Property _
        Container() As Cc.cUtilityBase
        Get
            Return MyBase.Container
        End Get
        Set(ByVal value As Cc.cUtilityBase)
            ' The base setter runs first, so a second owner throws before the update link changes.
            MyBase.Container = value

            ' Get the container for updates.
            Dim temp As Cc.cUtilityBase = value
            m_IUpdate = Nothing
            Do Until temp Is Nothing
                ' Example: an item owned by a collection that does not implement IUpdate, inside a
                ' container that does, gets the outer container as its IUpdate. If no container in
                ' the chain implements IUpdate, or Container is Nothing, the link stays Nothing
                ' and Name changes notify no one.
                If TypeOf temp Is cUtilityNamed.IUpdate Then
                    m_IUpdate = CType(temp, cUtilityNamed.IUpdate)
                    Exit Do
                End If
                temp = temp.Container
            Loop
        End Set
    End Property
    Private m_IUpdate As cUtilityNamed.IUpdate


#End Region

#End Region

#Region " Interface IUpdate "

    Public Interface IUpdate
        ' UpdateName() is used by the Name property.
        Sub _
           UpdateName(ByVal item As cUtilityNamed, ByRef name As String)
    End Interface

#End Region


#Region "IStreamWriteRead"

#Region "Read"

    Public Overrides Sub Read( _
            ByVal stream As IStreamRead)

        If stream Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        With stream

            Const MethodName As String = "Read"
            .ReadStart()

            Dim ReadVersion As Integer
            .Read("s_ClassVersion", ReadVersion)
            If ReadVersion > s_ClassVersion Then
                Throw New cException(cException.eType.UnknownVersion)
            End If

            ' Version 1 members
            If ReadVersion = 1 Then

                MyBase.Read(stream)

                ' Read directly into the field, so loading a name does not call UpdateName.
                .Read("m_Name", m_Name)

            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            .ReadEnd()

        End With

    End Sub

#End Region

#Region "Write"

    Public Overrides Sub Write( _
            ByVal stream As IStreamWrite)

        If stream Is Nothing Then
            Throw New cException(cException.eType.NullPointer)
        End If

        With stream

            Const MethodName As String = "Write"
            .WriteStart(Me.GetType.ToString())

            ' Version 1 members
            .Write("s_ClassVersion", s_ClassVersion)
            MyBase.Write(stream)
            .Write("m_Name", m_Name)

            .WriteEnd()

        End With

    End Sub

#End Region

#End Region

#Region " Shadowed Custom Attribute Classes "

    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute

        Public Sub New( _
                ByVal [Description] As String)

            MyBase.New(Description)

        End Sub
        ''' <summary>
        ''' Each nested attribute reports cUtilityNamed through MyType.
        ''' </summary>
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cUtilityNamed)
            End Get
        End Property

    End Class

    Public Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute

        Public Sub New( _
       ByVal CategoryData As String)

            MyBase.New(CategoryData)

        End Sub
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cUtilityNamed)
            End Get
        End Property

    End Class

    Public Class cDisplayNameAttribute
        Inherits ZENLELIX.Common.cDisplayNameAttribute

        Public Sub New( _
                ByVal DisplayText As String)

            MyBase.New(DisplayText)

        End Sub
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cUtilityNamed)
            End Get
        End Property


    End Class

    Public Class cTableAttribute
        Inherits ZENLELIX.Common.cTableAttribute

        Public Sub New( _
                ByVal DefaultUserFieldName As String, _
                Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)

            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)

        End Sub
        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cUtilityNamed)
            End Get
        End Property


    End Class

#End Region

End Class
