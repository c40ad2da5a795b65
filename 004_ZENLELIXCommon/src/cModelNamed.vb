' Adds a name and selection flags to cModelBase. When the Container is set, the setter walks up
' the parent chain and remembers the nearest ancestor that implements IUpdate. Each later Name
' assignment is passed to that ancestor by reference before it is stored, so the ancestor can
' change the name. The name is saved in a versioned block that nests the base block, but the
' selection flags are not saved. The attribute and conversion overrides forward to cModelBase.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ZENLELIX.xForm

Public MustInherit Class cModelNamed
    Inherits cModelBase
    ''' <summary>
    ''' Version of this class's own block. Read accepts only this exact value.
    ''' </summary>
    Private Const s_ClassVersion As Int32 = 1
    '
    Private m_Name As String
    ''' <summary>
    ''' Read resets this to False, so a loaded item always starts unselected.
    ''' </summary>
    Private m_Selected As Boolean
    ''' <summary>
    ''' Neither read nor written, so a loaded object keeps whatever value it already had.
    ''' </summary>
    Private m_PreviousSelection As Boolean
    ''' <summary>
    ''' Nearest ancestor implementing IUpdate, found by the Container setter. It is Nothing when
    ''' there is no container or no such ancestor, and InitializeMeFrom does not copy it.
    ''' </summary>
    Private m_IUpdate As IUpdate
    '
    Friend Interface IUpdate
        ''' <summary>
        ''' Called before the name is stored. The name is passed ByRef, so the implementer can
        ''' change the text that ends up in m_Name.
        ''' </summary>
        Sub UpdateName(ByVal item As cModelNamed, ByRef name As String)
    End Interface
    '
    Private Const CategoryName As String = "Name\5"
    '
    '==================================================================================================================

#Region " New "
    Public Sub New()
        Me.New(True)
    End Sub
    '
    Public Sub New(ByVal DoInitialize As Boolean)
        ' Base initialization is deferred so that Initialize below runs once through this class's
        ' override.
        MyBase.New(False)
        '
        m_IUpdate = Nothing
        '
        If DoInitialize Then
            Initialize()
        End If
    End Sub
    '
    Public Sub New(ByVal value As cModelNamed)
        MyBase.New(False)
        Me.InitializeMeFrom(CType(value, cModelBase))
    End Sub
    '
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        Dim ToCopy As cModelNamed
        '
        MyBase.InitializeMeFrom(value)
        If value IsNot Nothing Then
            ToCopy = TryCast(value, cModelNamed)
            ' Name and both selection flags are copied only from another cModelNamed. Any other
            ' source keeps the base's GUID and Alive but gets an empty, unselected name.
            If ToCopy IsNot Nothing Then
                m_Name = ToCopy.m_Name
                m_Selected = ToCopy.m_Selected
                m_PreviousSelection = ToCopy.m_PreviousSelection
                Exit Sub
            End If
        End If
        'Should only arrive here if Constructing
        m_Name = ""
        m_Selected = False
        m_PreviousSelection = False
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' The same nested attribute types as cModelBase, redeclared so that the cModelNamed.cTable,
    ''' cDescription, cDisplayName and cCategory usages below find them here. MyType still returns
    ''' cModelBase.
    ''' </summary>
    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute
        '
        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub
        '
        Protected Overrides ReadOnly Property MyType As Type
            Get
                Return GetType(cModelBase)
            End Get
        End Property
    End Class
    '
    Public Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute
        '
        Public Sub New(ByVal CategoryData As String)
            MyBase.New(CategoryData)
        End Sub
        '
        Protected Overrides ReadOnly Property MyType As Type
            Get
                Return GetType(cModelBase)
            End Get
        End Property
    End Class
    '
    Public Class cDisplayNameAttribute
        Inherits ZENLELIX.Common.cDisplayNameAttribute
        '
        Public Sub New(ByVal DisplayText As String)
            MyBase.New(DisplayText)
        End Sub
        '
        Protected Overrides ReadOnly Property MyType As Type
            Get
                Return GetType(cModelBase)
            End Get
        End Property
    End Class
    '
    Public Class cTableAttribute
        Inherits ZENLELIX.Common.cTableAttribute
        '
        Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
        End Sub
        '
        Protected Overrides ReadOnly Property MyType As Type
            Get
                Return GetType(cModelBase)
            End Get
        End Property
    End Class
    '
    <cModelNamed.cTable("Name", True)> _
    <cModelNamed.cDescription("Item name")> _
    <System.ComponentModel.Browsable(True)> _
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None)> _
    <System.ComponentModel.ReadOnly(False)> _
    <cModelNamed.cDisplayName("Name")> _
    <cModelNamed.cCategory(CategoryName)> _
    Public Overridable Property Name() As String
        Get
            Return (m_Name)
        End Get
        Set(ByVal value As String)
            ' The owner sees the new name first and may rewrite it through the ByRef argument. The
            ' possibly changed value is what gets stored.
            If m_IUpdate IsNot Nothing Then
                m_IUpdate.UpdateName(Me, value)
            End If
            m_Name = value
        End Set
    End Property
    '
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property Selected() As Boolean
        Get
            Return (m_Selected)
        End Get
        Set(ByVal value As Boolean)
            m_Selected = value
        End Set
    End Property
    '
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property PreviousSelection() As Boolean
        Get
            Return (m_PreviousSelection)
        End Get
        Set(ByVal value As Boolean)
            m_PreviousSelection = value
        End Set
    End Property
    '
    <System.ComponentModel.ReadOnly(False)> _
    <System.ComponentModel.Browsable(False)> _
    Public Overrides Property Container() As cModelBase
        Get
            Return (MyBase.Container)
        End Get
        Set(ByVal value As cModelBase)
            Dim p As cModelBase
            '
            MyBase.Container = value
            '
            p = value
            ' The lookup is cleared first, so setting Nothing, or a chain with no IUpdate, leaves
            ' none. The search starts at the new container itself, so a direct parent that
            ' implements IUpdate wins.
            Me.m_IUpdate = Nothing
            Do While p IsNot Nothing
                If TypeOf p Is IUpdate Then
                    Me.m_IUpdate = CType(p, IUpdate)
                    Exit Property
                End If
                p = p.Container
            Loop
        End Set
    End Property
#End Region

#Region " Read/Write "
    Public Overrides Sub Read(ByVal stream As IStreamRead)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)
        '
        Dim scriptVersion As Int32
        '
        With stream
            .ReadStart()
            '
            .Read("s_ClassVersion", scriptVersion)
            If scriptVersion > s_ClassVersion Then
                Throw New cException(cException.eType.UnknownVersion)
            ElseIf scriptVersion = s_ClassVersion Then
                ' The base block is nested right after the version, in the same order Write uses.
                MyBase.Read(stream)
                .Read("m_Name", m_Name)
                m_Selected = False
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If
            .ReadEnd()
        End With
    End Sub
    '
    Public Overrides Sub Write(ByVal stream As IStreamWrite)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)
        '
        With stream
            .WriteStart(Me.GetType.ToString)
            .Write("s_ClassVersion", s_ClassVersion)
            MyBase.Write(stream)
            ' Only the name is saved here; Selected and PreviousSelection are not written.
            .Write("m_Name", m_Name)
            .WriteEnd()
        End With
    End Sub
#End Region

#Region " Attributes "
    Protected Overrides Sub SetAttributes(Optional ByVal PropertyName As String = "", Optional ByVal setAttributesFor As eSetAttributesFor = eSetAttributesFor.PropertyGrid)
        Dim UnderConstruction As Boolean
        '
        UnderConstruction = False
        If Not UnderConstruction Then
            ' UnderConstruction is set to False just above, so this always forwards to the base.
            MyBase.SetAttributes(PropertyName, setAttributesFor)
        End If
    End Sub
    '
    'NOTE: There will be times when property values are set by something other than a control (form load)
    'NOTE: SPECIFIC ITEMS SHOULD BE UPDATED
    Public Overrides Sub UpdateValues(Optional ByVal PropertyName As String = "", Optional ByVal oldValue As Object = Nothing)
        Dim UnderConstruction As Boolean
        '
        UnderConstruction = False
        If Not UnderConstruction Then
            ' Forwards the property name, but passes Nothing to the base instead of oldValue.
            MyBase.UpdateValues(PropertyName, Nothing)
        End If
    End Sub
    '
    Public Overrides Function ConvertTo(ByVal PropertyName As String, ByVal PropertyValue As Object, ByVal ConvertUnits As Boolean, ByVal ShowFormatted As Boolean, Optional ByVal MyUnitsType As cDisplayUnit.eType = Nothing) As Object
        Return (MyBase.ConvertTo(PropertyName, PropertyValue, ConvertUnits, ShowFormatted, MyUnitsType))
    End Function
    '
    Public Overrides Function ConvertFrom(ByVal PropertyName As String, ByVal Value As Object, ByVal ConvertUnits As Boolean, Optional ByVal MyUnitsType As cDisplayUnit.eType = Nothing, Optional ByVal MyEnumType As Type = Nothing) As Object
        Return (MyBase.ConvertFrom(PropertyName, Value, ConvertUnits, MyUnitsType, MyEnumType))
    End Function
    '
    Public Overrides Sub GetDescriptionList(ByVal PropertyName As String, ByRef DescriptionList() As String, Optional ByRef SortType As cComboBoxEditor.eSortType = cComboBoxEditor.eSortType.None)
        Call MyBase.GetDescriptionList(PropertyName, DescriptionList, SortType)
    End Sub
    '
#End Region

End Class
