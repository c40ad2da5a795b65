Imports System.Reflection
Imports Xunit
Imports ZENLELIX.Common

' The graph tests share WinForms state, so the assembly's tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The cGraph jobs, driven as a host form drives them: a graph in a shown form's PictureBox, mouse
''' events raised on that PictureBox.
''' </summary>
Public Class GraphJobTests

    ''' <summary>Shown form with a graph of two curves over x = 0..10: y = 10 sin x (log: 10^(x/2.5))
    ''' and the line y = x - 5 (log: x + 1).</summary>
    Private Shared Function NewGraph(MyForm As Form, Left As Integer, Optional YType As cGraphAxis.eAxisType = cGraphAxis.eAxisType.Linear) As cGraph
        Dim MyPicture As New PictureBox With {.Location = New Point(Left, 0), .Size = New Size(420, 300)}
        Dim MyLabel As New Label With {.Location = New Point(Left, 310), .AutoSize = True}
        MyForm.Controls.AddRange(New Control() {MyPicture, MyLabel})
        Dim MyGraph As New cGraph(MyForm, MyPicture, "", True, "Title", "x", "y", cGraphAxis.eAxisType.Linear, YType)
        MyGraph.SetCoordinatesLabel(MyLabel)
        Dim x(20), y0(20), y1(20) As Double
        For i = 0 To 20
            x(i) = i * 0.5
            y0(i) = If(YType = cGraphAxis.eAxisType.Log, 10 ^ (x(i) / 2.5), 10 * Math.Sin(x(i)))
            y1(i) = x(i) - If(YType = cGraphAxis.eAxisType.Log, -1, 5)
        Next
        Dim n As Integer
        MyGraph.AddPlotFunction(n) : MyGraph.PlotFunction(n).SetPoints(x, y0)
        MyGraph.AddPlotFunction(n) : MyGraph.PlotFunction(n).SetPoints(x, y1) : MyGraph.PlotFunction(n).LegendText = "line"
        If Not MyForm.Visible Then MyForm.Show()
        MyGraph.DrawNow(True)
        Return MyGraph
    End Function

    Private Shared Function Pic(MyGraph As cGraph) As PictureBox
        Return CType(GetType(cGraph).GetProperty("m_PicBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(MyGraph), PictureBox)
    End Function

    Private Shared Function Rect(MyGraph As cGraph, Name As String) As Rectangle
        Return CType(GetType(cGraph).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(MyGraph), Rectangle)
    End Function

    ''' <summary>Pixel of a data point.</summary>
    Private Shared Function Px(MyGraph As cGraph, x As Double, y As Double) As Point
        Dim MouseX, MouseY As Double
        MyGraph.SetMousePixelsFromCoordinates(x, y, MouseX, MouseY)
        Return New Point(CInt(MouseX), CInt(MouseY))
    End Function

    ''' <summary>Raises a mouse event on the graph's picture box, as the form would.</summary>
    Private Shared Sub Mouse(MyGraph As cGraph, EventName As String, p As Point, Optional Button As MouseButtons = MouseButtons.None, Optional Clicks As Integer = 1)
        GetType(Control).GetMethod("On" & EventName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Pic(MyGraph), {New MouseEventArgs(Button, Clicks, p.X, p.Y, 0)})
    End Sub

    Private Shared Function Dark(c As Color) As Boolean
        Return c.A > 0 And c.R < 100 And c.G < 100 And c.B < 100
    End Function

    ''' <summary>A dark pixel at p or one pixel beside it (lines drawn from rounded coordinates).</summary>
    Private Shared Function DarkNear(Bmp As Bitmap, p As Point) As Boolean
        Return Dark(Bmp.GetPixel(p.X - 1, p.Y)) Or Dark(Bmp.GetPixel(p.X, p.Y)) Or Dark(Bmp.GetPixel(p.X + 1, p.Y))
    End Function

    <Fact>
    Public Sub DrawsLayoutAxesAndTicksIntoBitmap()
        Using MyForm As New Form With {.ClientSize = New Size(860, 340)}
            Dim Lin As cGraph = NewGraph(MyForm, 0)
            Dim LogY As cGraph = NewGraph(MyForm, 430, cGraphAxis.eAxisType.Log)
            Dim Plot As Rectangle = Lin.SavedPlotRectangle
            ' Title above, legend right, X label below and Y label left of the plot, all inside.
            Assert.True(Rect(Lin, "m_SavedTitleRect").Bottom <= Plot.Top And Rect(Lin, "m_SavedTitleRect").Height > 0)
            Assert.True(Lin.SavedLegendRectangle.Left > Plot.Right And Lin.SavedLegendRectangle.Right <= 420)
            Assert.True(Rect(Lin, "m_SavedXAxisLabelRect").Top > Plot.Bottom And Rect(Lin, "m_SavedXAxisLabelRect").Bottom <= 300)
            Assert.True(Rect(Lin, "m_SavedYAxisLabelRect").Right < Plot.Left And Rect(Lin, "m_SavedYAxisLabelRect").Width > 0)
            ' Linear scale: the plot spans the data range, and a tick stands at 5 but not at 5.5.
            Dim x, y As Double
            Lin.GetMouseCoordinates(Plot.Left, Plot.Bottom, x, y, "", "")
            Assert.Equal(0.0, x, 6)
            Lin.GetMouseCoordinates(Plot.Right, Plot.Top, x, y, "", "")
            Assert.Equal(10.0, x, 6)
            Assert.Equal(10.0, y, 6)
            Dim Bmp As Bitmap = CType(Pic(Lin).BackgroundImage, Bitmap)
            Assert.True(Dark(Bmp.GetPixel(Px(Lin, 5, 0).X, Plot.Bottom + 2)))
            Assert.False(Dark(Bmp.GetPixel(Px(Lin, 5.5, 0).X, Plot.Bottom + 2)))
            ' Log scale: decades are equally spaced, the axis ends on decades, a tick at 100.
            Dim Decade As Integer = Px(LogY, 0, 1).Y - Px(LogY, 0, 10).Y
            Assert.InRange(Px(LogY, 0, 10).Y - Px(LogY, 0, 100).Y, Decade - 1, Decade + 1)
            LogY.GetMouseCoordinates(LogY.SavedPlotRectangle.Left, LogY.SavedPlotRectangle.Top, x, y, "", "")
            Assert.Equal(10000.0, y, 3)
            Bmp = CType(Pic(LogY).BackgroundImage, Bitmap)
            Assert.True(Dark(Bmp.GetPixel(LogY.SavedPlotRectangle.Left - 2, Px(LogY, 0, 100).Y)))
            ' A log range that starts on a decade starts there, with no empty decade below.
            LogY.YAxis.Min = 10 : LogY.YAxis.Max = 1000 : LogY.DrawNow(True)
            LogY.GetMouseCoordinates(LogY.SavedPlotRectangle.Left, LogY.SavedPlotRectangle.Bottom, x, y, "", "")
            Assert.Equal(10.0, y, 3)
            ' With the first curve deleted, the second one's legend row moves up into the first row.
            Dim Col As Integer = Lin.SavedLegendRectangle.X + Lin.BorderPixelsWithText + Lin.SpacePixels + 1
            Dim Row = Function(c As Color) Enumerable.Range(0, 300).First(Function(r) CType(Pic(Lin).BackgroundImage, Bitmap).GetPixel(Col, r).ToArgb = c.ToArgb)
            Dim FirstRow As Integer = Row(Lin.PlotFunction(0).LineColor)
            Lin.PlotFunction(0).Alive = False
            Lin.DrawNow(True)
            Assert.Equal(FirstRow, Row(Lin.PlotFunction(1).LineColor))
            ' A resized picture box gets a background of its new size.
            Pic(Lin).Width = 300
            Assert.Equal(300, Pic(Lin).BackgroundImage.Width)
            MyForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SnapsToPointsAndLinesAndShowsCoordinates()
        Using MyForm As New Form With {.ClientSize = New Size(430, 340)}
            Dim G As cGraph = NewGraph(MyForm, 0)
            Dim Lbl As Label = CType(MyForm.Controls(1), Label)
            Dim Near As Point = Px(G, 3, -2) : Near.Offset(2, 2)
            Mouse(G, "MouseMove", Near)
            Assert.StartsWith("Snapped to 3, -2   [line, Point 6]", Lbl.Text)
            ' Horizontal line snap with points, to the mouse cursor, also snaps to the point.
            G.SnapType = cGraph.eSnapType.ToPlotFunctionLine
            G.SnapFunction = 1
            G.SnapToFunctionLineDirection = cGraph.eSnapToFunctionLineDirection.Horizontal
            G.SnapToFunctionLineType = cGraph.eSnapToFunctionLineType.LineAndPoints
            G.SnapToFunctionLinePointType = cGraph.eSnapToFunctionLinePointType.ToMouseCursor
            Mouse(G, "MouseMove", Near)
            Assert.StartsWith("Snapped to 3, -2", Lbl.Text)
            ' On a vertex of the sine whose y the curve meets again further on, x stays the vertex's.
            G.SnapFunction = 0
            Mouse(G, "MouseMove", Px(G, 0.5, 10 * Math.Sin(0.5)))
            Assert.StartsWith("Snapped to 0.5, ", Lbl.Text)
            ' Vertical line snap: y is read off the line at the mouse's x.
            G.SnapFunction = 1
            G.SnapToFunctionLineDirection = cGraph.eSnapToFunctionLineDirection.Vertical
            G.SnapToFunctionLineType = cGraph.eSnapToFunctionLineType.LineOnly
            Mouse(G, "MouseMove", Px(G, 7.25, 0))
            Assert.Equal(G.MouseCrossHairs.CoordinateX - 5, G.MouseCrossHairs.CoordinateY, 6)
            ' A curve drawn at twice its values snaps where it is drawn.
            G.SnapType = cGraph.eSnapType.ToPoints
            G.PlotFunction(1).ScaleFactorY = 2 : G.DrawNow(True)
            Mouse(G, "MouseMove", Px(G, 3, -4))
            Assert.StartsWith("Snapped to 3, -4", Lbl.Text)
            G.SnapType = cGraph.eSnapType.ToPlotFunctionLine
            ' With no live function to snap to, a horizontal line snap leaves the mouse unsnapped.
            G.PlotFunction(1).Alive = False
            G.SnapToFunctionLineDirection = cGraph.eSnapToFunctionLineDirection.Horizontal
            Mouse(G, "MouseMove", Near)
            Assert.DoesNotContain("Snapped", Lbl.Text)
            MyForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ZoomsToDraggedBoxAndClearsOnDoubleClick()
        Using MyForm As New Form With {.ClientSize = New Size(430, 340)}
            Dim G As cGraph = NewGraph(MyForm, 0)
            G.SnapType = cGraph.eSnapType.None
            Mouse(G, "MouseDown", Px(G, 2, -5), MouseButtons.Left)
            Mouse(G, "MouseMove", Px(G, 6, 5), MouseButtons.Left)
            Mouse(G, "MouseUp", Px(G, 6, 5), MouseButtons.Left)
            Dim x, y As Double
            G.GetMouseCoordinates(G.SavedPlotRectangle.Left, G.SavedPlotRectangle.Bottom, x, y, "", "")
            Assert.InRange(x, 1.9, 2.1)
            G.GetMouseCoordinates(G.SavedPlotRectangle.Right, G.SavedPlotRectangle.Top, x, y, "", "")
            Assert.InRange(x, 5.9, 6.1)
            Assert.InRange(y, 4.9, 5.1)
            ' The sine leaves the box at the bottom at x = 3.7 and comes back at 5.7: nothing of it between.
            Dim Bmp As Bitmap = CType(Pic(G).BackgroundImage, Bitmap)
            For Row = G.SavedPlotRectangle.Top + 2 To G.SavedPlotRectangle.Bottom - 2
                Assert.NotEqual(G.PlotFunction(0).LineColor.ToArgb, Bmp.GetPixel(Px(G, 4.3, 0).X, Row).ToArgb)
            Next
            Mouse(G, "MouseDoubleClick", Px(G, 4, 0), MouseButtons.Left, 2)
            G.GetMouseCoordinates(G.SavedPlotRectangle.Right, G.SavedPlotRectangle.Top, x, y, "", "")
            Assert.Equal(10.0, x, 6)
            ' Zoomed in past the line's first points, a right-click on the line still picks it.
            Mouse(G, "MouseDown", Px(G, 2.25, -5), MouseButtons.Left)
            Mouse(G, "MouseMove", Px(G, 7.25, 5), MouseButtons.Left)
            Mouse(G, "MouseUp", Px(G, 7.25, 5), MouseButtons.Left)
            Dim OnLine As Point = Px(G, 2.3, -2.7), Args() As Object = {OnLine.X, OnLine.Y, -1}
            Assert.True(CBool(GetType(cGraph).GetMethod("DoSnapForRightClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(G, Args)))
            Assert.Equal(1, CInt(Args(2)))
            MyForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AddsDragsAndDeletesAnAnnotation()
        Using MyForm As New Form With {.ClientSize = New Size(430, 340)}
            Dim G As cGraph = NewGraph(MyForm, 0)
            G.SnapType = cGraph.eSnapType.None
            G.Annotation.Add(New cGraphAnnotation)
            Dim A As cGraphAnnotation = G.Annotation(0)
            Assert.InRange(A.TextAnchorHorizontalCoordinate, 4.9, 5.1)
            G.DrawNow(True)
            Dim OnText As Point = A.SavedTextRectangle.Location : OnText.Offset(3, 3)
            Mouse(G, "MouseMove", OnText)
            Assert.Equal(Cursors.SizeAll, Pic(G).Cursor)
            ' Dragging the text 60 pixels right moves its anchor by as much.
            Dim Moved As New Point(OnText.X + 60, OnText.Y)
            Mouse(G, "MouseDown", OnText, MouseButtons.Left)
            Mouse(G, "MouseMove", Moved, MouseButtons.Left)
            Mouse(G, "MouseUp", Moved, MouseButtons.Left)
            Assert.InRange(A.TextAnchorHorizontalCoordinate - 5, 59 * 10.0 / G.SavedPlotRectangle.Width, 61 * 10.0 / G.SavedPlotRectangle.Width)
            ' Right-click opens the edit dialog; its Delete button removes the annotation.
            ' A timer presses it; should the dialog not be found, it closes any other form after 6 s.
            Dim Clicker As New Timer With {.Interval = 300}
            Dim Ticks As Integer
            AddHandler Clicker.Tick, Sub()
                                         Ticks += 1
                                         For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                             If TypeOf f Is fPropGrid Then
                                                 CType(f, fPropGrid).cmdButton1.PerformClick()
                                             ElseIf Ticks > 20 And f IsNot MyForm Then
                                                 f.Close()
                                             End If
                                         Next
                                     End Sub
            Clicker.Start()
            Mouse(G, "MouseMove", Moved)
            Mouse(G, "MouseDown", Moved, MouseButtons.Right)
            Clicker.Dispose()
            Assert.False(A.Alive)
            ' The deleted annotation no longer catches the mouse where it was.
            Mouse(G, "MouseMove", Moved)
            Assert.Equal(Cursors.Default, Pic(G).Cursor)
            MyForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub LinkedGraphDrawsTheOthersCrossHair()
        Using MyForm As New Form With {.ClientSize = New Size(860, 340)}
            Dim A As cGraph = NewGraph(MyForm, 0)
            Dim B As cGraph = NewGraph(MyForm, 430)
            A.SnapType = cGraph.eSnapType.None
            A.MouseCrossHairs.CrossHairType = cGraph.eMouseCrossHairType.Vertical
            A.AddDelegateCrossHairs(B)
            Mouse(A, "MouseMove", Px(A, 5, 0))
            Assert.True(DarkNear(CType(Pic(B).Image, Bitmap), Px(B, 5, 3)))
            Assert.False(DarkNear(CType(Pic(B).Image, Bitmap), Px(B, 6, 3)))
            MyForm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SavesAndLoadsAGraphThroughBinaryAndXmlStreams()
        Dim G As New cGraph
        Dim n As Integer
        G.AddPlotFunction(n) : G.PlotFunction(n).SetPoints({1.0, 2.0, 3.0}, {10.0, 100.0, 1000.0})
        G.YAxis.AxisType = cGraphAxis.eAxisType.Log
        G.Legend.HeaderVisible = False
        G.Annotation.Add(New cGraphAnnotation)
        G.Annotation(0).TextAnchorHorizontalCoordinate = 2.5
        G.Annotation(0).Text = "Note1"
        G.Annotation.Add(New cGraphAnnotation) : G.Annotation(1).Alive = False
        Dim XmlFile As String = IO.Path.GetTempFileName()
        Dim Writers As New List(Of Object) From {New cBinaryStream.cWriter(), New cXMLStream.cWriter(XmlFile)}
        For Each W As cStream.cWriter In Writers
            ' For each stream, a fresh copy of the curve, snapped to, and the first one deleted.
            G.AddPlotFunction(n) : G.PlotFunction(n).SetPoints({1.0, 2.0, 3.0}, {10.0, 100.0, 1000.0}) : G.PlotFunction(0).Alive = False : G.SnapFunction = n
            G.Write(W)
            Dim R As cStream.cReader
            If TypeOf W Is cBinaryStream.cWriter Then
                R = New cBinaryStream.cReader(CType(W, cBinaryStream.cWriter).Data)
            Else
                W.Close()
                R = New cXMLStream.cReader(XmlFile)
            End If
            Dim L As New cGraph
            L.Read(R)
            R.Close()
            Assert.Equal(1000.0, L.PlotFunction(0).PlotPoints(2).Y)
            Assert.Equal(cGraphAxis.eAxisType.Log, L.YAxis.AxisType)
            Assert.False(L.Legend.HeaderVisible)
            Assert.Equal(2.5, L.Annotation(0).TextAnchorHorizontalCoordinate)
            ' Annotations keep their texts, the deleted one stays away, the transparent back stays so.
            Assert.Equal("Note1", L.Annotation(0).Text)
            Assert.Equal(1, L.Annotation.Count)
            Assert.Equal(0, L.Annotation(0).BackColor.A)
            ' The deleted function stays away too, and the snap stays on the live copy.
            Assert.Equal(1, L.PlotFunction.Count)
            Assert.Equal(0, L.SnapFunction)
            ' The loaded children point back at their containers, as the grid's editors need.
            Assert.Same(L, L.PlotFunction.Container)
            Assert.Same(L.PlotFunction(0), L.PlotFunction(0).PlotPoints.Container)
            Assert.Same(L.YAxis, L.YAxis.SecondaryAxis.Container)
            Assert.Same(L.YAxis.SecondaryAxis, L.YAxis.SecondaryAxis.AxisData.Container)
        Next
        IO.File.Delete(XmlFile)
        ' The snapped curve deleted: the loaded snap stays inside the list.
        G.AddPlotFunction(n) : G.SnapFunction = n : G.PlotFunction(n).Alive = False
        Dim B As New cBinaryStream.cWriter()
        G.Write(B)
        Dim L2 As New cGraph
        L2.Read(New cBinaryStream.cReader(B.Data))
        Assert.Equal({1, 0}, {L2.PlotFunction.Count, L2.SnapFunction})
        ' A cleared collection writes.
        G.AddPlotFunction(n) : G.SnapFunction = n : G.PlotFunction.Clear()
        G.Write(New cBinaryStream.cWriter())
    End Sub

    <Fact>
    Public Sub SnapOptionsShowInTheGridOnlyWhereTheyApply()
        Dim G As New cGraph
        Dim n As Integer
        G.AddPlotFunction(n)
        G.SnapType = cGraph.eSnapType.ToPoints
        G.SetAttributesForPropertyGrid()
        Assert.False(System.ComponentModel.TypeDescriptor.GetProperties(G)("SnapFunction").IsBrowsable)
        G.SnapType = cGraph.eSnapType.ToPlotFunctionLine
        G.SetAttributesForPropertyGrid()
        Assert.True(System.ComponentModel.TypeDescriptor.GetProperties(G)("SnapFunction").IsBrowsable)
        ' Texts cleared in the grid turn the border and legend off and the crosshairs to None.
        G.Border.Visible = True : G.MouseCrossHairs.CrossHairType = cGraph.eMouseCrossHairType.Both
        Using f As New fPropGrid
            f.PropertyGrid1.SelectedObject = G : f.Show()
            Dim Root As GridItem = f.PropertyGrid1.SelectedGridItem
            While Root.Parent IsNot Nothing : Root = Root.Parent : End While
            For Each e In Root.GridItems.Cast(Of GridItem).SelectMany(Function(c) c.GridItems.Cast(Of GridItem)).Where(Function(i) {"Border", "Legend", "MouseCrossHairs"}.Contains(i.PropertyDescriptor.Name))
                e.PropertyDescriptor.Converter.ConvertFrom(CType(e, System.ComponentModel.ITypeDescriptorContext), Nothing, "")
            Next
        End Using
        Assert.Equal({False, False}, {G.Border.Visible, G.Legend.Visible})
        Assert.Equal(cGraph.eMouseCrossHairType.None, G.MouseCrossHairs.CrossHairType)
    End Sub

End Class
