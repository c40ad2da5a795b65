' Defines the graph's option enumerations and plot-area mouse delegates, and wires the graph into
' a property grid. Annotations are added at the centre of the saved plot rectangle and edited in a
' modal property-grid dialog. That dialog redraws on every change, and on cancel it can swap in a
' clone taken before editing. A Delete button inside the dialog marks the annotation dead instead.
' Edits made in the main grid run through PropertyValueChanged, which repairs the SnapFunction
' index, shows or hides the snap properties, refreshes the grid and redraws. ConvertTo,
' ConvertFrom and GetDescriptionList map the integer SnapFunction to and from legend text for a
' combo box.
Imports System.Windows.Forms

Imports ZENLELIX.Common.Framework
Imports ZENLELIX.Common.FilePath
Imports ZENLELIX.Common.Graphics
Imports System.Drawing.Text
Imports ZENLELIX.Common.Framework.StringFunctions
Imports ZENLELIX.Common.Framework.RandomNumbers
Imports ZENLELIX.Common.FileFolder
Imports ZENLELIX.Common.Framework.MathFunctions
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Imports ZENLELIX.Common.cDisplayUnit
Imports ZENLELIX.Common.cDescription


Partial Public Class cGraph
    Inherits cModelBase

#Region " Subclasses "


    ''' <summary>
    ''' Each member carries a cGraph.cDescription attribute, which resolves to the nested
    ''' cDescriptionAttribute class defined at the end of this file; numbering starts at 1, so 0 is
    ''' not a named value.
    ''' </summary>
    Public Enum eCoordinatesLabelType
        <cGraph.cDescription("Not Snapped")> NotSnapped = 1
        <cGraph.cDescription("Snapped")> Snapped = 2
        <cGraph.cDescription("Max")> Max = 3
        <cGraph.cDescription("Min")> Min = 4
    End Enum


    Public Enum eLineLayer
        <cGraph.cDescription("Static Layer")> StaticLayer = 1
        <cGraph.cDescription("Dynamic Layer")> DynamicLayer = 2
    End Enum


    Public Enum eLineType
        <cGraph.cDescription("Horizontal At Y1 Coordinate")> HorizontalAtY1Coord = 1
        <cGraph.cDescription("Vertical At X1 Coordinate")> VerticalAtX1Coord = 2
        <cGraph.cDescription("User")> User = 3
    End Enum


    Public Enum eSnapToFunctionLineDirection
        <cGraph.cDescription("Horizontal")> Horizontal = 1
        <cGraph.cDescription("Vertical")> Vertical = 2
    End Enum


    Public Enum eSnapToFunctionLinePointType
        <cGraph.cDescription("To Mouse Crosshair")> ToMouseCrosshair = 1
        <cGraph.cDescription("To Mouse Cursor")> ToMouseCursor = 2
    End Enum


    ''' <summary>
    ''' SetAttributes shows SnapToFunctionLinePointType in the grid only when this is LineAndPoints
    ''' and SnapType is ToPlotFunctionLine.
    ''' </summary>
    Public Enum eSnapToFunctionLineType
        <cGraph.cDescription("Function Line Only")> LineOnly = 1
        <cGraph.cDescription("Line and Points")> LineAndPoints = 2
    End Enum


    Public Enum eCoordinatesLabelTextExtent
        <cGraph.cDescription("Primary Only")> PrimaryOnly = 1
        <cGraph.cDescription("Primary and Point Info")> PrimaryAndPointInfo = 2
        <cGraph.cDescription("Primary and Secondary")> PrimaryAndSecondary = 3
        <cGraph.cDescription("Primary, Secondary and Point Info")> PrimaryAndSecondaryAndPointInfo = 4
    End Enum


    ''' <summary>
    ''' None is 0 and Both is 3, the numeric sum of Horizontal and Vertical, although the enum
    ''' carries no Flags attribute.
    ''' </summary>
    Public Enum eMouseCrossHairType
        <cGraph.cDescription("None")> None = 0
        <cGraph.cDescription("Horizontal")> Horizontal = 1
        <cGraph.cDescription("Vertical")> Vertical = 2
        <cGraph.cDescription("Both")> Both = 3
    End Enum


    ''' <summary>
    ''' SetAttributes treats None and ToPoints alike for the line-snap properties; only
    ''' ToPlotFunctionLine exposes direction, line type, point type and SnapFunction, while None
    ''' also hides tolerance and the coloured dot.
    ''' </summary>
    Public Enum eSnapType
        <cGraph.cDescription("None")> None = 0
        <cGraph.cDescription("To Points")> ToPoints = 1
        <cGraph.cDescription("To Plot Function Line")> ToPlotFunctionLine = 2
    End Enum


    Public Enum eMarkerShapeType
        <cGraph.cDescription("Circle")> Circle = 1
        <cGraph.cDescription("Square")> Square = 2
        <cGraph.cDescription("Diamond")> Diamond = 3
        <cGraph.cDescription("Triangle")> Triangle = 4
        <cGraph.cDescription("X")> X = 5
        <cGraph.cDescription("Cross")> Cross = 6
    End Enum


    Public Enum eAnnotationDragItemType
        <cGraph.cDescription("None")> None = 0
        <cGraph.cDescription("Free End")> FreeEnd = 1
        <cGraph.cDescription("Text")> Text = 2
    End Enum
#End Region

#Region " Delegates "
    ''' <summary>
    ''' All five plot-area mouse delegates share one signature: the sender, the position as Double
    ''' plot coordinates, and secondary X and Y passed as strings.
    ''' </summary>
    Public Delegate Sub PlotArea_MouseDownEventHandler(ByVal sender As Object, ByVal x As Double, ByVal y As Double, ByVal secondaryX As String, ByVal secondaryY As String)
    Public Delegate Sub PlotArea_MouseEnterEventHandler(ByVal sender As Object, ByVal x As Double, ByVal y As Double, ByVal secondaryX As String, ByVal secondaryY As String)
    Public Delegate Sub PlotArea_MouseLeaveEventHandler(ByVal sender As Object, ByVal x As Double, ByVal y As Double, ByVal secondaryX As String, ByVal secondaryY As String)
    Public Delegate Sub PlotArea_MouseMoveEventHandler(ByVal sender As Object, ByVal x As Double, ByVal y As Double, ByVal secondaryX As String, ByVal secondaryY As String)
    Public Delegate Sub PlotArea_MouseUpEventHandler(ByVal sender As Object, ByVal x As Double, ByVal y As Double, ByVal secondaryX As String, ByVal secondaryY As String)
#End Region

#Region " Fields "
#End Region

#Region " Properties "
#End Region

#Region " Annotation Properties "
    ''' <summary>
    ''' Creates a live annotation and returns its collection index through n. It calls Clean on a
    ''' non-empty collection before adding, redraws the graph, and returns True on every path
    ''' through this code.
    ''' </summary>
    Private Function AddAnnotation(ByRef n As Integer) As Boolean

        Dim Xcoord As Double, Ycoord As Double
        Dim sSecondaryX As String = ""
        Dim sSecondaryY As String = ""

        If Me.Annotation.Count > 0 Then
            Me.Annotation.Clean()
        End If

        Dim Annot As New cGraphAnnotation()
        n = Me.Annotation.Add(Annot)

        With Me.Annotation.Item(n)

            .Alive = True
            ' The default text uses the new index, so index 2 gives "Annotation2".
            .Text = "Annotation" & n

            Dim dummy As Boolean
            Dim pixelx As Integer
            Dim pixely As Integer

            ' Centre pixel of the saved plot rectangle; the halved size is a Double, and storing
            ' it in an Integer rounds it, so X=50 and Width=401 give 50+200.5, stored as 250.
            pixelx = m_SavedPlotRectangle.X + (m_SavedPlotRectangle.Width / 2)
            pixely = m_SavedPlotRectangle.Y + (m_SavedPlotRectangle.Height / 2)
            ' The pixel centre is turned into plot coordinates, which become the text anchor, so
            ' the text starts mid-plot whatever the axis ranges are.
            dummy = Me.GetMouseCoordinates(pixelx, pixely, Xcoord, Ycoord, sSecondaryX, sSecondaryY, False)
            .TextAnchorHorizontalCoordinate = Xcoord
            .TextAnchorVerticalCoordinate = Ycoord

            ' The leader line's free end is placed 30 pixels left and 20 pixels down from the
            ' anchor, clamped to the rectangle's left and bottom edges; with X=50, Y=40,
            ' Width=400, Height=300 it lands at pixel (220, 210).
            pixelx = pixelx - 30
            If pixelx < m_SavedPlotRectangle.X Then pixelx = m_SavedPlotRectangle.X
            pixely = pixely + 20
            If pixely > m_SavedPlotRectangle.Y + m_SavedPlotRectangle.Height Then pixely = m_SavedPlotRectangle.Y + m_SavedPlotRectangle.Height
            dummy = Me.GetMouseCoordinates(pixelx, pixely, Xcoord, Ycoord, sSecondaryX, sSecondaryY, False)
            .AttachLineFreeEndHorizontalCoordinate = Xcoord
            .AttachLineFreeEndVerticalCoordinate = Ycoord

        End With

        ' Clearing m_BackgroundImageSet before DrawNow is the pattern every change in this file
        ' follows before redrawing.
        m_BackgroundImageSet = False
        Me.DrawNow(False, False)

        ' The main grid is refreshed only when its form exists and is showing, so a new annotation
        ' appears there at once.
        If m_PropertyGridForm IsNot Nothing AndAlso m_PropertyGridForm.Visible Then
            m_PropertyGrid.Refresh()
        End If

        Return True
    End Function


    ''' <summary>
    ''' Opens a modal property grid on the selected annotation. The grid edits the live object, so
    ''' changes appear as they are made. The method assigns no return value, so it yields False.
    ''' </summary>
    Private Function EditAnnotationText() As Boolean
        m_AnnotationWasDeleted = False

        ' The container is saved separately because it is reassigned onto the annotation rebuilt
        ' from the clone, which keeps the parent link after a cancel.
        Dim OldContainer As cModelBase = m_Annotation.Item(m_AnnotationIndex).Container
        ' The snapshot is taken before the dialog opens, so a cancel can restore every property at
        ' once.
        Dim TempAnnotation As cGraphAnnotation = m_Annotation.Item(m_AnnotationIndex).Clone()

        Dim fGraphAnnotation = New fPropGrid()

        With fGraphAnnotation

            .picBox.Visible = False
            .cmdButton1.Visible = True
            .cmdButton1.Width = 120
            .cmdButton1.Text = "Delete Annotation"
            .Height = 450
            .GroupBox2.Width = 350

            .Text = "Graph Annotation Data"
            AddHandler .cmdButton1.Click, AddressOf DeleteAnnotationButton_Click
            AddHandler .PropertyGrid1.PropertyValueChanged, AddressOf TemporaryPropertyValueChanged
            ' The grid receives the live item rather than the clone, so
            ' TemporaryPropertyValueChanged can redraw each edit immediately.
            .PropertyGrid1.SelectedObject = Me.Annotation.Item(m_AnnotationIndex)
            .ShowIcon = False
            ' Stored so DeleteAnnotationButton_Click can close this same dialog.
            m_TemporaryForm = fGraphAnnotation
            ' ShowDialog blocks until the form closes, so the cancel and delete checks below see
            ' the final outcome; the form is disposed straight afterwards.
            fGraphAnnotation.ShowDialog()
            .Dispose()

            ' After a delete, the restore and the redraw are skipped because the delete handler
            ' has already redrawn the graph.
            If Not m_AnnotationWasDeleted Then
                If xForm.FormCancelled Then
                    ' A new annotation is built from the snapshot and put in place of the edited
                    ' item at the same index.
                    m_Annotation.item(m_AnnotationIndex) = New cGraphAnnotation(TempAnnotation)
                    m_Annotation.item(m_AnnotationIndex).Container = OldContainer
                End If
                m_BackgroundImageSet = False
                DrawNow(False, False)
            End If

            ' Reset so the next edit, or a delete click in a later dialog, starts from a clear
            ' flag.
            m_AnnotationWasDeleted = False

        End With

    End Function


    ''' <summary>
    ''' Marks the annotation dead instead of removing it, so m_AnnotationIndex and other indices
    ''' stay valid. It sets the flag that EditAnnotationText checks after ShowDialog returns, closes
    ''' the dialog and redraws.
    ''' </summary>
    Private Sub DeleteAnnotationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        m_AnnotationWasDeleted = True
        m_Annotation.item(m_AnnotationIndex).Alive = False
        m_TemporaryForm.Close()
        m_BackgroundImageSet = False
        DrawNow(False, False)
        ' Unlike AddAnnotation, this refreshes the main grid whenever it exists, without checking
        ' whether its form is visible.
        If m_PropertyGrid IsNot Nothing Then
            m_PropertyGrid.Refresh()
        End If
    End Sub


    ''' <summary>
    ''' Handler added only to the annotation dialog's grid; it redraws after each edit so the live
    ''' annotation shows its new values.
    ''' </summary>
    Private Sub TemporaryPropertyValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)

        m_BackgroundImageSet = False
        DrawNow(False, False)

    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' The base handler runs first, then CheckSnapFunction repairs the SnapFunction index. This
    ''' happens before SetAttributes, the grid refresh and the redraw, so none of them reads a dead
    ''' or out-of-range plot function.
    ''' </summary>
    Public Overrides Sub PropertyValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs)
        'value changed in the property grid

        MyBase.PropertyValueChanged(sender, e)
        CheckSnapFunction()
        SetAttributes(sender, e)
        m_PropertyGrid.Refresh()
        m_BackgroundImageSet = False
        DrawNow(False, False)

    End Sub


    ''' <summary>
    ''' Shows or hides the snap properties in the grid, depending on whether any plot function is
    ''' alive and on the snap settings. An empty PropertyName, or one of SnapType,
    ''' SnapToFunctionLineType, SnapColoredDot or PlotFunction, enters the visibility block. For any
    ''' other name only the base class runs.
    ''' </summary>
    Protected Overrides Sub SetAttributes(Optional ByVal PropertyName As String = "", Optional ByVal setAttributesFor As cModelBase.eSetAttributesFor = cModelBase.eSetAttributesFor.PropertyGrid)

        Dim blnDone As Boolean = False
        Dim doall As Boolean = False

        ' Each lambda picks the property whose name PropertyName is tested against, so the check
        ' follows a renamed property.
        If PropertyName = "" Or ContainsProperty(Of cGraph, eSnapType)(PropertyName, Function(obj) obj.SnapType) Then
            doall = True
        End If
        If ContainsProperty(Of cGraph, eSnapToFunctionLineType)(PropertyName, Function(obj) obj.SnapToFunctionLineType) Then
            doall = True
        End If
        If ContainsProperty(Of cGraph, Boolean)(PropertyName, Function(obj) obj.SnapColoredDot) Then
            doall = True
        End If

        If doall Or PropertyName = "" Or ContainsProperty(Of cGraph, cGraphPlotFunctionCollection)(PropertyName, Function(obj) obj.PlotFunction) Then

            'make sure a main function (PlotFunction) is selected

            If Not PropertyName = "" Then
                ' A named property handled here skips the base call at the end; an empty name
                ' handles snap visibility here and still runs the base for everything else.
                blnDone = True
            End If

            ' With no live plot function, SnapType and every property that depends on it are
            ' hidden together.
            If m_PlotFunction.CheckAnyAlive Then

                ModifyAttributeBrowsable(Of cGraph, eSnapType)(Function(obj) obj.SnapType, True)

                Select Case m_SnapType

                    Case eSnapType.None, eSnapType.ToPoints
                        ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLineDirection)(Function(obj) obj.SnapToFunctionLineDirection, False)
                        ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLineType)(Function(obj) obj.SnapToFunctionLineType, False)
                        ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLinePointType)(Function(obj) obj.SnapToFunctionLinePointType, False)
                        ModifyAttributeBrowsable(Of cGraph, Integer)(Function(obj) obj.SnapFunction, False)
                    Case eSnapType.ToPlotFunctionLine
                        ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLineDirection)(Function(obj) obj.SnapToFunctionLineDirection, True)
                        ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLineType)(Function(obj) obj.SnapToFunctionLineType, True)
                        ' Point type is shown only for LineAndPoints; for example, switching
                        ' SnapToFunctionLineType to LineOnly hides it on the next pass.
                        ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLinePointType)(Function(obj) obj.SnapToFunctionLinePointType, m_SnapToFunctionLineType = eSnapToFunctionLineType.LineAndPoints)
                        ModifyAttributeBrowsable(Of cGraph, Integer)(Function(obj) obj.SnapFunction, True)

                End Select

                ' Tolerance and the dot toggle depend only on snapping being on.
                ModifyAttributeBrowsable(Of cGraph, Integer)(Function(obj) obj.SnapTolerance, Not m_SnapType = eSnapType.None)
                ModifyAttributeBrowsable(Of cGraph, Boolean)(Function(obj) obj.SnapColoredDot, Not m_SnapType = eSnapType.None)
                ' Not binds tighter than And here, so colour and radius show only when snapping is
                ' on and SnapColoredDot is True.
                ModifyAttributeBrowsable(Of cGraph, Color)(Function(obj) obj.SnapColoredDotColor, Not m_SnapType = eSnapType.None And m_SnapColoredDot)
                ModifyAttributeBrowsable(Of cGraph, Integer)(Function(obj) obj.SnapColoredDotRadiusPixels, Not m_SnapType = eSnapType.None And m_SnapColoredDot)

            Else

                ModifyAttributeBrowsable(Of cGraph, eSnapType)(Function(obj) obj.SnapType, False)
                ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLineDirection)(Function(obj) obj.SnapToFunctionLineDirection, False)
                ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLineType)(Function(obj) obj.SnapToFunctionLineType, False)
                ModifyAttributeBrowsable(Of cGraph, eSnapToFunctionLinePointType)(Function(obj) obj.SnapToFunctionLinePointType, False)
                ModifyAttributeBrowsable(Of cGraph, Integer)(Function(obj) obj.SnapFunction, False)
                ModifyAttributeBrowsable(Of cGraph, Integer)(Function(obj) obj.SnapTolerance, False)
                ModifyAttributeBrowsable(Of cGraph, Boolean)(Function(obj) obj.SnapColoredDot, False)
                ModifyAttributeBrowsable(Of cGraph, Color)(Function(obj) obj.SnapColoredDotColor, False)
                ModifyAttributeBrowsable(Of cGraph, Integer)(Function(obj) obj.SnapColoredDotRadiusPixels, False)

            End If
        End If

        If Not blnDone Then

            MyBase.SetAttributes(PropertyName, setAttributesFor)

        End If

    End Sub


    ''' <summary>
    ''' doall is always False, so the base UpdateValues always runs, and it receives Nothing instead
    ''' of oldValue.
    ''' </summary>
    Public Overrides Sub UpdateValues(Optional ByVal PropertyName As String = "", Optional ByVal oldValue As Object = Nothing)
        Dim doall As Boolean = False

        If Not doall Then

            MyBase.UpdateValues(PropertyName, Nothing)

        End If

    End Sub
#End Region

#Region " Multiple Methods For PropertyGrid SubClassing "
    ''' <summary>
    ''' For SnapFunction, the stored index is shown as that function's legend text; a blank legend
    ''' shows the default name, so a blank index 2 gives "Plot Function 2". ConvertFrom parses that
    ''' form back.
    ''' </summary>
    Public Overrides Function ConvertTo(ByVal PropertyName As String, ByVal PropertyValue As Object, ByVal ConvertUnits As Boolean, ByVal ShowFormatted As Boolean, Optional ByVal MyUnitsType As cDisplayUnit.eType = eType.None) As Object

        If (ContainsProperty(Of cGraph, Integer)(PropertyName, Function(obj) obj.SnapFunction)) Then

            Dim i As Integer = CInt(PropertyValue)
            ConvertTo = PlotFunction.Item(i).LegendText
            If Trim(ConvertTo) = "" Then
                ConvertTo = "Plot Function" & Space(1) & i
            End If

        Else

            ConvertTo = MyBase.ConvertTo(PropertyName, PropertyValue, ConvertUnits, ShowFormatted, MyUnitsType)

        End If

    End Function


    ''' <summary>
    ''' Turns the combo text back into a SnapFunction index. It takes the first case-insensitive
    ''' legend match across all functions, dead or alive. If nothing matches, it parses a default
    ''' name. It returns -1 when neither succeeds.
    ''' </summary>
    Public Overrides Function ConvertFrom(ByVal PropertyName As String, ByVal Value As Object, ByVal ConvertUnits As Boolean, Optional ByVal MyUnitsType As cDisplayUnit.eType = eType.None, Optional ByVal MyEnumType As Type = Nothing) As Object
        Dim myNumber As Integer = -1
        Dim LegendText As String = CStr(Value)

        If (ContainsProperty(Of cGraph, Integer)(PropertyName, Function(obj) obj.SnapFunction)) Then

            For i As Integer = 0 To PlotFunction.Count - 1
                If StrComp(LegendText, PlotFunction.Item(i).LegendText, CompareMethod.Text) = 0 Then
                    myNumber = i
                    Exit For
                End If
            Next i

            If myNumber = -1 Then
                'Since this is using a default name (i.e. "Plot Function 2")...
                If StrComp(LegendText.Substring(0, 13), "Plot Function", CompareMethod.Text) = 0 Then
                    ' The number starts after the 13-character prefix and its space, so "Plot
                    ' Function 2" gives Substring(14) = "2", which is index 2.
                    myNumber = CInt(LegendText.Substring(14, LegendText.Length - 14))
                End If
            End If
            Return myNumber
        Else

            Return MyBase.ConvertFrom(PropertyName, Value, ConvertUnits, MyUnitsType, MyEnumType)

        End If
    End Function


    ''' <summary>
    ''' Builds the SnapFunction combo list from live functions only, in collection order with no
    ''' sorting. An empty collection returns Nothing.
    ''' </summary>
    Public Overrides Sub GetDescriptionList(ByVal PropertyName As String, ByRef DescriptionList() As String, Optional ByRef SortType As cComboBoxEditor.eSortType = cComboBoxEditor.eSortType.None)

        If StrComp("SnapFunction", PropertyName, CompareMethod.Text) = 0 Then
            'list contains each function by its legend name or a default legend name otherwise
            SortType = cComboBoxEditor.eSortType.None

            'if there are no functions
            If Me.PlotFunction.Count = 0 Then

                DescriptionList = Nothing

            Else
                'Get the display name
                Dim MyIndex As Integer = -1
                Dim DummyLegend As String
                ReDim DescriptionList(Me.PlotFunction.Count - 1)
                For i As Integer = 0 To Me.PlotFunction.Count - 1
                    If Me.PlotFunction.item(i).Alive Then
                        MyIndex += 1
                        DummyLegend = Me.PlotFunction(i).LegendText

                        ' The default name uses the collection index i, not the list position
                        ' MyIndex, so ConvertFrom maps it back to the right function even after
                        ' dead ones are skipped.
                        If Trim(DummyLegend) = "" Then
                            'this is not visible, but we have to put something in the list...
                            DummyLegend = "Plot Function" & Space(1) & i
                        End If

                        DescriptionList(MyIndex) = DummyLegend
                    End If
                Next i

                'see if the list changed due to some deleted functions.  if it changed, copy it back into the original list
                If Not MyIndex = Me.PlotFunction.Count - 1 Then
                    ReDim Preserve DescriptionList(MyIndex)
                End If
            End If
        Else

            MyBase.GetDescriptionList(PropertyName, DescriptionList, SortType)

        End If

    End Sub


    ''' <summary>
    ''' Keeps m_SnapFunction pointing at a live plot function; an out-of-range or dead index moves
    ''' to the first live one, or to 0 if none is alive.
    ''' </summary>
    Private Sub CheckSnapFunction()
        'see if properties (snap) that reference a function (data series) are valid, and if not
        'fix the reference.

        Dim GoodReference As Boolean = False

        ' Select Case True guards the index, so Item is read only when 0 <= m_SnapFunction <
        ' Count; for example, 3 with Count 3 skips the lookup and counts as a bad reference.
        Select Case True
            Case m_SnapFunction >= 0 AndAlso m_SnapFunction < Me.PlotFunction.Count
                If Me.PlotFunction.Item(m_SnapFunction).Alive Then
                    GoodReference = True
                End If
        End Select

        If Not GoodReference Then
            'reference a valid function
            If Me.PlotFunction.CheckAnyAlive Then
                For i As Integer = 0 To Me.PlotFunction.Count - 1
                    If Me.PlotFunction.item(i).Alive Then
                        m_SnapFunction = i
                        Exit For
                    End If
                Next i
            Else
                m_SnapFunction = 0
            End If
        End If

    End Sub
#End Region

#Region " PropertyGrid Sorter Class "
    ''' <summary>
    ''' Provides the fixed grid order of the graph's top-level properties through SortOrder; NameOf
    ''' keeps the strings in step with the property names.
    ''' </summary>
    Public Class PropertyNameSorter
        Inherits cPropertyNameSorterBase
        Public Sub New()
            Me.SortOrder = New String() {
            NameOf(XAxis), NameOf(YAxis), NameOf(PlotFunction), NameOf(Legend), NameOf(Title), NameOf(Annotation),
            NameOf(BackColor), NameOf(BackColorPlot), NameOf(GridLineColor), NameOf(ShowSecondaryGridLinesWithPrimary),
            NameOf(Border), NameOf(PlotBorder), NameOf(LegendBorder), NameOf(BorderPixelsWithText),
            NameOf(BorderPixelsWithoutText), NameOf(SpacePixels), NameOf(SnapType), NameOf(SnapToFunctionLineDirection),
            NameOf(SnapToFunctionLineType), NameOf(SnapToFunctionLinePointType), NameOf(SnapFunction), NameOf(SnapTolerance),
            NameOf(SnapColoredDot), NameOf(SnapColoredDotColor), NameOf(SnapColoredDotRadiusPixels),
            NameOf(MaxMinLabelTextExtent), NameOf(CoordinatesLabelTextExtent),
            NameOf(MouseCrossHairs)}
        End Sub
    End Class

#End Region

#Region " cDescription Class "
    ''' <summary>
    ''' Attribute used as cGraph.cDescription on the enum members above; it passes the text to the
    ''' common base and overrides MyType to return the cGraphAxis type.
    ''' </summary>
    Public Class cDescriptionAttribute
        Inherits ZENLELIX.Common.cDescriptionAttribute
        Public Sub New(Description As String)
            MyBase.New(Description)
        End Sub
        Protected Overrides ReadOnly Property MyType As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class
#End Region

#Region " cCategory Class "
    ''' <summary>
    ''' Category attribute with the same pattern: the data goes to the common base, and MyType
    ''' returns the cGraphAxis type.
    ''' </summary>
    Public Class cCategoryAttribute
        Inherits ZENLELIX.Common.cCategoryAttribute
        Public Sub New(CategoryData As String)
            MyBase.New(CategoryData)
        End Sub
        Protected Overrides ReadOnly Property MyType As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class
#End Region

#Region " cDisplayName Class "
    ''' <summary>
    ''' Display-name attribute with the same pattern, its MyType also returning the cGraphAxis type.
    ''' </summary>
    Public Class cDisplayNameAttribute
        Inherits ZENLELIX.Common.cDisplayNameAttribute
        Public Sub New(DisplayText As String)
            MyBase.New(DisplayText)
        End Sub
        Protected Overrides ReadOnly Property MyType As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class
#End Region

#Region " cTable Class "
    ''' <summary>
    ''' Table attribute passing a default user field name and the optional repeat-at-table-breaks
    ''' flag, False unless given, to the common base; MyType returns the cGraphAxis type.
    ''' </summary>
    Public Class cTableAttribute
        Inherits ZENLELIX.Common.cTableAttribute
        Public Sub New(DefaultUserFieldName As String, Optional RepeatFieldAtTableBreaks As Boolean = False)
            MyBase.New(DefaultUserFieldName, RepeatFieldAtTableBreaks)
        End Sub
        Protected Overrides ReadOnly Property MyType As System.Type
            Get
                Return GetType(cGraphAxis)
            End Get
        End Property
    End Class
#End Region

End Class
