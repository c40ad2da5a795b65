' Holds the state of one interactive graph, along with its constructors and clone path. Fields
' hold the graph's parts (title, legend, axes, plot functions, borders, annotations, lines and
' cross hairs), its colors and snap settings, saved layout rectangles, and the flags for zooming
' and annotation dragging. The form constructor runs Initialize first. It then fills the legend,
' title and axis settings from its arguments and builds the popup menu and print objects. The
' parameterless path runs only Initialize, and the copy path goes through InitializeMeFrom, which
' Clone reaches via the copy constructor. Form, picture box, menu, print and property-grid objects
' sit in WithEvents fields, so any Handles handlers on them follow whichever object is assigned.
Option Strict On
Option Explicit On

Imports System.ComponentModel

<TypeConverter(GetType(cGraph.PropertyNameSorter)), DefaultProperty("XAxis")> Partial Public Class cGraph
    Inherits cModelBase

#Region " Class Version Constant "

    Private Const s_ClassVersion As Integer = 1

#End Region  'Class Version Constant

#Region " Class Data Members "

    Private m_PropertyGridHeaderCaption As String

    Private m_Title As cGraphLabel
    Private m_Legend As cGraphLegend
    Private m_XAxis As cGraphAxis
    Private m_YAxis As cGraphAxis
    Private m_PlotFunction As cGraphPlotFunctionCollection
    Private m_Border As cGraphBorder
    Private m_PlotBorder As cGraphBorder
    Private m_LegendBorder As cGraphBorder
    Private m_Annotation As cGraphAnnotationCollection
    Private m_GraphLine As cGraphLineCollection

    Private m_BackColor As Color
    Private m_BackColorPlot As Color
    Private m_GridLineColor As Color

    Private m_ShowSecondaryGridLinesWithPrimary As Boolean

    Private m_BorderPixelsWithText As Integer
    Private m_BorderPixelsWithoutText As Integer
    Private m_SpacePixels As Integer

    Private m_SnapType As eSnapType
    Private m_SnapToFunctionLineDirection As eSnapToFunctionLineDirection
    Private m_SnapToFunctionLineType As eSnapToFunctionLineType
    Private m_SnapToFunctionLinePointType As eSnapToFunctionLinePointType
    Private m_SnapFunction As Integer         'Function number for the line on which to snap.
    Private m_SnapTolerance As Integer
    Private m_SnapColoredDot As Boolean
    Private m_SnapColoredDotColor As Color
    Private m_SnapColoredDotRadiusPixels As Integer

    Private m_UnitsTypeForXLabels As cDisplayUnit.eType
    Private m_UnitsTypeForYLabels As cDisplayUnit.eType

    Private m_CoordinatesLabelTextExtent As eCoordinatesLabelTextExtent
    Private m_MaxMinLabelTextExtent As eCoordinatesLabelTextExtent

    Private m_GraphCrossHairCollection As cGraphCrossHairCollection

    Private m_PropertyGridOKToShow As Boolean

    Private m_MouseEventsActive As Boolean
    Public Event PlotArea_MouseEnter As PlotArea_MouseEnterEventHandler
    Public Event PlotArea_MouseLeave As PlotArea_MouseLeaveEventHandler
    Public Event PlotArea_MouseMove As PlotArea_MouseMoveEventHandler
    Public Event PlotArea_MouseDown As PlotArea_MouseDownEventHandler
    Public Event PlotArea_MouseUp As PlotArea_MouseUpEventHandler
    Private m_MouseInPlotArea As Boolean

    Private m_GraphsWithDelegateCrossHairs As cGraphsWithDelegateCrossHairsCollection

    Private m_SavedFullRectangle As Rectangle
    Private m_SavedPlotRectangle As Rectangle
    Private m_SavedLegendRectangle As Rectangle
    Private m_SavedTitleRect As Rectangle
    Private m_SavedXAxisLabelRect As Rectangle
    Private m_SavedXAxisDataRect As Rectangle
    Private m_SavedYAxisLabelRect As Rectangle
    Private m_SavedYAxisDataRect As Rectangle
    Private m_SavedXAxisSecondaryLabelRect As Rectangle
    Private m_SavedXAxisSecondaryDataRect As Rectangle
    Private m_SavedYAxisSecondaryLabelRect As Rectangle
    Private m_SavedYAxisSecondaryDataRect As Rectangle
    Private m_SavedXAxisExponentRect As Rectangle
    Private m_SavedYAxisExponentRect As Rectangle
    Private m_SavedStartX As Double
    Private m_SavedEndX As Double
    Private m_SavedStartY As Double
    Private m_SavedEndY As Double

    Private m_BackgroundImageSet As Boolean
    Private m_XAxisSavedZoomMin As Double
    Private m_XAxisSavedZoomMax As Double
    Private m_YAxisSavedZoomMin As Double
    Private m_YAxisSavedZoomMax As Double
    Private m_SavedForm As Form
    Private m_SavedPicBox As PictureBox
    Private m_SavedLblCoordinates As Label
    Private m_SavedLblMaxMin As Label
    Private m_ExpandedFormShowing As Boolean
    Private m_DoingZoom As Boolean
    Private m_IsZoomed As Boolean

    Private m_DoingAnnotationDrag As Boolean
    Private m_AnnotationIndex As Integer
    Private m_AnnotationItemType As eAnnotationDragItemType
    Private m_SavedAnnotation As cGraphAnnotation
    Private m_AnnotationDragX1 As Double
    Private m_AnnotationDragY1 As Double
    Private m_AnnotationDragX2 As Double
    Private m_AnnotationDragY2 As Double
    Private m_SavedAnnotationHorizontalCoordinate As Double
    Private m_SavedAnnotationVerticalCoordinate As Double
    Private m_SavingBitmapForAnnotationDrag As Boolean
    Private m_SettingBackgroundImage As Boolean

    Private m_SnapCoordinatesLabelType As eCoordinatesLabelType
    Private m_SnapColoredDotType As eCoordinatesLabelType

    Private m_AnnotationWasDeleted As Boolean

    Private m_TemporaryForm As Form

    ' Saved Bitmaps for background and foreground (rubberband while drawing)
    Private m_BackgroundBitmap As Bitmap
    Private m_ForegroundBitmap As Bitmap

    ' Temporary bitmap for printing
    Private m_PrintBitmap As Bitmap

    ' Keep track of space defined and text size to see if an actual width adjustment is required
    Private m_RequiredLegendWidthToFitTextInPixels As Integer

#End Region  'Class Data Members

#Region " Class Constants "

    ''' <summary>
    ''' This is Shared, so one counter serves every cGraph in the process rather than one per graph;
    ''' a change made through any graph is seen by all the others.
    ''' </summary>
    Private Shared s_MarkerShapeCounter As Integer

    Private Const CategoryPlotAxes As String = "Plot Axes\10"
    Private Const CategoryPlotFunctions As String = "Plot Functions\9"
    Private Const CategoryLegendAndTitle As String = "Legend and Title\8"
    Private Const CategoryAnnotations As String = "Annotations\7"
    Private Const CategoryBackgroundColors As String = "Background Colors\6"
    Private Const CategoryGridLines As String = "Grid Lines\5"
    Private Const CategoryBorderLines As String = "Border Lines\4"
    Private Const CategoryEdgeSpaces As String = "Edge Spaces\3"
    Private Const CategoryCrossHairs As String = "Cross Hairs\2"
    Private Const CategorySnap As String = "Snap\1"
    Private Const CategoryTextExtent As String = "Text Extent\0"

#End Region

#Region " Form Data Members "

    Private m_IsPrinting As Boolean                          'Used to avoid unnecessary repaint of the background image

    Private m_PrintPreviewDialog As PrintPreviewDialog
    Private m_PageSetupDialog As PageSetupDialog
    ''' <summary>
    ''' Because this field is WithEvents, assigning a new PrintDocument detaches the class's Handles
    ''' handlers from the old object and attaches them to the new one, which happens when
    ''' CreateMenuAndPrintObjects assigns it.
    ''' </summary>
    Private WithEvents m_PrintDocument As Printing.PrintDocument
    Private WithEvents m_PicBox As PictureBox
    Private WithEvents m_Form As Form
    Private m_LblCoordinates As Label
    Private m_LblMaxMin As Label

    Private m_FormIcon As Icon

    Private WithEvents m_PopupMenu As ContextMenuStrip
    Private WithEvents m_MenuPropertyGrid As ToolStripMenuItem
    ''' <summary>
    ''' Separators are plain fields rather than WithEvents, so no Handles clause can bind to them;
    ''' only the WithEvents items can carry click handlers.
    ''' </summary>
    Private m_MenuSeparator1 As ToolStripItem
    Private WithEvents m_MenuResizableGraph As ToolStripItem
    Private m_MenuSeparator2 As ToolStripItem
    Private WithEvents m_MenuAnnotate As ToolStripItem
    Private m_MenuSeparator3 As ToolStripItem
    Private WithEvents m_MenuPrintSetup As ToolStripItem
    Private WithEvents m_MenuPrint As ToolStripItem
    Private m_MenuSeparator4 As ToolStripItem
    Private WithEvents m_MenuCaptureBitmap As ToolStripItem
    Private m_MenuSeparator5 As ToolStripItem
    Private WithEvents m_MenuClearZoom As ToolStripItem
    Private WithEvents m_MenuClearMaxMin As ToolStripItem
    Private m_MenuSeparator6 As ToolStripItem
    Private WithEvents m_MenuRefresh As ToolStripItem

    Private WithEvents m_PropertyGridForm As Form
    Private WithEvents m_PropertyGrid As PropertyGrid

#End Region

#Region " Constructors "

    'Constructors
    ' Default constructor
    Public Sub New()
        ' This delegates to New(True), so a graph made this way runs Initialize but gets no form,
        ' picture box, menu or print objects here.
        Me.New(True)
    End Sub  'New

    ''' <summary>
    ''' With DoInitialize set to False, Initialize is skipped, so this constructor does nothing
    ''' beyond the base constructor's work; both paths pass False to the base.
    ''' </summary>
    Public Sub New(DoInitialize As Boolean)

        MyBase.New(False)

        If DoInitialize Then
            Me.Initialize()
        End If

    End Sub  'New

    ''' <summary>
    ''' The ByRef form and picture box are only copied into fields and never reassigned, so the
    ''' caller's variables are unchanged. Every optional argument has a default: empty texts hide
    ''' the title and axis labels, the legend stays hidden, and both axes are linear.
    ''' </summary>
    Public Sub New(ByRef MyForm As Form, ByRef picBox As PictureBox, Optional PropertyGridHeaderCaption As String = "", Optional LegendVisible As Boolean = False, Optional TitleLabel As String = "",
     Optional HorizontalLabel As String = "", Optional VerticalLabel As String = "", Optional HorizontalAxisType As cGraphAxis.eAxisType = cGraphAxis.eAxisType.Linear, Optional VerticalAxisType As cGraphAxis.eAxisType = cGraphAxis.eAxisType.Linear)

        ' Initialize runs before anything else here because the lines below set properties on the
        ' legend, title and axis objects.
        Me.Initialize()

        ' Assigning these WithEvents fields attaches this class's Handles handlers for the form
        ' and picture box to the caller's controls.
        m_Form = MyForm
        m_PicBox = picBox

        m_PropertyGridHeaderCaption = PropertyGridHeaderCaption

        Me.Legend.Visible = LegendVisible
        Me.Title.Text = TitleLabel

        ' A title is shown only when it has text. VB string equality treats Nothing as equal to
        ' "", so both an omitted title and a Nothing title hide the title.
        Me.Title.Visible = (Me.Title.Text <> "")

        ' For example, passing "Time" as HorizontalLabel gives a visible X-axis label reading
        ' Time, while omitting it leaves "" and the label hidden.
        m_XAxis.Label.Text = HorizontalLabel
        ' An axis label shows when it has text; with none it is hidden, so it draws no empty label.
        m_XAxis.Label.Visible = (m_XAxis.Label.Text <> "")
        m_XAxis.AxisType = HorizontalAxisType

        m_YAxis.Label.Text = VerticalLabel
        m_YAxis.Label.Visible = (m_YAxis.Label.Text <> "")
        m_YAxis.AxisType = VerticalAxisType

        ' These objects are built last, after the form and picture box are stored; among the
        ' constructors shown, only this one calls it directly.
        CreateMenuAndPrintObjects()

    End Sub  'New

    ''' <summary>
    ''' Builds the print document, its dialogs and the popup menu. The form constructor runs it, and
    ''' SetForm runs it for a graph made any other way (New(), Read, Clone).
    ''' </summary>
    Private Sub CreateMenuAndPrintObjects()

        ' The print document is created first because the page-setup dialog at the end of this
        ' group is pointed at it.
        m_PrintDocument = New Printing.PrintDocument

        m_PrintPreviewDialog = New PrintPreviewDialog
        m_PageSetupDialog = New PageSetupDialog
        ' AllowPrinter enables the dialog's Printer button, so the user can also choose a printer
        ' from page setup.
        m_PageSetupDialog.AllowPrinter = True
        m_PageSetupDialog.Document = m_PrintDocument

        ' Items appear in the menu in the order they are added below, so reordering the Add calls
        ' reorders the popup menu.
        m_PopupMenu = New ContextMenuStrip

        ' For ordinary text, ContextMenuStrip.Items.Add(String) creates a ToolStripMenuItem, so
        ' this DirectCast succeeds; the other items are kept as ToolStripItem, the type Add
        ' returns.
        m_MenuPropertyGrid = DirectCast(m_PopupMenu.Items.Add("Show Property &Grid..."), ToolStripMenuItem)
        ' Passing "-" makes Add create a ToolStripSeparator instead of a menu item, which is why
        ' the separator fields are typed ToolStripItem.
        m_MenuSeparator1 = m_PopupMenu.Items.Add("-")
        m_MenuResizableGraph = m_PopupMenu.Items.Add("Display As Resizable &Graph...")
        m_MenuSeparator2 = m_PopupMenu.Items.Add("-")
        m_MenuAnnotate = m_PopupMenu.Items.Add("Add &Annotation")
        m_MenuSeparator3 = m_PopupMenu.Items.Add("-")
        m_MenuPrintSetup = m_PopupMenu.Items.Add("Print &Setup...")
        m_MenuPrint = m_PopupMenu.Items.Add("&Print...")
        m_MenuSeparator4 = m_PopupMenu.Items.Add("-")
        m_MenuCaptureBitmap = m_PopupMenu.Items.Add("Capture &Bitmap...")
        m_MenuSeparator5 = m_PopupMenu.Items.Add("-")
        m_MenuClearZoom = m_PopupMenu.Items.Add("&Clear Zoom")
        m_MenuClearMaxMin = m_PopupMenu.Items.Add("Clear &Max and Min Values")
        m_MenuSeparator6 = m_PopupMenu.Items.Add("-")
        m_MenuRefresh = m_PopupMenu.Items.Add("Refresh")

    End Sub  'CreateMenuAndPrintObjects

    ''' <summary>
    ''' The base gets False, as in New(Boolean), and InitializeMeFrom then takes this graph's state
    ''' from value; Clone depends on this constructor.
    ''' </summary>
    Public Sub New(value As cGraph)

        MyBase.New(False)

        'This constructor is used to initialize this object from another instance of the same object.
        Me.InitializeMeFrom(value)

    End Sub  'New

#End Region  'Constructors

#Region " Cloning "

    ''' <summary>
    ''' The copy is returned typed as cModelBase to match the override, so callers that need cGraph
    ''' members must cast the result back to cGraph.
    ''' </summary>
    Public Overrides Function Clone() As cModelBase
        Return New cGraph(Me)
    End Function

#End Region  'Cloning

End Class  'cGraph
