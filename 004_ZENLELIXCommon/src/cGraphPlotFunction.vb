' Models one plotted series of a graph, and the collection that holds such series. A
' cGraphPlotFunction owns a cGraphPlotPointCollection of X/Y points. It also holds legend text,
' pen settings (color, width, dash style, dash cap), visibility, marker options and two scale
' factors, and shows them as property-grid properties grouped by the category constants and
' ordered by PropertyNameSorter. Construction goes through InitializeMeFrom, which either copies
' another function or loads defaults, then sets the point collection's Container to the new owner.
' Read and Write stream the same fields in the same order under class version 1, and GetPen turns
' the line settings into a drawing Pen.
Option Strict On
Option Explicit On
''' <summary>
''' Plot function model class for the <see cref="cGraph"></see> object
''' </summary>
<System.ComponentModel.TypeConverter(GetType(cGraphPlotFunction.PropertyNameSorter))>
Partial Public Class cGraphPlotFunction
  Inherits cModelBase
  ''' <summary>
  ''' Version tag that Write stores first. Read throws for any stored version above this, and for
  ''' any version other than 1 as well.
  ''' </summary>
  Private Const s_ClassVersion As Int32 = 1
#Region " Data "
  ''' <summary>
  ''' Holds the series' points. InitializeMeFrom and Read both set this collection's Container to
  ''' this object after installing it.
  ''' </summary>
  Private m_PlotPoints As cGraphPlotPointCollection
  Private m_LegendText As String
  Private m_LineColor As Color
  Private m_LineWidth As Int32
  Private m_DashStyle As Drawing2D.DashStyle
  Private m_DashCap As Drawing2D.DashCap
  Private m_Visible As Boolean
  Private m_ShowMarker As Boolean
  Private m_MarkerShape As cGraph.eMarkerShapeType
  Private m_ScaleFactorX As Double
  Private m_ScaleFactorY As Double
  ''' <summary>
  ''' These category strings are used only in the cCategory attributes on the browsable properties
  ''' below.
  ''' </summary>
  Private Const CategoryGeneral As String = "General\GraphPlotFunction\2"
  Private Const CategoryPlotFunctionData As String = "Plot Function Data\GraphPlotFunction\1"
  Private Const CategoryLineFormatting As String = "Line Formatting\GraphPlotFunction\0"
#End Region
#Region " Construction and Destruction "
  ''' <summary>
  ''' Default construction delegates with DoInitialize set to True, so Initialize runs.
  ''' </summary>
  Public Sub New()
    MyClass.New(True)
  End Sub
  ''' <summary>
  ''' With DoInitialize False, every field stays at its language default (Nothing, 0, False) until
  ''' the caller initializes or reads it. The base is always built with False here.
  ''' </summary>
  Public Sub New(ByVal DoInitialize As Boolean)
    MyBase.New(False)
    If DoInitialize = True Then
      Initialize()
    End If
  End Sub
  ''' <summary>
  ''' Copy constructor. A Nothing argument gives the defaults, because InitializeMeFrom then falls
  ''' through to the setDefaults branch.
  ''' </summary>
  Public Sub New(ByVal value As cGraphPlotFunction)
    MyBase.New(False)
    InitializeMeFrom(value)
  End Sub
  ''' <summary>
  ''' Returns a separate object built through the copy constructor.
  ''' </summary>
  Public Overrides Function Clone() As cModelBase
    Return New cGraphPlotFunction(Me)
  End Function
  ''' <summary>
  ''' Copies the base part first. It then copies another cGraphPlotFunction field by field, or loads
  ''' the defaults when value is Nothing or of another type.
  ''' </summary>
  Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
    MyBase.InitializeMeFrom(value)
    Dim setDefaults As Boolean = True
    If (value IsNot Nothing) Then
      Dim it As cGraphPlotFunction
      it = TryCast(value, cGraphPlotFunction)
      If (it IsNot Nothing) Then
        setDefaults = False
        ' The source collection object is not shared: a new collection is built from it through
        ' the copy constructor. A Nothing collection on the source stays Nothing here.
        m_PlotPoints = it.m_PlotPoints
        If (m_PlotPoints IsNot Nothing) Then
          m_PlotPoints = New cGraphPlotPointCollection(m_PlotPoints)
        End If
        m_LegendText = it.m_LegendText
        m_LineColor = it.m_LineColor
        m_LineWidth = it.m_LineWidth
        m_DashStyle = it.m_DashStyle
        m_DashCap = it.m_DashCap
        m_Visible = it.m_Visible
        m_ShowMarker = it.m_ShowMarker
        m_MarkerShape = it.m_MarkerShape
        m_ScaleFactorX = it.m_ScaleFactorX
        m_ScaleFactorY = it.m_ScaleFactorY
      End If
    End If
    If (setDefaults = True) Then
      m_PlotPoints = New cGraphPlotPointCollection
      m_LegendText = ""
      ' The default line color is the OLE color value that xGlobal.GetQBColor returns, converted
      ' to a Color.
      m_LineColor = System.Drawing.ColorTranslator.FromOle(xGlobal.GetQBColor)
      m_LineWidth = 1
      m_DashStyle = Drawing2D.DashStyle.Solid
      m_DashCap = Drawing2D.DashCap.Flat
      m_Visible = True
      m_ShowMarker = False
      m_MarkerShape = cGraph.eMarkerShapeType.Circle
      m_ScaleFactorX = 1.0#
      m_ScaleFactorY = 1.0#
    End If
    ' Runs after both branches so the collection, whether copied or newly made, names this
    ' function as its Container.
    If (m_PlotPoints IsNot Nothing) Then
      m_PlotPoints.Container = Me
    End If
  End Sub
#End Region
#Region " Properties "
  ''' <summary>
  ''' Shown in the property grid through the custom collection editor and converter.
  ''' SetPointsBrowsable can change its visibility at run time.
  ''' </summary>
  <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  <System.ComponentModel.Editor(GetType(cCustomCollectionEditor), GetType(System.Drawing.Design.UITypeEditor))> _
  <System.ComponentModel.TypeConverter(GetType(cCustomCollectionConverter))>
  <System.ComponentModel.Browsable(True)>
  <cDisplayName("Points")>
  <cCategory(CategoryPlotFunctionData)>
  <cDescription("Sets plot function point data")> _
  Public Property PlotPoints() As cGraphPlotPointCollection
    Get
      Dim lReturnValue As cGraphPlotPointCollection
      lReturnValue = m_PlotPoints
      Return lReturnValue
    End Get
    Set(ByVal Value As cGraphPlotPointCollection)
      ' Stores the given collection itself, with no copy, and does not set its Container, unlike
      ' InitializeMeFrom and Read. Nothing is accepted here.
      m_PlotPoints = Value
    End Set
  End Property
  <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  <cDescription("Sets the text shown in the legend associated with the plot function")>
  <System.ComponentModel.Browsable(True)>
  <cDisplayName("Legend Text")>
  <cCategory(CategoryGeneral)> _
  Public Property LegendText() As String
    Get
      Dim lReturnValue As String
      lReturnValue = m_LegendText
      Return lReturnValue
    End Get
    Set(ByVal Value As String)
      m_LegendText = Value
    End Set
  End Property
  <cDescription("Sets the plot function line color")>
  <System.ComponentModel.Browsable(True)>
  <cDisplayName("Line Color")>
  <cCategory(CategoryLineFormatting)>
  <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  Public Property LineColor() As Color
    Get
      Dim lReturnValue As Color
      lReturnValue = m_LineColor
      Return lReturnValue
    End Get
    Set(ByVal Value As Color)
      m_LineColor = Value
    End Set
  End Property
  <cDescription("Sets the plot function line width in pixels")>
  <System.ComponentModel.Browsable(True)>
  <cDisplayName("Line Width")>
  <cCategory(CategoryLineFormatting)>
  <cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  Public Property LineWidth() As Int32
    Get
      Dim lReturnValue As Int32
      lReturnValue = m_LineWidth
      Return lReturnValue
    End Get
    Set(ByVal Value As Int32)
      m_LineWidth = Value
    End Set
  End Property
  ''' <summary>
  ''' DashStyle and DashCap are hidden from the property grid, but they are still streamed and
  ''' applied by GetPen.
  ''' </summary>
  <System.ComponentModel.Browsable(False)>
  Public Property DashStyle() As Drawing2D.DashStyle
    Get
      Dim lReturnValue As Drawing2D.DashStyle
      lReturnValue = m_DashStyle
      Return lReturnValue
    End Get
    Set(ByVal Value As Drawing2D.DashStyle)
      m_DashStyle = Value
    End Set
  End Property
  <System.ComponentModel.Browsable(False)>
  Public Property DashCap() As Drawing2D.DashCap
    Get
      Dim lReturnValue As Drawing2D.DashCap
      lReturnValue = m_DashCap
      Return lReturnValue
    End Get
    Set(ByVal Value As Drawing2D.DashCap)
      m_DashCap = Value
    End Set
  End Property
  <cDescription("Sets plot function visibility")>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.TypeConverter(GetType(cYesNoTypeConverter))>
  <cDisplayName("Visible")>
  <cCategory(CategoryGeneral)> _
  <cUnit(cDisplayUnit.eType.TextYesNo, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  Public Property Visible() As Boolean
    Get
      Dim lReturnValue As Boolean
      lReturnValue = m_Visible
      Return lReturnValue
    End Get
    Set(ByVal Value As Boolean)
      m_Visible = Value
    End Set
  End Property
  <cDescription("Sets plot function marker visibility")>
  <System.ComponentModel.Browsable(True)>
  <System.ComponentModel.TypeConverter(GetType(cYesNoTypeConverter))>
  <cDisplayName("Show Marker")>
  <cCategory(CategoryLineFormatting)>
  <cUnit(cDisplayUnit.eType.TextYesNo, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  Public Property ShowMarker() As Boolean
    Get
      Dim lReturnValue As Boolean
      lReturnValue = m_ShowMarker
      Return lReturnValue
    End Get
    Set(ByVal Value As Boolean)
      m_ShowMarker = Value
    End Set
  End Property
  <cDescription("Sets the plot function marker shape")>
  <System.ComponentModel.Browsable(True)>
  <cDisplayName("Marker Shape")>
  <cCategory(CategoryLineFormatting)>
  <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  Public Property MarkerShape() As cGraph.eMarkerShapeType
    Get
      Dim lReturnValue As cGraph.eMarkerShapeType
      lReturnValue = m_MarkerShape
      Return lReturnValue
    End Get
    Set(ByVal Value As cGraph.eMarkerShapeType)
      m_MarkerShape = Value
    End Set
  End Property
  ''' <summary>
  ''' Both scale factors default to 1.0 and are stored and streamed here. No code in this class
  ''' multiplies the points by them.
  ''' </summary>
  <cDescription("Sets the horizontal scale factor for the plot function")>
  <System.ComponentModel.Browsable(True)>
  <cDisplayName("Horizontal Scale Factor")>
  <cCategory(CategoryPlotFunctionData)>
  <System.ComponentModel.TypeConverter(GetType(cGlobalConverter))>
  <System.ComponentModel.Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor))>
  <cUnit(cDisplayUnit.eType.UnitlessDouble, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  Public Property ScaleFactorX() As Double
    Get
      Dim lReturnValue As Double
      lReturnValue = m_ScaleFactorX
      Return lReturnValue
    End Get
    Set(ByVal Value As Double)
      m_ScaleFactorX = Value
    End Set
  End Property
  <cDescription("Sets the vertical scale factor for the plot function")>
  <System.ComponentModel.Browsable(True)>
  <cDisplayName("Vertical Scale Factor")>
  <cCategory(CategoryPlotFunctionData)>
  <System.ComponentModel.TypeConverter(GetType(cGlobalConverter))>
  <System.ComponentModel.Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor))>
  <cUnit(cDisplayUnit.eType.UnitlessDouble, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0.0#, 0.0#, 0)>
  Public Property ScaleFactorY() As Double
    Get
      Dim lReturnValue As Double
      lReturnValue = m_ScaleFactorY
      Return lReturnValue
    End Get
    Set(ByVal Value As Double)
      m_ScaleFactorY = Value
    End Set
  End Property
#End Region
#Region " Streaming "
  ''' <summary>
  ''' Restores what Write stores, in the same order: version, base data, then each field. A version
  ''' above s_ClassVersion, or any version other than 1, throws UnknownVersion before the base or
  ''' any field is read.
  ''' </summary>
  Public Overrides Sub Read(ByVal stream As IStreamRead)
    If (stream Is Nothing) Then Throw New cException(cException.eType.NullPointer)
    Dim lClassVersion As Int32
    Dim lEnumInt As Int32
    With stream
      .ReadStart()
      .Read("s_ClassVersion", lClassVersion)
      If (lClassVersion > s_ClassVersion) Then Throw New cException(cException.eType.UnknownVersion)
      If (lClassVersion = 1) Then
        MyBase.Read(stream)
        .Read("m_PlotPoints", m_PlotPoints)
        .Read("m_LegendText", m_LegendText)
        .Read("m_LineColor", m_LineColor)
        .Read("m_LineWidth", m_LineWidth)
        ' Enums arrive as Int32 and are cast back here. CType accepts an integer outside the
        ' enum's named values without complaint.
        .Read("m_DashStyle", lEnumInt)
        m_DashStyle = CType(lEnumInt, Drawing2D.DashStyle)
        .Read("m_DashCap", lEnumInt)
        m_DashCap = CType(lEnumInt, Drawing2D.DashCap)
        .Read("m_Visible", m_Visible)
        .Read("m_ShowMarker", m_ShowMarker)
        .Read("m_MarkerShape", lEnumInt)
        m_MarkerShape = CType(lEnumInt, cGraph.eMarkerShapeType)
        .Read("m_ScaleFactorX", m_ScaleFactorX)
        .Read("m_ScaleFactorY", m_ScaleFactorY)
      Else
        Throw New cException(cException.eType.UnknownVersion)
      End If
      .ReadEnd()
    End With
    ' The point collection read above is a new object; point it back at this function.
    If (m_PlotPoints IsNot Nothing) Then m_PlotPoints.Container = Me
  End Sub
  ''' <summary>
  ''' Writes the runtime type name first, so a derived object records its own type. The field order
  ''' that follows must stay in step with Read.
  ''' </summary>
  Public Overrides Sub Write(ByVal stream As IStreamWrite)
    If (stream Is Nothing) Then Throw New cException(cException.eType.NullPointer)
    With stream
      .WriteStart(Me.GetType.ToString)
      .Write("s_ClassVersion", s_ClassVersion)
      MyBase.Write(stream)
      ' The point collection is written typed as cModelBase, between this object's WriteStart and
      ' WriteEnd. Enums below go out as Int32 for Read to cast back.
      .Write("m_PlotPoints", CType(m_PlotPoints, cModelBase))
      .Write("m_LegendText", m_LegendText)
      .Write("m_LineColor", m_LineColor)
      .Write("m_LineWidth", m_LineWidth)
      .Write("m_DashStyle", CType(m_DashStyle, Int32))
      .Write("m_DashCap", CType(m_DashCap, Int32))
      .Write("m_Visible", m_Visible)
      .Write("m_ShowMarker", m_ShowMarker)
      .Write("m_MarkerShape", CType(m_MarkerShape, Int32))
      .Write("m_ScaleFactorX", m_ScaleFactorX)
      .Write("m_ScaleFactorY", m_ScaleFactorY)
      .WriteEnd()
    End With
  End Sub
#End Region
#Region " Routines "
  ''' <summary>
  ''' Fills the point collection from x and y at equal indexes and returns True. If either array is
  ''' Nothing, it returns False before touching anything. Only indexes up to the smaller upper bound
  ''' are used: x with upper bound 4 and y with upper bound 2 give three points (indexes 0 to 2),
  ''' and x(3) and x(4) are ignored.
  ''' </summary>
  Public Function SetPoints(ByRef x() As Double, ByRef y() As Double) As Boolean
    If (x Is Nothing Or y Is Nothing) Then Return False
    Dim lPoint As cGraphPlotPoint
    Dim lMin As Int32
    Dim lCount As Int32
    lMin = UBound(x)
    If (UBound(y) < lMin) Then
      lMin = UBound(y)
    End If
    ' Calls into m_PlotPoints directly, so this line throws if the collection is Nothing, which
    ' the PlotPoints setter allows.
    m_PlotPoints.Initialize()
    m_PlotPoints.Capacity = lMin
    ' Each pair becomes a new point marked Alive and is appended in array order, so the points
    ' keep the arrays' order.
    For lCount = 0 To lMin
      lPoint = New cGraphPlotPoint
      lPoint.Alive = True
      lPoint.X = x(lCount)
      lPoint.Y = y(lCount)
      m_PlotPoints.Add(lPoint)
    Next
    Return True
  End Function
  ''' <summary>
  ''' Builds a new Pen on each call from the stored color, the width converted to Single, the dash
  ''' style and the dash cap. Pen is disposable, so the caller owns the returned object and should
  ''' dispose it.
  ''' </summary>
  Public Function GetPen() As Pen
    Dim lReturnValue As Pen
    lReturnValue = New Pen(m_LineColor, CType(m_LineWidth, Single))
    lReturnValue.DashStyle = m_DashStyle
    lReturnValue.DashCap = m_DashCap
    Return lReturnValue
  End Function
  ''' <summary>
  ''' Falls back to a fixed label when the legend text is empty. In Visual Basic a Nothing string
  ''' compares equal to "", so Nothing also gets the fallback.
  ''' </summary>
  Public Overrides Function ToString() As String
    If (m_LegendText <> "") Then Return m_LegendText
    Return "Plot Function"
  End Function
  ''' <summary>
  ''' Switches the Browsable attribute of the PlotPoints property through the base helper. The
  ''' lambda names the property, rather than a name string.
  ''' </summary>
  Public Sub SetPointsBrowsable(ByVal Browsable As Boolean)
    With Me
      .ModifyAttributeBrowsable(Of cGraphPlotFunction, cGraphPlotPointCollection)(Function(obj) obj.PlotPoints, Browsable)
    End With
  End Sub
#End Region
  Partial Public Class PropertyNameSorter
    Inherits cPropertyNameSorterBase
    ''' <summary>
    ''' Sets the order, by property name, in which the grid lists this class's properties. Legend
    ''' and points come first, then the visibility and marker settings, then the line and scale
    ''' settings.
    ''' </summary>
    Public Sub New()
      MyBase.SortOrder = New String() { _
          "LegendText", _
          "PlotPoints", _
          "Visible", _
          "ShowMarker", _
          "MarkerShape", _
          "LineColor", _
          "LineWidth", _
          "ScaleFactorX", _
          "ScaleFactorY" _
        }
    End Sub
  End Class
#Region " Descriptive Attributes "
  ''' <summary>
  ''' Nested attribute classes named like the common ones. Inside this class, attribute names such
  ''' as cDescription resolve to these first, and each one reports cGraphAxis through MyType.
  ''' </summary>
  Public Class cDescriptionAttribute
    Inherits Global.ZENLELIX.Common.cDescriptionAttribute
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
    Inherits Global.ZENLELIX.Common.cCategoryAttribute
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
    Inherits Global.ZENLELIX.Common.cDisplayNameAttribute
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
    Inherits Global.ZENLELIX.Common.cTableAttribute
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
End Class
''' <summary>
''' Plot function collection model class for the <see cref="cGraph"></see> object
''' </summary>
<System.ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
Partial Public Class cGraphPlotFunctionCollection
  Inherits cModelBaseCollection(Of cGraphPlotFunction)
  ''' <summary>
  ''' The collection's own stream version, separate from the version of the cGraphPlotFunction items
  ''' it holds.
  ''' </summary>
  Private Const s_ClassVersion As Int32 = 1
#Region " Construction and Destruction "
  Public Sub New()
    MyClass.New(True)
  End Sub
  Public Sub New(ByVal DoInitialize As Boolean)
    MyBase.New(False)
    If DoInitialize = True Then
      Initialize()
    End If
  End Sub
  Public Sub New(ByVal value As cGraphPlotFunctionCollection)
    MyBase.New(False)
    InitializeMeFrom(value)
  End Sub
  Public Overrides Function Clone() As cModelBase
    Return New cGraphPlotFunctionCollection(Me)
  End Function
  ''' <summary>
  ''' Adds nothing beyond the base copy. The collection has no fields of its own, so a matching
  ''' source and any other value end the same way.
  ''' </summary>
  Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
    MyBase.InitializeMeFrom(value)
    If (value IsNot Nothing) Then
      Dim it As cGraphPlotFunctionCollection
      it = TryCast(value, cGraphPlotFunctionCollection)
      If (it IsNot Nothing) Then
        Exit Sub
      End If
    End If
  End Sub
#End Region
#Region " Streaming "
  ''' <summary>
  ''' Only the version tag is handled here. The items are read by the base, between ReadStart and
  ''' ReadEnd.
  ''' </summary>
  Public Overrides Sub Read(ByVal stream As IStreamRead)
    If (stream Is Nothing) Then Throw New cException(cException.eType.NullPointer)
    Dim lClassVersion As Int32
    With stream
      .ReadStart()
      .Read("s_ClassVersion", lClassVersion)
      If (lClassVersion > s_ClassVersion) Then Throw New cException(cException.eType.UnknownVersion)
      If (lClassVersion = 1) Then
        MyBase.Read(stream)
      Else
        Throw New cException(cException.eType.UnknownVersion)
      End If
      .ReadEnd()
    End With
  End Sub
  Public Overrides Sub Write(ByVal stream As IStreamWrite)
    If (stream Is Nothing) Then Throw New cException(cException.eType.NullPointer)
    With stream
      .WriteStart(Me.GetType.ToString)
      .Write("s_ClassVersion", s_ClassVersion)
      ' Deleted functions are dropped first, as Read would bring them back alive.
      Dim lPointers() As Int32 = Nothing
      ' Clean runs on this collection itself, not on a copy, and it runs before the base writes
      ' the items.
      Clean(lPointers)
      MyBase.Write(stream)
      .WriteEnd()
    End With
  End Sub
#End Region
End Class
