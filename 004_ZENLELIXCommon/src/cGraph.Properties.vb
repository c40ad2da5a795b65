' Builds a chart's starting state and exposes the chart's settings to a property grid.
' InitializeMeFrom takes one of two paths. If the source is a cGraph, it copies that chart: child
' objects are rebuilt from the source's, and plain values are assigned directly. Otherwise it
' fills in defaults and creates fresh child objects. Both paths then call SetChildContainers so
' every child refers back to this chart, and they clear the references to saved on-screen
' controls. The properties mostly read and write their backing fields directly, with attributes
' that choose the grid's display name, category, converter and editor. SnapFunction limits its
' value by the plot function count, and MouseCrossHairs depends on entry 0 of the crosshair
' collection existing.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Partial Public Class cGraph
    Inherits cModelBase

#Region " Property Storage And Implementation "

    ''' <summary>
    ''' The base class is initialized first. bIsNew stays True when value is Nothing and also when
    ''' it is some other cModelBase subclass, because TryCast then yields Nothing. Such a source
    ''' therefore produces a chart with full defaults, not a partial copy.
    ''' </summary>
    Protected Overrides Sub InitializeMeFrom(ByVal value As cModelBase)
        MyBase.InitializeMeFrom(value)
        Dim bIsNew As Boolean = True

        If value Is Nothing = False Then
            Dim PassedValue As cGraph = TryCast(value, cGraph)
            If PassedValue Is Nothing = False Then
                bIsNew = False
                ' The header caption is a String, so this copy and the source hold the same text.
                m_PropertyGridHeaderCaption = PassedValue.m_PropertyGridHeaderCaption

                ' Each child object is first taken by reference and then replaced by a new object
                ' built from the source's. When the source holds Nothing, this chart holds Nothing
                ' too; otherwise it never keeps the source's instance.
                m_Title = PassedValue.m_Title
                If m_Title Is Nothing = False Then m_Title = New cGraphLabel(m_Title)

                m_Legend = PassedValue.m_Legend
                If m_Legend Is Nothing = False Then m_Legend = New cGraphLegend(m_Legend)

                m_XAxis = PassedValue.m_XAxis
                If m_XAxis Is Nothing = False Then m_XAxis = New cGraphAxis(m_XAxis)

                m_YAxis = PassedValue.m_YAxis
                If m_YAxis Is Nothing = False Then m_YAxis = New cGraphAxis(m_YAxis)

                m_PlotFunction = PassedValue.m_PlotFunction
                ' The plot function collection is rebuilt like the other children. SnapFunction's
                ' upper limit is later checked against this new collection's Count.
                If m_PlotFunction Is Nothing = False Then m_PlotFunction = New cGraphPlotFunctionCollection(m_PlotFunction)

                m_Border = PassedValue.m_Border
                If m_Border Is Nothing = False Then m_Border = New cGraphBorder(m_Border)

                m_PlotBorder = PassedValue.m_PlotBorder
                If m_PlotBorder Is Nothing = False Then m_PlotBorder = New cGraphBorder(m_PlotBorder)

                m_LegendBorder = PassedValue.m_LegendBorder
                If m_LegendBorder Is Nothing = False Then m_LegendBorder = New cGraphBorder(m_LegendBorder)

                m_Annotation = PassedValue.m_Annotation
                If m_Annotation Is Nothing = False Then m_Annotation = New cGraphAnnotationCollection(m_Annotation)

                m_GraphLine = PassedValue.m_GraphLine
                If m_GraphLine Is Nothing = False Then m_GraphLine = New cGraphLineCollection(m_GraphLine)

                ' Colors, Integers, Booleans and enum values are value types, so these plain
                ' assignments give independent copies. Later changes on either chart do not affect
                ' the other.
                m_BackColor = PassedValue.m_BackColor
                m_BackColorPlot = PassedValue.m_BackColorPlot
                m_GridLineColor = PassedValue.m_GridLineColor
                m_ShowSecondaryGridLinesWithPrimary = PassedValue.m_ShowSecondaryGridLinesWithPrimary
                m_BorderPixelsWithText = PassedValue.m_BorderPixelsWithText
                m_BorderPixelsWithoutText = PassedValue.m_BorderPixelsWithoutText
                m_SpacePixels = PassedValue.m_SpacePixels
                m_SnapType = PassedValue.m_SnapType
                m_SnapToFunctionLineDirection = PassedValue.m_SnapToFunctionLineDirection
                m_SnapToFunctionLineType = PassedValue.m_SnapToFunctionLineType
                m_SnapToFunctionLinePointType = PassedValue.m_SnapToFunctionLinePointType
                m_SnapFunction = PassedValue.m_SnapFunction
                m_SnapTolerance = PassedValue.m_SnapTolerance
                m_SnapColoredDot = PassedValue.m_SnapColoredDot
                m_SnapColoredDotColor = PassedValue.m_SnapColoredDotColor
                m_SnapColoredDotRadiusPixels = PassedValue.m_SnapColoredDotRadiusPixels
                m_UnitsTypeForXLabels = PassedValue.m_UnitsTypeForXLabels
                m_UnitsTypeForYLabels = PassedValue.m_UnitsTypeForYLabels
                m_CoordinatesLabelTextExtent = PassedValue.m_CoordinatesLabelTextExtent
                m_MaxMinLabelTextExtent = PassedValue.m_MaxMinLabelTextExtent

                ' A fresh crosshair collection is always created here, so this chart never shares
                ' the source's collection object, even when nothing is added to it.
                m_GraphCrossHairCollection = New cGraphCrossHairCollection
                If PassedValue.m_GraphCrossHairCollection Is Nothing = False Then
                    If PassedValue.m_GraphCrossHairCollection.Count > 0 Then
                        ' Only the first crosshair entry is carried over, as a separate copy of
                        ' the object the source holds. If the source has no crosshairs, this
                        ' collection stays empty, and MouseCrossHairs, which reads entry 0, has
                        ' nothing to return.
                        m_GraphCrossHairCollection.Add(New cGraphCrossHairs(PassedValue.m_GraphCrossHairCollection(0)))
                    End If
                End If

                ' Layout rectangles, start/end values and zoom limits from the source's last
                ' drawing are carried over as well. The copy therefore starts with the same saved
                ' geometry and zoom state until it is redrawn.
                m_PropertyGridOKToShow = PassedValue.m_PropertyGridOKToShow
                m_MouseEventsActive = PassedValue.m_MouseEventsActive
                m_SavedFullRectangle = PassedValue.m_SavedFullRectangle
                m_SavedPlotRectangle = PassedValue.m_SavedPlotRectangle
                m_SavedLegendRectangle = PassedValue.m_SavedLegendRectangle
                m_SavedStartX = PassedValue.m_SavedStartX
                m_SavedEndX = PassedValue.m_SavedEndX
                m_SavedStartY = PassedValue.m_SavedStartY
                m_SavedEndY = PassedValue.m_SavedEndY
                m_BackgroundImageSet = PassedValue.m_BackgroundImageSet
                m_XAxisSavedZoomMin = PassedValue.m_XAxisSavedZoomMin
                m_XAxisSavedZoomMax = PassedValue.m_XAxisSavedZoomMax
                m_YAxisSavedZoomMin = PassedValue.m_YAxisSavedZoomMin
                m_YAxisSavedZoomMax = PassedValue.m_YAxisSavedZoomMax
                m_RequiredLegendWidthToFitTextInPixels = PassedValue.m_RequiredLegendWidthToFitTextInPixels

                ' The icon is assigned by reference and not rebuilt, so both charts refer to the
                ' same Icon instance.
                m_FormIcon = PassedValue.m_FormIcon
                m_DoingZoom = PassedValue.m_DoingZoom
                m_IsZoomed = PassedValue.m_IsZoomed
            End If
        End If
        ' Default path, used for a Nothing source or a source that is not a cGraph.
        If bIsNew = True Then
            m_BackColor = Drawing.Color.LightGray
            m_BackColorPlot = Drawing.Color.White
            ' Color is a value type, so GridLineColor receives a copy of LightGray here. Setting
            ' BackColor later does not change the grid line color.
            m_GridLineColor = m_BackColor
            m_ShowSecondaryGridLinesWithPrimary = True
            ' Defaults are 5 clear pixels at edges that carry text, 20 at edges without text, and
            ' 5 pixels for internal spaces.
            m_BorderPixelsWithText = 5
            m_BorderPixelsWithoutText = 20
            m_SpacePixels = 5
            m_SnapType = eSnapType.ToPoints
            m_SnapToFunctionLineDirection = eSnapToFunctionLineDirection.Vertical
            m_SnapToFunctionLineType = eSnapToFunctionLineType.LineOnly
            m_SnapToFunctionLinePointType = eSnapToFunctionLinePointType.ToMouseCrosshair
            m_SnapFunction = 0     'First function set to snap
            ' Per the SnapTolerance description, the mouse snaps to a plot function point within 8
            ' pixels of it.
            m_SnapTolerance = 8
            m_SnapColoredDot = False
            m_SnapColoredDotColor = Color.Red
            m_SnapColoredDotRadiusPixels = 4
            m_PropertyGridOKToShow = True
            m_MouseEventsActive = False
            m_UnitsTypeForXLabels = cDisplayUnit.eType.UnitlessDouble
            m_UnitsTypeForYLabels = cDisplayUnit.eType.UnitlessDouble
            m_CoordinatesLabelTextExtent = eCoordinatesLabelTextExtent.PrimaryAndSecondaryAndPointInfo
            m_MaxMinLabelTextExtent = eCoordinatesLabelTextExtent.PrimaryAndPointInfo

            'Data used in annotation drag
            m_AnnotationIndex = -1
            ' An index of -1, outside any collection position, together with type None marks that
            ' no annotation drag is under way when a chart starts from defaults.
            m_AnnotationItemType = eAnnotationDragItemType.None
            m_PropertyGridHeaderCaption = "" 'unbound for now

            'Title handle
            m_Title = New cGraphLabel
            ' The default title is centered in 24-point Times New Roman, bold and italic.
            m_Title.Alignment = StringAlignment.Center
            m_Title.Font = New Font("Times New Roman", 24, FontStyle.Bold Or FontStyle.Italic)

            'Legend handle
            m_Legend = New cGraphLegend

            ' Each axis label, and each secondary axis label, gets its own new Font object. The
            ' four labels therefore share no Font instance even though their settings match.
            m_XAxis = New cGraphAxis
            With m_XAxis
                .Label.Font = New Font("Arial", 16, FontStyle.Bold)
                .SecondaryAxis.Label.Font = New Font("Arial", 16, FontStyle.Bold)
            End With
            m_YAxis = New cGraphAxis
            With m_YAxis
                .Label.Font = New Font("Arial", 16, FontStyle.Bold)
                .SecondaryAxis.Label.Font = New Font("Arial", 16, FontStyle.Bold)
            End With

            ' A default chart starts with the legend hidden and not zoomed.
            m_Legend.Visible = False
            m_IsZoomed = False

            ' Gridline color set to background color
            m_GridLineColor = m_BackColor

            ' The captions set here are stored on the plot function and annotation collections,
            ' which are shown in the grid with the custom collection editor.
            m_PlotFunction = New cGraphPlotFunctionCollection
            m_PlotFunction.FormCaption = "Plot Functions"

            m_Annotation = New cGraphAnnotationCollection
            m_Annotation.FormCaption = "Graph Annotations"

            m_Border = New cGraphBorder
            m_PlotBorder = New cGraphBorder
            m_LegendBorder = New cGraphBorder
            ' Three separate border objects are created, for the whole graph, the plot area and
            ' the legend, so each can be styled independently.
            m_GraphLine = New cGraphLineCollection

            m_GraphCrossHairCollection = New cGraphCrossHairCollection

            ' A default chart always gets exactly one crosshair entry, at index 0. That is the
            ' entry the MouseCrossHairs property reads and replaces.
            Dim NewMouseCrosshairs As New cGraphCrossHairs
            m_GraphCrossHairCollection.Add(NewMouseCrosshairs)

            ' No legend width has been measured yet for a new chart, so the required width starts
            ' at 0.
            m_RequiredLegendWidthToFitTextInPixels = 0

            m_FormIcon = Nothing

            ' The marker shape counter is reset to 0 each time a default chart is built; the copy
            ' path leaves it unchanged.
            s_MarkerShapeCounter = 0
        End If

        ' Runs for both copied and default charts, so every child object points back at this chart
        ' as its container and not at the source.
        SetChildContainers()

        ' These run on both paths. A copy never refers to the source's form, picture box or
        ' labels, even though it did copy the source's saved rectangles.
        m_SavedForm = Nothing
        m_SavedPicBox = Nothing
        m_SavedLblCoordinates = Nothing
        m_SavedLblMaxMin = Nothing
        m_ExpandedFormShowing = False
    End Sub

    ''' <summary>
    ''' Points every child object back at this chart as its container; used after a copy and after
    ''' Read. Children that are Nothing are skipped.
    ''' </summary>
    Private Sub SetChildContainers()
        ' Each child is checked for Nothing separately, because the copy path can leave any of
        ' them Nothing when the source had Nothing there.
        If m_Title Is Nothing = False Then m_Title.Container = Me
        If m_Legend Is Nothing = False Then m_Legend.Container = Me
        If m_XAxis Is Nothing = False Then m_XAxis.Container = Me
        If m_YAxis Is Nothing = False Then m_YAxis.Container = Me
        If m_PlotFunction Is Nothing = False Then m_PlotFunction.Container = Me
        If m_Border Is Nothing = False Then m_Border.Container = Me
        If m_PlotBorder Is Nothing = False Then m_PlotBorder.Container = Me
        If m_LegendBorder Is Nothing = False Then m_LegendBorder.Container = Me
        If m_Annotation Is Nothing = False Then m_Annotation.Container = Me
        If m_GraphLine Is Nothing = False Then m_GraphLine.Container = Me
        ' InitializeMeFrom neither copies nor creates m_SavedAnnotation, so this line sets its
        ' container only if that field already holds an object.
        If m_SavedAnnotation Is Nothing = False Then m_SavedAnnotation.Container = Me
        If m_GraphCrossHairCollection Is Nothing = False Then m_GraphCrossHairCollection.Container = Me
    End Sub

#Region " Property declarations "

    '
    ' PropertyGridHeaderCaption property:
    ' _____________________________________________________________________________________________
    <Browsable(False) _
     > _
    Public Property PropertyGridHeaderCaption() As String
        Get
            ' Hidden from the grid by Browsable(False). A default chart starts with an empty
            ' string, and a copy takes the source's caption.
            Return m_PropertyGridHeaderCaption
        End Get
        Set(ByVal value As String)
            m_PropertyGridHeaderCaption = value
        End Set
    End Property

    ' These cGraph variable properties are placed here in code to maintain thier order
    ' in the property grid.

    ' Fisrt those that are BROWSABLE:

    '
    ' Title property:
    ' _____________________________________________________________________________________________
    <cDisplayName("Title"), _
     cCategory("Legend and Title\8"), _
     cDescription("Sets title properties"), _
     Browsable(True)> _
    Public Property Title() As cGraphLabel
        Get
            Return m_Title
        End Get
        Set(ByVal value As cGraphLabel)
            ' The object is stored as given. The setter does not call SetChildContainers, so a
            ' newly assigned title keeps whatever Container it already had.
            m_Title = value
        End Set
    End Property

    '
    ' Legend object
    ' _____________________________________________________________________________________________
    <Browsable(True), _
     cDisplayName("Legend"), _
     cCategory("Legend and Title\8"), _
     cDescription("Sets legend properties.")> _
    Public Property Legend() As cGraphLegend
        Get
            Return m_Legend
        End Get
        Set(ByVal Value As cGraphLegend)
            ' Like Title, the assigned legend is stored as is, without its Container being pointed
            ' at this chart.
            m_Legend = Value
        End Set
    End Property

    '
    ' XAxis property:
    ' _____________________________________________________________________________________________
    <cDisplayName("Axis Properties - Horizontal"), _
     cCategory("Plot Axes\10"), _
     cDescription("Sets horizontal axis properties."), _
     Browsable(True)> _
    Public Property XAxis() As cGraphAxis
        Get
            Return m_XAxis
        End Get
        Set(ByVal value As cGraphAxis)
            ' Replacing the horizontal axis does not set its Container, and it does not apply the
            ' Arial 16 bold label fonts that the default path sets.
            m_XAxis = value
        End Set
    End Property

    '
    ' YAxis property:
    ' _____________________________________________________________________________________________
    <cDisplayName("Axis Properties - Vertical"), _
     cCategory("Plot Axes\10"), _
     cDescription("Sets vertical axis properties."), _
     Browsable(True)> _
    Public Property YAxis() As cGraphAxis
        Get
            Return m_YAxis
        End Get
        Set(ByVal value As cGraphAxis)
            ' Same as XAxis: the new vertical axis object is stored without changing its Container
            ' or fonts.
            m_YAxis = value
        End Set
    End Property

    '
    ' PlotFunction property:
    ' _____________________________________________________________________________________________
    <Browsable(True) _
    , TypeConverter(GetType(cCustomCollectionConverter)) _
    , Editor(GetType(cCustomCollectionEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0) _
    , cDisplayName("Plot Function") _
    , cCategory("Plot Functions\9") _
    , cDescription("Sets plot function data.") _
    > _
    Public Property PlotFunction() As cGraphPlotFunctionCollection
        Get
            Return m_PlotFunction
        End Get
        Set(ByVal Value As cGraphPlotFunctionCollection)
            ' Replacing the collection does not re-check the stored SnapFunction index. The index
            ' may then point past the end of the new collection until SnapFunction is set again.
            m_PlotFunction = Value
        End Set
    End Property

    '
    ' Annotation property:
    ' _____________________________________________________________________________________________
    <Browsable(True) _
    , TypeConverter(GetType(cCustomCollectionConverter)) _
    , Editor(GetType(cCustomCollectionEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0) _
    , cDisplayName("Annotation") _
    , cCategory("Annotations\7") _
    , cDescription("Sets annotation data.") _
    > _
    Public Property Annotation() As cGraphAnnotationCollection
        Get
            Return m_Annotation
        End Get
        Set(ByVal Value As cGraphAnnotationCollection)
            ' The new annotation collection is stored without its Container being set to this
            ' chart.
            m_Annotation = Value
        End Set
    End Property

    '
    ' Graph lines:
    ' _____________________________________________________________________________________________
    <Browsable(False) _
    , TypeConverter(GetType(cCustomCollectionConverter)) _
    , Editor(GetType(cCustomCollectionEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0) _
    , cDisplayName("Graph Lines") _
    , cCategory("Annotations\7") _
    , cDescription("Sets graph lines.") _
    > _
    Public Property GraphLine() As cGraphLineCollection
        Get
            ' Although this property carries collection editor attributes, Browsable(False) keeps
            ' graph lines out of the grid.
            Return m_GraphLine
        End Get
        Set(ByVal Value As cGraphLineCollection)
            m_GraphLine = Value
        End Set
    End Property

    '
    ' Border
    ' _____________________________________________________________________________________________
    <cDisplayName("Border"), _
     Browsable(True), _
     cCategory("Border Lines\4"), _
     cDescription("Sets border properties.")> _
    Public Property Border() As cGraphBorder
        Get
            Return m_Border
        End Get
        Set(ByVal Value As cGraphBorder)
            ' The three border properties each hold their own cGraphBorder, and each setter stores
            ' the given object unchanged.
            m_Border = Value
        End Set
    End Property

    '
    ' Plot border object
    ' _____________________________________________________________________________________________
    <cDescription("Sets plot area border properties."), _
     cCategory("Border Lines\4"), _
     cDisplayName("Plot Border"), _
     Browsable(True)> _
    Public Property PlotBorder() As cGraphBorder
        Get
            Return m_PlotBorder
        End Get
        Set(ByVal Value As cGraphBorder)
            m_PlotBorder = Value
        End Set
    End Property

    '
    ' Legend border object
    ' _____________________________________________________________________________________________
    <Browsable(True), _
     cDisplayName("Legend Border"), _
     cCategory("Border Lines\4"), _
     cDescription("Sets legend area border properties.") _
     > _
    Public Property LegendBorder() As cGraphBorder
        Get
            Return m_LegendBorder
        End Get
        Set(ByVal Value As cGraphBorder)
            ' Like the other borders, a legend border assigned here keeps its existing Container.
            m_LegendBorder = Value
        End Set
    End Property

    '
    ' ShowSecondaryGridLinesWithPrimary property:
    ' _____________________________________________________________________________________________
    <cUnit(cDisplayUnit.eType.TextYesNo, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    TypeConverter(GetType(cYesNoTypeConverter)), _
    cDisplayName("Show Secondary Grids With Primary"), _
    cCategory("Grid Lines\5"), _
    cDescription("True if secondary axis grid lines are shown with primary."), _
    Browsable(True) _
    > _
    Public Property ShowSecondaryGridLinesWithPrimary() As Boolean
        Get
            Return m_ShowSecondaryGridLinesWithPrimary
        End Get
        Set(ByVal Value As Boolean)
            ' The Yes/No converter shows this Boolean as text in the grid. It defaults to True for
            ' a new chart.
            m_ShowSecondaryGridLinesWithPrimary = Value
        End Set
    End Property

    '
    ' BorderPixels property
    ' _____________________________________________________________________________________________
    <TypeConverter(GetType(cGlobalConverter)) _
    , Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , Browsable(True) _
    , cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.CanNotBeLessThan, cUnitAttribute.eCheckMax.None, 0, 0, 0) _
    , cDisplayName("Edge Pixels With Text") _
    , cCategory("Edge Spaces\3") _
    , cDescription("Number of clear pixels at edges with text.") _
    > _
    Public Property BorderPixelsWithText() As Integer
        Get
            ' The cUnit attribute carries a "can not be less than" check with a minimum of 0 for
            ' the grid's unit handling. The setter itself stores any Integer, including negatives.
            Return m_BorderPixelsWithText
        End Get
        Set(ByVal value As Integer)
            m_BorderPixelsWithText = value
        End Set
    End Property

    ''' <summary>
    ''' Same attribute set as BorderPixelsWithText. It defaults to 20 pixels, against 5 for edges
    ''' with text.
    ''' </summary>
    <TypeConverter(GetType(cGlobalConverter)) _
    , Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , Browsable(True) _
    , cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.CanNotBeLessThan, cUnitAttribute.eCheckMax.None, 0, 0, 0) _
    , cDisplayName("Edge Pixels Without Text") _
    , cCategory("Edge Spaces\3") _
    , cDescription("Number of clear pixels at edges without text.") _
    > _
    Public Property BorderPixelsWithoutText() As Integer
        Get
            Return m_BorderPixelsWithoutText
        End Get
        Set(ByVal value As Integer)
            ' No range check in the setter, so any limit depends on the grid's handling of the
            ' cUnit attribute.
            m_BorderPixelsWithoutText = value
        End Set
    End Property

    '
    ' SpacePixels property
    ' _____________________________________________________________________________________________
    <TypeConverter(GetType(cGlobalConverter)) _
    , Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.CanNotBeLessThan, cUnitAttribute.eCheckMax.None, 0, 0, 0) _
    , Browsable(True) _
    , cDisplayName("Space Pixels") _
    , cCategory("Edge Spaces\3") _
    , cDescription("Number of clear pixels at internal spaces.") _
    > _
    Public Property SpacePixels() As Integer
        Get
            ' Defaults to 5 pixels for a new chart. Its cUnit check has the same 0 minimum as the
            ' edge pixel properties.
            Return m_SpacePixels
        End Get
        Set(ByVal value As Integer)
            m_SpacePixels = value
        End Set
    End Property

    '
    ' Snap stuff:
    ' _____________________________________________________________________________________________
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    TypeConverter(GetType(cEnumTypeConverter)), _
    cDisplayName("Snap Type"), _
    cCategory("Snap\1"), _
    cDescription("Sets the snap type."), _
    [ReadOnly](False), _
    Browsable(True) _
    > _
    Public Property SnapType() As eSnapType
        Get
            ' Defaults to eSnapType.ToPoints. The enum converter lets the grid show the enum's
            ' members by name.
            Return m_SnapType
        End Get
        Set(ByVal value As eSnapType)
            m_SnapType = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Vertical for a new chart.
    ''' </summary>
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    TypeConverter(GetType(cEnumTypeConverter)), _
    cDisplayName("Function Line Snap Direction"), _
    cCategory("Snap\1"), _
    cDescription("Sets the mouse crosshair direction to which a snap to function line occurs."), _
    Browsable(True), _
    [ReadOnly](False) _
    > _
    Public Property SnapToFunctionLineDirection() As eSnapToFunctionLineDirection
        Get
            Return m_SnapToFunctionLineDirection
        End Get
        Set(ByVal value As eSnapToFunctionLineDirection)
            m_SnapToFunctionLineDirection = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to LineOnly for a new chart.
    ''' </summary>
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    TypeConverter(GetType(cEnumTypeConverter)), _
    cDisplayName("Function Line Snap Type"), _
    cCategory("Snap\1"), _
    cDescription("Sets whether the snap is to the function line only or to the function line and also the function points."), _
    Browsable(True), _
    [ReadOnly](False) _
    > _
    Public Property SnapToFunctionLineType() As eSnapToFunctionLineType
        Get
            Return m_SnapToFunctionLineType
        End Get
        Set(ByVal value As eSnapToFunctionLineType)
            m_SnapToFunctionLineType = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to ToMouseCrosshair for a new chart.
    ''' </summary>
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
     TypeConverter(GetType(cEnumTypeConverter)), _
     cDisplayName("Function Line Point Snap Type"), _
     cCategory("Snap\1"), _
     cDescription("Sets whether the snap to function line points occurs when the mouse crosshair crosses the point or when the mouse cursor nears the point."), _
     Browsable(True), _
     [ReadOnly](False) _
    > _
    Public Property SnapToFunctionLinePointType() As eSnapToFunctionLinePointType
        Get
            Return m_SnapToFunctionLinePointType
        End Get
        Set(ByVal value As eSnapToFunctionLinePointType)
            m_SnapToFunctionLinePointType = value
        End Set
    End Property

    ''' <summary>
    ''' The combo box converter and editor present this index as a choice in the grid. It is stored
    ''' as a zero-based position in the plot function collection.
    ''' </summary>
    <TypeConverter(GetType(cComboBoxConverter)), _
    Editor(GetType(cComboBoxEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    cDisplayName("Snap To This Function"), _
    cCategory("Snap\1"), _
    cDescription("The function snapped to when the snap type is to snap to a function line."), _
    [ReadOnly](False), _
    Browsable(True) _
    > _
    Public Property SnapFunction() As Integer
        Get
            Return m_SnapFunction
        End Get
        Set(ByVal value As Integer)
            ' Only the upper end is limited. With 3 plot functions the largest index is 2, so
            ' setting 5 stores 2. With an empty collection, Count - 1 is -1, so any value above -1
            ' becomes -1. Negative values below -1 pass through unchanged. If m_PlotFunction is
            ' Nothing, reading Count raises a NullReferenceException.
            If value > m_PlotFunction.Count - 1 Then value = m_PlotFunction.Count - 1
            m_SnapFunction = value
        End Set
    End Property

    ''' <summary>
    ''' A pixel distance; it defaults to 8. The setter stores the value without checking it against
    ''' the cUnit minimum.
    ''' </summary>
    <TypeConverter(GetType(cGlobalConverter)) _
    , Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)) _
    , cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.CanNotBeLessThan, cUnitAttribute.eCheckMax.None, 0, 0, 0) _
    , cDisplayName("Snap Tolerance") _
    , cCategory("Snap\1") _
    , cDescription("When the mouse is within this many pixels of a plot function point, it snaps to the point.") _
    , Browsable(True) _
    > _
    Public Property SnapTolerance() As Integer  'In pixels
        Get
            Return m_SnapTolerance
        End Get
        Set(ByVal value As Integer)
            m_SnapTolerance = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False, so no snap dot is drawn on a new chart unless this is turned on.
    ''' </summary>
    <cUnit(cDisplayUnit.eType.TextYesNo, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    TypeConverter(GetType(cYesNoTypeConverter)), _
    cDisplayName("Show Colored Dot at Snap"), _
    cCategory("Snap\1"), _
    cDescription("Toggles the option to show a colored dot at the snap point."), _
    Browsable(True) _
    > _
    Public Property SnapColoredDot() As Boolean  'True to show a colored dot at the snap point.
        Get
            Return m_SnapColoredDot
        End Get
        Set(ByVal value As Boolean)
            m_SnapColoredDot = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Color.Red. Unlike the other color-like properties nearby, it lists no
    ''' TypeConverter attribute.
    ''' </summary>
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    cDisplayName("Snap Colored Dot Color"), _
    cCategory("Snap\1"), _
    cDescription("Sets the color of the colored dot used to show a snap."), _
    Browsable(True) _
    > _
    Public Property SnapColoredDotColor() As Color  'The graph point color to use for colored dot
        Get
            Return m_SnapColoredDotColor
        End Get
        Set(ByVal value As Color)
            m_SnapColoredDotColor = value
        End Set
    End Property

    ''' <summary>
    ''' This cUnit attribute passes 1 as its minimum, unlike the 0 used by the other pixel counts.
    ''' The setter still accepts any Integer. It defaults to 4.
    ''' </summary>
    <cUnit(cDisplayUnit.eType.UnitlessLong, cUnitAttribute.eCheckMin.CanNotBeLessThan, cUnitAttribute.eCheckMax.None, 1, 0, 0), _
    TypeConverter(GetType(cGlobalConverter)), _
    Editor(GetType(cCalculatorEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    cDisplayName("Snap Colored Dot Radius in Pixels"), _
    cCategory("Snap\1"), _
    cDescription("Radius of the colored snap dot in pixels."), _
    Browsable(True) _
    > _
    Public Property SnapColoredDotRadiusPixels() As Integer  'The radius of the colored dot that shows the current snap (in pixels).
        Get
            Return m_SnapColoredDotRadiusPixels
        End Get
        Set(ByVal value As Integer)
            m_SnapColoredDotRadiusPixels = value
        End Set
    End Property

    '
    ' CoordinatesLabelTextExtent property
    ' _____________________________________________________________________________________________
    <TypeConverter(GetType(cEnumTypeConverter)), _
     Browsable(False), _
     cDisplayName("Mouse Coordinates Text Extent"), _
     cCategory("Text Extent\0"), _
     cDescription("Controls the amount of text shown as the mouse moves around the plot.") _
     > _
    Public Property CoordinatesLabelTextExtent() As eCoordinatesLabelTextExtent
        Get
            ' Hidden from the grid by Browsable(False). It defaults to
            ' PrimaryAndSecondaryAndPointInfo.
            Return m_CoordinatesLabelTextExtent
        End Get
        Set(ByVal value As eCoordinatesLabelTextExtent)
            m_CoordinatesLabelTextExtent = value
        End Set
    End Property

    '
    ' MaxMinLabelTextExtent property
    ' _____________________________________________________________________________________________
    <TypeConverter(GetType(cEnumTypeConverter)), _
     Browsable(False), _
     cDisplayName("Max/Min Text Extent"), _
     cCategory("Text Extent\0"), _
     cDescription("Controls the amount of text shown in the max/min text.") _
     > _
    Public Property MaxMinLabelTextExtent() As eCoordinatesLabelTextExtent
        Get
            ' Shares the eCoordinatesLabelTextExtent type with CoordinatesLabelTextExtent but
            ' defaults to the smaller PrimaryAndPointInfo. It is also hidden from the grid.
            Return m_MaxMinLabelTextExtent
        End Get
        Set(ByVal value As eCoordinatesLabelTextExtent)
            m_MaxMinLabelTextExtent = value
        End Set
    End Property

    '
    ' BackColor property
    ' _____________________________________________________________________________________________
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    cDisplayName("Background Color"), _
    cCategory("Background Colors\6"), _
    cDescription("Sets the overall graph area background color."), _
    Browsable(True) _
    > _
    Public Property BackColor() As Color
        Get
            ' Defaults to LightGray. Because GridLineColor was copied from it at initialization,
            ' changing this later leaves the grid line color as it was.
            Return m_BackColor
        End Get
        Set(ByVal Value As Color)
            m_BackColor = Value
        End Set
    End Property

    '
    ' Plot area back color property
    ' _____________________________________________________________________________________________
    <cDisplayName("Plot Area Background Color"), _
     cCategory("Background Colors\6"), _
     cDescription("Sets the plot area background color (also applies to legend area)."), _
     cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
     Browsable(True) _
     > _
    Public Property BackColorPlot() As Color
        Get
            ' Defaults to White. Per its description, it also colors the legend area.
            Return m_BackColorPlot
        End Get
        Set(ByVal Value As Color)
            m_BackColorPlot = Value
        End Set
    End Property

    '
    ' GridLineColor
    ' _____________________________________________________________________________________________
    <cUnit(cDisplayUnit.eType.TextRegular, cUnitAttribute.eCheckMin.None, cUnitAttribute.eCheckMax.None, 0, 0, 0), _
    cDisplayName("Grid Line Color"), _
    cCategory("Grid Lines\5"), _
    cDescription("Sets the plot grid line color."), _
    Browsable(True) _
    > _
    Public Property GridLineColor() As Color
        Get
            ' For a new chart this starts equal to the LightGray back color and is independent of
            ' it afterwards.
            Return m_GridLineColor
        End Get
        Set(ByVal Value As Color)
            m_GridLineColor = Value
        End Set
    End Property

    '
    ' MouseCrossHairs
    ' _____________________________________________________________________________________________
    <cCategory("Cross Hairs\2"), _
        cDisplayName("Mouse Cross hairs"), _
        cDescription("Sets mouse cross hair properties.  The cross hairs are visisble when the mouse is in the graph plot area."), _
        Browsable(True) _
        > _
    Public Property MouseCrossHairs() As cGraphCrossHairs
        Get
            ' Always reads entry 0. A chart copied from a source with no crosshairs has an empty
            ' collection, so indexing it fails.
            Return Me.m_GraphCrossHairCollection(0)
        End Get
        Set(ByVal Value As cGraphCrossHairs)
            ' Replaces entry 0 in place rather than adding, so entry 0 must already exist. The
            ' replacement's Container is not set here.
            Me.m_GraphCrossHairCollection(0) = Value
        End Set
    End Property

    '
    ' Property grid specific properties
    ' _____________________________________________________________________________________________
    <Browsable(False) _
     > _
    Public Property PropertyGridOKToShow() As Boolean
        Get
            ' Hidden from the grid. It defaults to True, and a copy takes the source's value.
            Return m_PropertyGridOKToShow
        End Get
        Set(ByVal Value As Boolean)
            m_PropertyGridOKToShow = Value
        End Set
    End Property

    '
    ' Mouse event (move, click) databases
    ' _____________________________________________________________________________________________
    <Browsable(False) _
     > _
    Public Property MouseEventsActive() As Boolean
        Get
            ' Assigning to the property name returns the value, the same as a Return statement. It
            ' defaults to False for a new chart.
            MouseEventsActive = m_MouseEventsActive
        End Get
        Set(ByVal Value As Boolean)
            m_MouseEventsActive = Value
        End Set
    End Property

    '
    ' Graph static drawing area rectangles (all in pixels)
    ' _____________________________________________________________________________________________
    '  1. Used in re-drawing annotations.
    ' _____________________________________________________________________________________________
    <Browsable(False) _
     > _
    Public ReadOnly Property SavedPlotRectangle() As Rectangle
        Get
            ' Read-only from outside. A copy starts with the source's saved rectangle, while the
            ' references to the source's on-screen controls are cleared.
            Return m_SavedPlotRectangle
        End Get
    End Property

    '
    ' Graph static drawing area rectangles (all in pixels)
    ' _____________________________________________________________________________________________
    '  1. Used for drawing crosshairs.
    ' _____________________________________________________________________________________________
    <Browsable(False) _
     > _
    Public ReadOnly Property SavedLegendRectangle() As Rectangle
        Get
            ' Read-only like SavedPlotRectangle, and carried over from the source when copying.
            Return m_SavedLegendRectangle
        End Get
    End Property

    '
    ' RequiredLegendWidthToFitTextInPixels property
    ' _____________________________________________________________________________________________
    <Browsable(False) _
     > _
    Public ReadOnly Property RequiredLegendWidthToFitTextInPixels() As Integer
        Get
            ' Holds 0 for a new chart and the source's value for a copy. There is no public
            ' setter.
            Return m_RequiredLegendWidthToFitTextInPixels
        End Get
    End Property

    '
    ' FormIcon property
    ' _____________________________________________________________________________________________
    <Browsable(False) _
     > _
    Public Property FormIcon() As System.Drawing.Icon
        Get
            ' Defaults to Nothing. A copied chart refers to the same Icon instance as its source.
            Return m_FormIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            m_FormIcon = value
        End Set
    End Property
#End Region

#End Region

End Class
