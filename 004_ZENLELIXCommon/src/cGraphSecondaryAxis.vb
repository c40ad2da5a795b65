' Models a secondary graph axis, the items shown on it (a primary-axis value paired with text),
' and a typed collection of those items, all on the cModelBase pattern of construction, copying,
' cloning and versioned stream I/O. The axis owns a label and an item collection; copying goes
' through their copy constructors and a cloned font, and after both copying and reading the axis
' sets itself as their Container. Each class's Read takes a version number first, rejects values
' above its own constant, then lets the base read before its own fields. Write emits the same
' sequence, so the two field orders must stay identical. Property attributes drive how the
' property grid shows each value.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports ZENLELIX.Units

''' <summary>
''' ExpandableObjectConverter lets a property grid open the axis into its child properties instead
''' of showing it as one value.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class cGraphSecondaryAxis
    Inherits cModelBase

#Region " Construction I Destruction "

    ''' <summary>
    ''' Written first by Write and checked first by Read; raising it means adding a matching branch
    ''' in Read or old streams fail.
    ''' </summary>
    Const s_ClassVersion As Integer = 1

#Region " Construction "

    ''' <summary>
    ''' Passes True so the base Initialize runs and the axis starts with usable values.
    ''' </summary>
    Public Sub New()
        MyClass.New(True)
    End Sub

    ''' <summary>
    ''' The base is built with False so it doesn't initialize itself. With DoInitialize False, every
    ''' field stays at its type default, including a Nothing label and collection, until
    ''' InitializeMeFrom or Read fills it.
    ''' </summary>
    Public Sub New(ByVal DoInitialize As Boolean)
        MyBase.New(False)

        If DoInitialize Then Initialize()
    End Sub

    ''' <summary>
    ''' A Nothing source still yields a valid axis, because InitializeMeFrom then falls back to the
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal value As cGraphSecondaryAxis)
        MyBase.New(False)

        InitializeMeFrom(value)
    End Sub

    ''' <summary>
    ''' The copy constructor builds a new label, font and item collection, so edits to the clone
    ''' don't reach the source.
    ''' </summary>
    Public Overrides Function Clone() As cModelBase
        Return New cGraphSecondaryAxis(Me)
    End Function

    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        MyBase.InitializeMeFrom(value)

        ' Stays True when value is Nothing or of another type, so the default block below runs in
        ' those cases.
        Dim DoInit As Boolean = True

        If value Is Nothing = False Then
            Dim qOther As cGraphSecondaryAxis = TryCast(value, cGraphSecondaryAxis)
            If qOther Is Nothing = False Then
                DoInit = False

                m_Label = qOther.m_Label
                ' Replaces the shared reference with a copy so both axes don't edit one label; a
                ' Nothing label stays Nothing.
                If m_Label Is Nothing = False Then m_Label = New cGraphLabel(m_Label)
                m_AxisScaleFont = qOther.m_AxisScaleFont
                ' Font.Clone returns Object, so Option Strict needs the CType back to Font.
                If m_AxisScaleFont Is Nothing = False Then m_AxisScaleFont = CType(m_AxisScaleFont.Clone, Font)
                ' Color is a structure, so plain assignment already gives an independent value.
                m_AxisScaleTextColor = qOther.m_AxisScaleTextColor
                m_AxisData = qOther.m_AxisData
                If m_AxisData Is Nothing = False Then m_AxisData = New cGraphSecondaryAxisDataCollection(m_AxisData)
                m_Visible = qOther.m_Visible
                m_ReplacesPrimaryAxis = qOther.m_ReplacesPrimaryAxis
                m_TicLength = qOther.m_TicLength
                m_MouseTolerance = qOther.m_MouseTolerance
            End If
        End If

        If DoInit Then
            m_Label = New cGraphLabel
            ' Default scale font is Arial at 8 points.
            m_AxisScaleFont = New Font("Arial", 8)
            m_AxisScaleTextColor = Color.Black
            m_AxisData = New cGraphSecondaryAxisDataCollection
            m_Visible = False
            m_ReplacesPrimaryAxis = False
            ' Defaults are a 5 pixel tic and a zero mouse tolerance.
            m_TicLength = 5
            m_MouseTolerance = 0
        End If

        ' Runs on both the copy and the default path, so the owned children point at this axis and
        ' not at the source they were copied from.
        If m_Label Is Nothing = False Then m_Label.Container = Me
        If m_AxisData Is Nothing = False Then m_AxisData.Container = Me

    End Sub

#End Region


#End Region

#Region " Serialization "

#Region " Read "

    ''' <summary>
    ''' Fields are read in the same order Write emits them; on an exception partway through, fields
    ''' already read keep their new values.
    ''' </summary>
    Public Overrides Sub Read(ByVal stream As IStreamRead)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        Dim ClassVersion As Integer

        With stream
            .ReadStart()

            '---------- Class Version 
            .Read("s_ClassVersion", ClassVersion)
            ' A newer stream is rejected before any field is touched. For example, version 2
            ' throws here, while 0 passes this test and throws in the Else below.
            If ClassVersion > s_ClassVersion Then Throw New cException(cException.eType.UnknownVersion)

            ' Only version 1 is understood; each future version needs its own branch here.
            If ClassVersion = 1 Then

                '---------- Base Class
                MyBase.Read(stream)

                '----------  class
                .Read("m_Label", m_Label)

                ' Names and order must match Write; swapping two Read lines would load values into
                ' the wrong fields.
                .Read("m_AxisScaleFont", m_AxisScaleFont)
                .Read("m_AxisScaleTextColor", m_AxisScaleTextColor)
                .Read("m_AxisData", m_AxisData)
                .Read("m_Visible", m_Visible)
                .Read("m_ReplacesPrimaryAxis", m_ReplacesPrimaryAxis)
                .Read("m_TicLength", m_TicLength)
                .Read("m_MouseTolerance", m_MouseTolerance)
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            .ReadEnd()
        End With

        ' The label and data read above are new objects; point them back at this axis.
        If m_Label Is Nothing = False Then m_Label.Container = Me
        If m_AxisData Is Nothing = False Then m_AxisData.Container = Me

    End Sub

#End Region

#Region " Write "

    ''' <summary>
    ''' The output is version, then base data, then fields in the fixed order Read expects.
    ''' </summary>
    Public Overrides Sub Write(ByVal stream As IStreamWrite)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        With stream
            ' Tags the block with the full runtime type name.
            .WriteStart(Me.GetType.ToString)
            .Write("s_ClassVersion", s_ClassVersion)

            '---------- Base Class
            MyBase.Write(stream)

            ' The cast to cModelBase selects the stream overload for model objects, so the label
            ' is written as a nested object.
            .Write("m_Label", CType(m_Label, cModelBase))

            .Write("m_AxisScaleFont", m_AxisScaleFont)
            .Write("m_AxisScaleTextColor", m_AxisScaleTextColor)
            .Write("m_AxisData", CType(m_AxisData, cModelBase))
            .Write("m_Visible", m_Visible)
            .Write("m_ReplacesPrimaryAxis", m_ReplacesPrimaryAxis)
            .Write("m_TicLength", m_TicLength)
            .Write("m_MouseTolerance", m_MouseTolerance)

            .WriteEnd()
        End With
    End Sub

#End Region

#End Region

#Region "  Data  "

    ''' <summary>
    ''' Owned by the axis; copy and Read both set its Container to this axis.
    ''' </summary>
    Private m_Label As cGraphLabel


    Private m_AxisScaleFont As Font
    Private m_AxisScaleTextColor As Color
    Private m_AxisData As cGraphSecondaryAxisDataCollection
    Private m_Visible As Boolean
    Private m_ReplacesPrimaryAxis As Boolean
    Private m_TicLength As Integer

    ''' <summary>
    ''' Measured in axis units, not pixels.
    ''' </summary>
    Private m_MouseTolerance As Double

#End Region

#Region " Properties "

#Region " Public "
    ''' <summary>
    ''' Under this class, these attribute names resolve first to the nested attribute classes
    ''' declared further down, not directly to the common ones.
    ''' </summary>
    <cDescription("Sets secondary axis label properties")> _
    <cCategory("Default")> _
    <Browsable(True)> _
    <cDisplayName("Label")> _
    Public Property Label() As cGraphLabel
        Get
            Label = m_Label
        End Get
        Set(ByVal Value As cGraphLabel)
            m_Label = Value
        End Set
    End Property

    <cCategory("Default")> _
            <Browsable(True)> _
    <cDisplayName("Axis Scale Data Font")> _
    <cDescription("Sets secondary axis scale data font properties")> _
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
    Public Property AxisScaleFont() As Font
        Get
            AxisScaleFont = m_AxisScaleFont
        End Get
        Set(ByVal Value As Font)
            m_AxisScaleFont = Value
        End Set
    End Property

    <cCategory("Default")> _
            <Browsable(True)> _
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
    <cDisplayName("Axis Scale Data Color")> _
    <cDescription("Sets secondary axis scale data text color")> _
    Public Property AxisScaleTextColor() As Color
        Get
            AxisScaleTextColor = m_AxisScaleTextColor
        End Get
        Set(ByVal Value As Color)
            m_AxisScaleTextColor = Value
        End Set
    End Property

    <cCategory("Default")> _
            <Browsable(True)> _
    <cDescription("Sets secondary axis data which consists of pairs of primary axis values and text labels")> _
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
    <cDisplayName("Axis Data")> _
    Public Property AxisData() As cGraphSecondaryAxisDataCollection
        Get
            AxisData = m_AxisData
        End Get
        Set(ByVal Value As cGraphSecondaryAxisDataCollection)
            m_AxisData = Value
        End Set
    End Property

    <cCategory("Default")> _
            <cDescription("Sets secondary axis scale data visibility")> _
    <Browsable(True)> _
    <TypeConverter(GetType(cYesNoTypeConverter))> _
    <cUnit(cDisplayUnit.eType.TextYesNo, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
    <cDisplayName("Visible")> _
    Public Property Visible() As Boolean
        Get
            Visible = m_Visible
        End Get
        Set(ByVal Value As Boolean)
            m_Visible = Value
        End Set
    End Property

    <Browsable(True)> _
    <TypeConverter(GetType(cYesNoTypeConverter))> _
    <cUnit(cDisplayUnit.eType.TextYesNo, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
    <cDisplayName("Replaces Primary Axis")> _
    <cCategory("Default")> _
    <cDescription("If True then the secondary axis replaces the primary axis")> _
    Public Property ReplacesPrimaryAxis() As Boolean
        Get
            ReplacesPrimaryAxis = m_ReplacesPrimaryAxis
        End Get
        Set(ByVal Value As Boolean)
            m_ReplacesPrimaryAxis = Value
        End Set
    End Property

    ''' <summary>
    ''' The unit attribute asks for a CanNotBeLessThan check on the minimum; the setter itself
    ''' stores whatever integer it is given.
    ''' </summary>
    <cDisplayName("Tic Length")> _
     <Browsable(True)> _
    <System.ComponentModel.TypeConverter(GetType(cGlobalConverter))> _
     <Editor(GetType(cCalculatorEditor), GetType(UITypeEditor))> _
    <cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.CanNotBeLessThan, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
     <cCategory("Default")> _
    <cDescription("Sets the secondary axis tic length in pixels")> _
    Public Property TicLength() As Integer
        Get
            TicLength = m_TicLength
        End Get
        Set(ByVal Value As Integer)
            m_TicLength = Value
        End Set
    End Property

    ''' <summary>
    ''' Like TicLength, the lower-bound rule comes only from the cUnit attribute; the setter doesn't
    ''' check the value.
    ''' </summary>
    <cUnit(cDisplayUnit.eType.UnitlessDouble, cUnitAttribute.eCheckMin.CanNotBeLessThan, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
          <Browsable(True)> _
    <cDisplayName("Mouse Tolerance")> _
    <cCategory("Default")> _
           <System.ComponentModel.TypeConverter(GetType(cGlobalConverter))> _
    <cDescription("Sets the secondary axis mouse tolerance in the axis units.  When moving the mouse over the graph, if it is within this tolerance of a secondary axis item, it will display that item in the coordinates label")> _
    <Editor(GetType(cCalculatorEditor), GetType(UITypeEditor))> _
    Public Property MouseTolerance() As Double
        Get
            MouseTolerance = m_MouseTolerance
        End Get
        Set(ByVal Value As Double)
            m_MouseTolerance = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes the description through to the common base and overrides MyType with cGraphAxis, so
    ''' the base attribute works with that type and not with cGraphSecondaryAxis.
    ''' </summary>
    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute

        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub


        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same pattern as the description attribute, for the category text.
    ''' </summary>
    Public Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute

        Public Sub New(ByVal CategoryData As String)
            MyBase.New(CategoryData)
        End Sub


        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same pattern, for the display name text.
    ''' </summary>
    Public Class cDisplayNameAttribute
        Inherits ZENLELIX.Common.cDisplayNameAttribute

        Public Sub New(ByVal DisplayText As String)
            MyBase.New(DisplayText)
        End Sub


        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same pattern, forwarding the field name and the repeat flag unchanged.
    ''' </summary>
    Public Class cTableAttribute
        Inherits ZENLELIX.Common.cTableAttribute
        Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
        End Sub


        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property

    End Class
#End Region

#End Region

''' <summary>
''' Appends a default item (value 0, empty text) and hands back through n whatever AxisData.Add
''' returns. The result is always True. With AxisData set to Nothing, as after New(False), the call
''' to Add throws.
''' </summary>
Public Function AddAxisData(ByRef n As Integer) As Boolean
  Dim p As New cGraphSecondaryAxisData
  n = AxisData.Add(p)
  Return True
End Function

    ''' <summary>
    ''' Returns an empty string, so a collapsed axis row in the grid shows no text beside it.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function

End Class

''' <summary>
''' Expandable in a property grid, so AxisValue and TextValue can be edited in place.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class cGraphSecondaryAxisData
    Inherits cModelBase

#Region " Construction I Destruction "

    ''' <summary>
    ''' Versioned apart from the axis, so the item format can change without touching the axis
    ''' version.
    ''' </summary>
    Const s_ClassVersion As Integer = 1

#Region " Construction "

    Public Sub New()
        MyClass.New(True)
    End Sub

    ''' <summary>
    ''' With False, the base doesn't initialize either, and TextValue stays Nothing until
    ''' InitializeMeFrom or Read sets it.
    ''' </summary>
    Public Sub New(ByVal DoInitialize As Boolean)
        MyBase.New(False)

        If DoInitialize Then Initialize()
    End Sub

    Public Sub New(ByVal value As cGraphSecondaryAxisData)
        MyBase.New(False)

        InitializeMeFrom(value)
    End Sub

    Public Overrides Function Clone() As cModelBase
        Return New cGraphSecondaryAxisData(Me)
    End Function

    ''' <summary>
    ''' A matching source copies both fields and returns early. Nothing or another type falls
    ''' through to the defaults of 0 and an empty string.
    ''' </summary>
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        MyBase.InitializeMeFrom(value)

        If value Is Nothing = False Then
            Dim qOther As cGraphSecondaryAxisData = TryCast(value, cGraphSecondaryAxisData)
            If qOther Is Nothing = False Then
                m_AxisValue = qOther.m_AxisValue
                m_TextValue = qOther.m_TextValue
                Return
            End If
        End If

        m_AxisValue = 0
        m_TextValue = ""

    End Sub

#End Region


#End Region

#Region " Serialization "

#Region " Read "

    Public Overrides Sub Read(ByVal stream As IStreamRead)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        Dim ClassVersion As Integer

        With stream
            .ReadStart()

            '---------- Class Version 
            .Read("s_ClassVersion", ClassVersion)
            ' Same version gate as the axis: only 1 is read, anything else throws.
            If ClassVersion > s_ClassVersion Then Throw New cException(cException.eType.UnknownVersion)

            If ClassVersion = 1 Then
                '---------- Base Class
                MyBase.Read(stream)

                '----------  class
                .Read("m_AxisValue", m_AxisValue)
                ' Must remain second to match the order in Write.
                .Read("m_TextValue", m_TextValue)
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            .ReadEnd()
        End With

    End Sub

#End Region

#Region " Write "

    Public Overrides Sub Write(ByVal stream As IStreamWrite)
        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        With stream
            .WriteStart(Me.GetType.ToString)
            .Write("s_ClassVersion", s_ClassVersion)

            '---------- Base Class
            MyBase.Write(stream)

            ' Value then text; Read depends on this order.
            .Write("m_AxisValue", m_AxisValue)
            .Write("m_TextValue", m_TextValue)

            .WriteEnd()
        End With
    End Sub

#End Region

#End Region

#Region "  Data  "

    ''' <summary>
    ''' A position in primary-axis units where the text is drawn.
    ''' </summary>
    Private m_AxisValue As Double
    Private m_TextValue As String

#End Region

#Region " Properties "

#Region " Public "

    ''' <summary>
    ''' Both checks are None, so negative and zero axis values are accepted.
    ''' </summary>
    <cUnit(cDisplayUnit.eType.UnitlessDouble, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
    <TypeConverter(GetType(cGlobalConverter))> _
   <Editor(GetType(cCalculatorEditor), GetType(UITypeEditor))> _
    <cCategory("General")> _
    <Browsable(True)> _
    <cDisplayName("Axis Value")> _
    <cDescription("Primary axis value at which the secondary axis text is located")> _
    Public Property AxisValue() As Double
        Get
            AxisValue = m_AxisValue
        End Get
        Set(ByVal Value As Double)
            m_AxisValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Any string is allowed, including an empty one.
    ''' </summary>
    <cCategory("General")> _
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0)> _
    <cDisplayName("Text")> _
    <cDescription("Text shown on the secondary axis")> _
    <Browsable(True)> _
    Public Property TextValue() As String
        Get
            TextValue = m_TextValue
        End Get
        Set(ByVal Value As String)
            m_TextValue = Value
        End Set
    End Property

    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute

        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub


        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    Public Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute

        Public Sub New(ByVal CategoryData As String)
            MyBase.New(CategoryData)
        End Sub


        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    Public Class cDisplayNameAttribute
        Inherits ZENLELIX.Common.cDisplayNameAttribute

        Public Sub New(ByVal DisplayText As String)
            MyBase.New(DisplayText)
        End Sub


        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

    Public Class cTableAttribute
        Inherits ZENLELIX.Common.cTableAttribute
        Public Sub New(ByVal DefaultUserFieldName As String, Optional ByVal RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
        End Sub


        Protected Overrides ReadOnly Property MyType() As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property

    End Class
#End Region

#End Region


    ''' <summary>
    ''' Lists and grids show the item's text; this can be Nothing if TextValue was set to Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_TextValue
    End Function

End Class

''' <summary>
''' All item storage, copying and item streaming come from the generic base collection; this class
''' only adds its own version wrapper.
''' </summary>
<TypeConverter(GetType(ExpandableObjectConverter))> _
Public Class cGraphSecondaryAxisDataCollection
Inherits cModelBaseCollection(Of cGraphSecondaryAxisData)

#Region " Construction I Destruction "

''' <summary>
''' Wraps the base collection data in a version block of its own.
''' </summary>
Const s_ClassVersion As Integer = 1

#Region " Construction "

Public Sub New()
  MyClass.New(True)
End Sub

Public Sub New(ByVal DoInitialize As Boolean)
  MyBase.New(False)

  If DoInitialize Then Initialize()
End Sub

Public Sub New(ByVal value As cGraphSecondaryAxisDataCollection)
  MyBase.New(False)

  InitializeMeFrom(value)
End Sub

Public Overrides Function Clone() As cModelBase
    Return New cGraphSecondaryAxisDataCollection(Me)
End Function

''' <summary>
''' Adds no state of its own, so all copying is left to the base InitializeMeFrom.
''' </summary>
Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
  MyBase.InitializeMeFrom(value)

  If value Is Nothing = False Then
    Dim qOther As cGraphSecondaryAxisDataCollection = TryCast(value, cGraphSecondaryAxisDataCollection)
    If qOther Is Nothing = False Then
    End If
  End If

End Sub

#End Region


#End Region

#Region " Serialization "

#Region " Read "

''' <summary>
''' Reads the version, then lets the base read the items; there are no extra fields.
''' </summary>
Public Overrides Sub Read(ByVal stream As IStreamRead)
  If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

  Dim ClassVersion As Integer

  With stream
    .ReadStart()

    '---------- Class Version 
    .Read("s_ClassVersion", ClassVersion)
    If ClassVersion > s_ClassVersion Then Throw New cException(cException.eType.UnknownVersion)

    If ClassVersion = 1 Then

      '---------- Base Class
      MyBase.Read(stream)

    Else
      Throw New cException(cException.eType.UnknownVersion)
    End If

    .ReadEnd()
  End With

End Sub

#End Region

#Region " Write "

''' <summary>
''' Writes the version and then the base data, matching the order in Read.
''' </summary>
Public Overrides Sub Write(ByVal stream As IStreamWrite)
  If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

  With stream
    .WriteStart(Me.GetType.ToString)
    .Write("s_ClassVersion", s_ClassVersion)

    '---------- Base Class
    MyBase.Write(stream)

    .WriteEnd()
  End With
End Sub

#End Region

#End Region

#Region "  Data  "


#End Region

#Region " Properties "

#Region " Public "


#End Region

#End Region

End Class
