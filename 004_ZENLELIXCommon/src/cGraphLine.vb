' Describes one straight line drawn on a graph: its location type and layer, two end points, dash
' style, width, color and visibility, plus the name inherited from cModelNamed. Construction and
' cloning follow a base-then-own pattern: the base constructor runs without initialization, then
' either Initialize runs or InitializeMeFrom copies from a source, falling back to defaults. Read
' and Write serialize a class version, the base data, then the fields, with the three enum fields
' carried as Integer. GetPen turns the stored style into a new GDI+ Pen, and PropertyNameSorter
' fixes the order in which the properties appear in a property grid.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel


''' <summary>
''' Tying the class to PropertyNameSorter makes a property grid list Name and the line's properties
''' in the order given by its SortOrder.
''' </summary>
<TypeConverter(GetType(cGraphLine.PropertyNameSorter))>
Public Class cGraphLine
    Inherits cModelNamed

    ''' <summary>
    ''' Write stores this number and Read checks it. Raise it together with a new Read branch
    ''' whenever the stored field list changes.
    ''' </summary>
    Private Const s_ClassVersion As Integer = 1  'The class version number used for serialization

    Public Sub New()
        Me.New(True)
    End Sub

    Public Sub New(ByVal DoInitialize As Boolean)
        ' Passing False keeps the base from initializing while this object's fields are unset.
        ' DoInitialize then decides whether Initialize runs once the object is constructed.
        MyBase.new(False) 'Call the base constructor but DONT call its initialize method so that this objects initialize method will be the one that gets called.
        'To prevent base classes from calling Initialize() which will cause problems when this object is only partially constructed, include the parameter DoInitialize in this classes constructors.
        If DoInitialize Then Me.Initialize()
    End Sub

    ''' <summary>
    ''' Copy constructor behind Clone. A Nothing or non-line source leaves this line with the
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal value As cGraphLine)
        MyBase.New(False)
        Me.InitializeMeFrom(value)
    End Sub

    Public Overrides Function Clone() As cModelBase
        Return New cGraphLine(Me)
    End Function

    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        ' Base state is settled first, matching the base-first order of Read and Write.
        MyBase.InitializeMeFrom(value) 'Initialize base class first

        If Not value Is Nothing Then
            'Get the object to copy from, but just return if the copy from object can't be obtained
            Dim CopyFrom As cGraphLine = TryCast(value, cGraphLine)
            ' Every field here is a value type (enum, Double, Integer, Color, Boolean), so plain
            ' assignment gives an independent copy with no shared objects.
            If Not CopyFrom Is Nothing Then
                Me.m_LineType = CopyFrom.m_LineType
                Me.m_LineLayer = CopyFrom.m_LineLayer
                Me.m_X1 = CopyFrom.m_X1
                Me.m_Y1 = CopyFrom.m_Y1
                Me.m_X2 = CopyFrom.m_X2
                Me.m_Y2 = CopyFrom.m_Y2
                Me.m_DashStyle = CopyFrom.m_DashStyle
                Me.m_LineWidth = CopyFrom.m_LineWidth
                Me.m_LineColor = CopyFrom.m_LineColor
                Me.m_Visible = CopyFrom.m_Visible

                ' Returning here skips the defaults below. A newly added field must be both copied
                ' above and defaulted below.
                Return
            End If
        End If

        'If we get here then there was no copy object or it was not of our type
        'so initialize the values to default values...
        Me.m_LineType = cGraph.eLineType.User
        ' The defaults give a solid, black, 1-pixel, visible user line on the static layer from
        ' (0,0) to (0,0). That is a zero-length line until its coordinates are set.
        Me.m_LineLayer = cGraph.eLineLayer.StaticLayer
        Me.m_X1 = 0
        Me.m_Y1 = 0
        Me.m_X2 = 0
        Me.m_Y2 = 0
        Me.m_DashStyle = DashStyle.Solid
        Me.m_LineWidth = 1
        Me.m_LineColor = Color.Black
        Me.m_Visible = True
    End Sub

    Private m_LineType As cGraph.eLineType
    <cCategory("Default"),
     cDisplayName("Line Location Type"), Browsable(True),
     cDescription("Sets the line location type."),
    cUnit(cDisplayUnit.eType.TextRegular)>
    Public Property LineType() As cGraph.eLineType
        Get
            Return Me.m_LineType
        End Get
        Set(ByVal value As cGraph.eLineType)
            Me.m_LineType = value
        End Set
    End Property

    Private m_LineLayer As cGraph.eLineLayer
    <cCategory("Default"),
     cDisplayName("Line Layer"), Browsable(True),
     cDescription("Sets the line layer. Static layer is for lines whose position and visibility doesn't change. Dynamic layer is for others."),
    cUnit(cDisplayUnit.eType.TextRegular)>
    Public Property LineLayer() As cGraph.eLineLayer
        Get
            Return Me.m_LineLayer
        End Get
        Set(ByVal value As cGraph.eLineLayer)
            Me.m_LineLayer = value
        End Set
    End Property

    ''' <summary>
    ''' The coordinates are plain Doubles with no unit conversion in this class. cGlobalConverter
    ''' and cCalculatorEditor only affect how the value is shown and edited in a property grid.
    ''' </summary>
    Private m_X1 As Double
    <cCategory("Default"),
     cDisplayName("X1"), Browsable(True),
     cDescription("The X (horizontal) coordinate at point 1."),
     TypeConverter(GetType(cGlobalConverter)),
     Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)),
    cUnit(cDisplayUnit.eType.UnitlessDouble)>
    Public Property X1() As Double
        Get
            Return Me.m_X1
        End Get
        Set(ByVal value As Double)
            Me.m_X1 = value
        End Set
    End Property

    Private m_Y1 As Double
    <cCategory("Default"),
     cDisplayName("Y1"), Browsable(True),
     cDescription("The Y (horizontal) coordinate at point 1."),
     TypeConverter(GetType(cGlobalConverter)),
     Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)),
    cUnit(cDisplayUnit.eType.UnitlessDouble)>
    Public Property Y1() As Double
        Get
            Return Me.m_Y1
        End Get
        Set(ByVal value As Double)
            Me.m_Y1 = value
        End Set
    End Property

    Private m_X2 As Double
    <cCategory("Default"),
     cDisplayName("X2"), Browsable(True),
     cDescription("The X (horizontal) coordinate at point 2."),
     TypeConverter(GetType(cGlobalConverter)),
     Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)),
    cUnit(cDisplayUnit.eType.UnitlessDouble)>
    Public Property X2() As Double
        Get
            Return Me.m_X2
        End Get
        Set(ByVal value As Double)
            Me.m_X2 = value
        End Set
    End Property

    Private m_Y2 As Double
    <cCategory("Default"),
     cDisplayName("Y2"), Browsable(True),
     cDescription("The Y (horizontal) coordinate at point 2."),
     TypeConverter(GetType(cGlobalConverter)),
     Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)),
    cUnit(cDisplayUnit.eType.UnitlessDouble)>
    Public Property Y2() As Double
        Get
            Return Me.m_Y2
        End Get
        Set(ByVal value As Double)
            Me.m_Y2 = value
        End Set
    End Property

    Private m_DashStyle As DashStyle
    <cCategory("Default"),
     cDisplayName("Line Location Type"), Browsable(True),
     cDescription("Sets the line type (solid, dashed, etc.)."),
    cUnit(cDisplayUnit.eType.TextRegular)>
    Public Property DashStyle() As DashStyle
        Get
            Return Me.m_DashStyle
        End Get
        Set(ByVal value As DashStyle)
            Me.m_DashStyle = value
        End Set
    End Property

    Private m_LineWidth As Integer
    ''' <summary>
    ''' The cUnit arguments require a width greater than 0 when edited. The setter itself accepts
    ''' any Integer, and GetPen uses whatever is stored.
    ''' </summary>
    <cCategory("Default"),
     cDisplayName("Line Width"), Browsable(True),
     cDescription("Sets the line width in pixels"),
    cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.CanNotBeLessThanOrEqualTo, cUnitAttribute.eCheckMax.None, 0, 0, 0)>
    Public Property LineWidth() As Integer
        Get
            Return Me.m_LineWidth
        End Get
        Set(ByVal value As Integer)
            Me.m_LineWidth = value
        End Set
    End Property

    Private m_LineColor As Color
    <cCategory("Default"),
     cDisplayName("Line Color"), Browsable(True),
     cDescription("Sets the line color"),
        cUnit(cDisplayUnit.eType.TextRegular)>
    Public Property LineColor() As Color
        Get
            Return Me.m_LineColor
        End Get
        Set(ByVal value As Color)
            Me.m_LineColor = value
        End Set
    End Property

    Private m_Visible As Boolean
    <cCategory("Default"),
    cDisplayName("Visible"), Browsable(True),
    cDescription("Toggles line visibility"),
    TypeConverter(GetType(cYesNoTypeConverter)),
    cUnit(cDisplayUnit.eType.TextYesNo)>
    Public Property Visible() As Boolean
        Get
            Return Me.m_Visible
        End Get
        Set(ByVal value As Boolean)
            Me.m_Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Must mirror Write field for field, with the same version rule as the other model classes:
    ''' only version 1 loads, and anything else throws. Each enum field comes back as an Integer
    ''' into the shared lValue, and each Read overwrites lValue before its cast, so reusing it is
    ''' harmless. For example, a stored 0 for m_DashStyle gives DashStyle.Solid.
    ''' </summary>
    Public Overrides Sub Read(ByVal stream As IStreamRead)

        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        Dim Version As Integer
        With stream
            .ReadStart()
            .Read("s_ClassVersion", Version)
            If Version > s_ClassVersion Then Throw New cException(cException.eType.UnknownVersion)

            If Version = 1 Then
                MyBase.Read(stream) 'Read the base class
                Dim lValue As Integer
                ' CType to an enum does not check range, so a stored Integer with no matching
                ' member is kept as that raw value.
                .Read("m_LineType", lValue) : Me.m_LineType = CType(lValue, cGraph.eLineType)
                .Read("m_LineLayer", lValue) : Me.m_LineLayer = CType(lValue, cGraph.eLineLayer)
                .Read("m_X1", Me.m_X1)
                .Read("m_Y1", Me.m_Y1)
                .Read("m_X2", Me.m_X2)
                .Read("m_Y2", Me.m_Y2)
                .Read("m_DashStyle", lValue) : Me.m_DashStyle = CType(lValue, Drawing2D.DashStyle)
                .Read("m_LineWidth", Me.m_LineWidth)
                .Read("m_LineColor", Me.m_LineColor)

                .Read("m_Visible", Me.m_Visible)
            Else
                Throw New cException(cException.eType.UnknownVersion)
            End If

            .ReadEnd()
        End With

    End Sub

    ''' <summary>
    ''' Enum fields are written as Integer because Read reads them back as Integer. The order here
    ''' must stay in step with Read.
    ''' </summary>
    Public Overrides Sub Write(ByVal stream As IStreamWrite)

        If stream Is Nothing Then Throw New cException(cException.eType.NullPointer)

        With stream
            .WriteStart(Me.GetType.ToString)
            .Write("s_ClassVersion", s_ClassVersion)

            MyBase.Write(stream) 'Write the base class

            .Write("m_LineType", CType(Me.m_LineType, Integer))
            .Write("m_LineLayer", CType(Me.m_LineLayer, Integer))
            .Write("m_X1", Me.m_X1)
            .Write("m_Y1", Me.m_Y1)
            .Write("m_X2", Me.m_X2)
            .Write("m_Y2", Me.m_Y2)
            .Write("m_DashStyle", CType(Me.m_DashStyle, Integer))
            .Write("m_LineWidth", Me.m_LineWidth)
            .Write("m_LineColor", Me.m_LineColor)
            .Write("m_Visible", Me.m_Visible)
            .WriteEnd()
        End With

    End Sub

    ''' <summary>
    ''' Builds a new Pen on each call from the color, the dash style and the width converted to
    ''' Single (a width of 3 becomes 3.0). The caller owns the returned Pen and must dispose of it,
    ''' since it holds a GDI+ resource.
    ''' </summary>
    Public Function GetPen() As Pen
        Dim linePen As New Pen(Me.m_LineColor, CType(Me.m_LineWidth, Single))
        linePen.DashStyle = Me.m_DashStyle
        Return linePen
    End Function

    ''' <summary>
    ''' SortOrder sets the grid display order, with Name coming from cModelNamed. Add a new
    ''' property's name here to give it a place in this order.
    ''' </summary>
    Public Class PropertyNameSorter
        Inherits cPropertyNameSorterBase

        Public Sub New()
            SortOrder = _
                New String() {
                    "Name",
                    "LineType",
                    "LineLayer",
                    "X1",
                    "Y1",
                    "X2",
                    "Y2",
                    "DashStyle",
                    "LineWidth",
                    "LineColor",
                    "Visible"}

        End Sub
    End Class

    ''' <summary>
    ''' Shares its name with the common attribute, so cDescription written inside cGraphLine
    ''' resolves here. It passes the text on unchanged and reports cGraphAxis as MyType, as do the
    ''' three attribute classes below.
    ''' </summary>
    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute

        Public Sub New(ByVal Description As String)
            MyBase.New(Description)
        End Sub
        Protected Overrides ReadOnly Property MyType() As Type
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
        Protected Overrides ReadOnly Property MyType() As Type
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
        Protected Overrides ReadOnly Property MyType() As Type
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
        Protected Overrides ReadOnly Property MyType() As Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class

End Class
