' Renders the graph's data series, point markers and text annotations onto a GDI+ Graphics
' surface. DrawPlotFunctions maps each live, visible plot function's points from data space into a
' plot rectangle on a linear or log axis, clips each segment to that rectangle, draws it, and
' calls DrawMarker at unclipped segment ends. DrawAnnotations uses the same mapping but reads the
' plot rectangle and axis ranges from the saved m_Saved fields, so those must hold the current
' plot's values before it is called. It lays out each annotation's text box, border and optional
' attachment line, and writes the resulting screen rectangles back onto the annotation. On log
' axes the start values and increments are exponents, which both drawing methods turn into data
' values with 10 ^ before mapping.
Partial Public Class cGraph
  Inherits cModelBase

  ''' <summary>
  ''' Inside this function the parameters named m_XAxis and m_YAxis hide the class members of the
  ''' same names, so the axis types tested here are the ones passed in. DrawAnnotations, by
  ''' contrast, reads the members.
  ''' </summary>
  Private Function DrawPlotFunctions(ByVal g As Drawing.Graphics, ByVal PlotRect As Rectangle, ByVal m_XAxis As cGraphAxis, ByVal m_YAxis As cGraphAxis, _
                                     ByVal StartValueX As Double, ByVal NumberIncrementsX As Integer, ByVal IncrementX As Double, _
                                     ByVal StartValueY As Double, ByVal NumberIncrementsY As Integer, ByVal IncrementY As Double) As Boolean

    'SUMMARY: This Function draws all plot functions on to the supplied graphics page using the specified rectangle as the plot area.
    Try

      Dim PlotPointIndex As Integer
      Dim PlotFunctionIndex As Integer

      Dim StartX, EndX As Double
      Dim StartX_LogX, EndX_LogX As Double
      Dim StartY, EndY As Double
      Dim StartY_LogY, EndY_LogY As Double
      Dim ScreenX1, ScreenY1, ScreenX2, ScreenY2 As Integer

      Dim PlotPen As Pen
      Dim DrawStartPointMarker, DrawEndPointMarker As Boolean

      Dim ActiveGraphPlotFunction As cGraphPlotFunction

      ' EndX is the start plus NumberIncrementsX steps of IncrementX. For example, start 0 with 10
      ' increments of 1 gives EndX 10. On a log axis these are exponents, so start 0 with 3
      ' increments of 1 becomes StartX 1 and EndX 1000 after 10 ^.
      StartX = StartValueX
      EndX = StartValueX + NumberIncrementsX * IncrementX
      If m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
        StartX = 10 ^ StartX
        EndX = 10 ^ EndX
      End If
      StartY = StartValueY
      EndY = StartValueY + NumberIncrementsY * IncrementY
      If m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
        StartY = 10 ^ StartY
        EndY = 10 ^ EndY
      End If

      ' Functions are drawn in collection order, so later functions paint over earlier ones where
      ' their lines cross.
      For PlotFunctionIndex = 0 To Me.PlotFunction.Count - 1

        ActiveGraphPlotFunction = Me.PlotFunction(PlotFunctionIndex)

        ' A function with a single point passes this test, but the segment loop below has nothing
        ' to iterate, so it draws neither a line nor a marker.
        If ActiveGraphPlotFunction.Alive And ActiveGraphPlotFunction.Visible And ActiveGraphPlotFunction.PlotPoints.Count > 0 Then

          ' The pen is disposed after this function's segments are drawn, so this call treats it
          ' as its own.
          PlotPen = ActiveGraphPlotFunction.GetPen

          ' Each pass draws the segment from point PlotPointIndex to the next point, which is why
          ' the loop stops one short of the last index.
          For PlotPointIndex = 0 To ActiveGraphPlotFunction.PlotPoints.Count - 2

            ' Markers are wanted by default. Any clipping, or a non-positive value on a log axis,
            ' clears the flag so that markers appear only at real data points inside the plot.
            DrawStartPointMarker = True
            DrawEndPointMarker = True

            If m_XAxis.AxisType = cGraphAxis.eAxisType.Linear Then
              ' Linear mapping: the scaled value's fraction of the StartX to EndX range is
              ' multiplied by the width. For example, X 2.5 with ScaleFactorX 2 gives 5; with
              ' range 0 to 10, PlotRect.X 50 and width 400, the result is 50 + 0.5 * 400 = 250.
              ScreenX1 = CInt(PlotRect.X + (ActiveGraphPlotFunction.PlotPoints(PlotPointIndex).X * ActiveGraphPlotFunction.ScaleFactorX - StartX) / (EndX - StartX) * PlotRect.Width)
              ScreenX2 = CInt(PlotRect.X + (ActiveGraphPlotFunction.PlotPoints(PlotPointIndex + 1).X * ActiveGraphPlotFunction.ScaleFactorX - StartX) / (EndX - StartX) * PlotRect.Width)
            ElseIf m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
              ' A non-positive value has no place on a log axis. It is replaced by StartX, which
              ' pins the endpoint to the left edge, and its marker is suppressed.
              StartX_LogX = ActiveGraphPlotFunction.PlotPoints(PlotPointIndex).X * ActiveGraphPlotFunction.ScaleFactorX
              If StartX_LogX <= 0 Then
                DrawStartPointMarker = False
                StartX_LogX = StartX
              End If
              ' The fraction is the value's position between StartX and EndX after each of the
              ' three passes through xMath.ALog10.
              ScreenX1 = CInt(PlotRect.X + (xMath.ALog10(StartX_LogX) - xMath.ALog10(StartX)) / (xMath.ALog10(EndX) - xMath.ALog10(StartX)) * PlotRect.Width)
              EndX_LogX = ActiveGraphPlotFunction.PlotPoints(PlotPointIndex + 1).X * ActiveGraphPlotFunction.ScaleFactorX
              If EndX_LogX <= 0 Then
                DrawEndPointMarker = False
                EndX_LogX = StartX
              End If
              ScreenX2 = CInt(PlotRect.X + (xMath.ALog10(EndX_LogX) - xMath.ALog10(StartX)) / (xMath.ALog10(EndX) - xMath.ALog10(StartX)) * PlotRect.Width)
            End If

            If m_YAxis.AxisType = cGraphAxis.eAxisType.Linear Then
              ' Screen Y grows downward, so the fraction is subtracted from the bottom edge. For
              ' example, PlotRect.Y 20, height 300, range 0 to 100 and Y 25 give 20 + 300 - 0.25 *
              ' 300 = 245.
              ScreenY1 = CInt(PlotRect.Y + PlotRect.Height - (ActiveGraphPlotFunction.PlotPoints(PlotPointIndex).Y * ActiveGraphPlotFunction.ScaleFactorY - StartY) / (EndY - StartY) * PlotRect.Height)
              ScreenY2 = CInt(PlotRect.Y + PlotRect.Height - (ActiveGraphPlotFunction.PlotPoints(PlotPointIndex + 1).Y * ActiveGraphPlotFunction.ScaleFactorY - StartY) / (EndY - StartY) * PlotRect.Height)
            ElseIf m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
              ' As on the X axis, non-positive log values are pinned to StartY, which maps to the
              ' bottom edge, and their marker is dropped.
              StartY_LogY = ActiveGraphPlotFunction.PlotPoints(PlotPointIndex).Y * ActiveGraphPlotFunction.ScaleFactorY
              If StartY_LogY <= 0 Then
                DrawStartPointMarker = False
                StartY_LogY = StartY
              End If
              ScreenY1 = CInt(PlotRect.Y + PlotRect.Height - (xMath.ALog10(StartY_LogY) - xMath.ALog10(StartY)) / (xMath.ALog10(EndY) - xMath.ALog10(StartY)) * PlotRect.Height)
              EndY_LogY = ActiveGraphPlotFunction.PlotPoints(PlotPointIndex + 1).Y * ActiveGraphPlotFunction.ScaleFactorY
              If EndY_LogY <= 0 Then
                DrawEndPointMarker = False
                EndY_LogY = StartY
              End If
              ScreenY2 = CInt(PlotRect.Y + PlotRect.Height - (xMath.ALog10(EndY_LogY) - xMath.ALog10(StartY)) / (xMath.ALog10(EndY) - xMath.ALog10(StartY)) * PlotRect.Height)
            End If

            ' Clipping runs horizontally first and then vertically. A segment with both ends left
            ' of the plot is skipped entirely. Otherwise each out-of-range end is slid along the
            ' line to the boundary it crosses.
            If Not (ScreenX1 < PlotRect.X And ScreenX2 < PlotRect.X) Then

              If ScreenX1 < PlotRect.X Then
                ' Linear interpolation to the left edge. For example, X1 30, X2 130, Y1 100, Y2
                ' 200 and left edge 50 give Y1 = 100 + 100 * (20 / 100) = 120, and X1 becomes 50.
                ScreenY1 = CInt(ScreenY1 + (ScreenY2 - ScreenY1) * ((PlotRect.X - ScreenX1) / (ScreenX2 - ScreenX1)))
                ScreenX1 = PlotRect.X
                DrawStartPointMarker = False
              End If

              ' A start past the right edge is pulled back only if the end lies inside. When both
              ' ends are to the right, Continue For skips the segment.
              If ScreenX1 > PlotRect.X + PlotRect.Width Then
                If Not ScreenX2 > PlotRect.X + PlotRect.Width Then
                  ScreenY1 = CInt(ScreenY1 + (ScreenY2 - ScreenY1) * ((PlotRect.X + PlotRect.Width - ScreenX1) / (ScreenX2 - ScreenX1)))
                  ScreenX1 = PlotRect.X + PlotRect.Width
                  DrawStartPointMarker = False
                Else
                  Continue For
                End If
              End If

              ' The end point is clipped against the already-adjusted start point, so the
              ' interpolation uses the start's new coordinates.
              If ScreenX2 < PlotRect.X Then
                ScreenY2 = CInt(ScreenY1 + (ScreenY2 - ScreenY1) * ((PlotRect.X - ScreenX1) / (ScreenX2 - ScreenX1)))
                ScreenX2 = PlotRect.X
                DrawEndPointMarker = False
              End If

              If ScreenX2 > PlotRect.X + PlotRect.Width Then
                ScreenY2 = CInt(ScreenY1 + (ScreenY2 - ScreenY1) * ((PlotRect.X + PlotRect.Width - ScreenX1) / (ScreenX2 - ScreenX1)))
                ScreenX2 = PlotRect.X + PlotRect.Width
                DrawEndPointMarker = False
              End If

              ' Because screen Y grows downward, values below StartY land beyond the bottom edge.
              ' A segment with both ends there is skipped.
              If Not (ScreenY1 > PlotRect.Y + PlotRect.Height And ScreenY2 > PlotRect.Y + PlotRect.Height) Then

                If ScreenY1 > PlotRect.Y + PlotRect.Height Then
                  ScreenX1 = CInt(ScreenX1 + (ScreenX2 - ScreenX1) * ((PlotRect.Y + PlotRect.Height - ScreenY1) / (ScreenY2 - ScreenY1)))
                  ScreenY1 = PlotRect.Y + PlotRect.Height
                  DrawStartPointMarker = False
                End If

                ' Likewise, a segment entirely above the top edge is skipped. The remaining cases
                ' clip each end to the top or bottom edge by interpolating X.
                If Not (ScreenY1 < PlotRect.Y And ScreenY2 < PlotRect.Y) Then

                  If ScreenY1 < PlotRect.Y Then
                    ScreenX1 = CInt(ScreenX1 + (ScreenX2 - ScreenX1) * ((PlotRect.Y - ScreenY1) / (ScreenY2 - ScreenY1)))
                    ScreenY1 = PlotRect.Y
                    DrawStartPointMarker = False
                  End If

                  If ScreenY2 > PlotRect.Y + PlotRect.Height Then
                    ScreenX2 = CInt(ScreenX1 + (ScreenX2 - ScreenX1) * ((PlotRect.Y + PlotRect.Height - ScreenY1) / (ScreenY2 - ScreenY1)))
                    ScreenY2 = PlotRect.Y + PlotRect.Height
                    DrawEndPointMarker = False
                  End If

                  If ScreenY2 < PlotRect.Y Then
                    ScreenX2 = CInt(ScreenX1 + (ScreenX2 - ScreenX1) * ((PlotRect.Y - ScreenY1) / (ScreenY2 - ScreenY1)))
                    ScreenY2 = PlotRect.Y
                    DrawEndPointMarker = False
                  End If

                  ' By this point both ends have been moved onto or inside the rectangle wherever
                  ' a crossing was found.
                  g.DrawLine(PlotPen, ScreenX1, ScreenY1, ScreenX2, ScreenY2)

                  If ActiveGraphPlotFunction.ShowMarker Then
                    ' The start marker is drawn only for the first segment. Every segment then
                    ' draws its end marker, so each interior point is marked exactly once and is
                    ' not drawn twice.
                    If PlotPointIndex = 0 And DrawStartPointMarker Then DrawMarker(g, ScreenX1, ScreenY1, ActiveGraphPlotFunction.MarkerShape, PlotPen.Color)
                    If DrawEndPointMarker Then DrawMarker(g, ScreenX2, ScreenY2, ActiveGraphPlotFunction.MarkerShape, PlotPen.Color)
                  End If

                End If

              End If

            End If

          Next PlotPointIndex
          ' The pen is released after all segments of this function are drawn, and before the next
          ' function fetches its own pen.
          PlotPen.Dispose()

        End If

      Next PlotFunctionIndex

      Return True

    Catch ex As Exception
      ' On any exception, a zoomed view is cleared through ClearZoom.
      If m_IsZoomed Then ClearZoom()
    End Try

  End Function

  ''' <summary>
  ''' When DrawDraggedAnnotationOnly is True, only the annotation at m_AnnotationIndex is drawn.
  ''' This lets that single annotation be painted over a saved background that excludes it.
  ''' </summary>
  Private Function DrawAnnotations(ByVal g As Drawing.Graphics, Optional ByVal DrawDraggedAnnotationOnly As Boolean = False) As Boolean

    'SUMMARY: This Function draws all annotations on to the supplied graphics page using the saved plot rectangle as the plot area.
    Try

      Dim AnnotationIndex As Integer
      Dim ActiveAnnotation As cGraphAnnotation
      Dim ExpandBorderForBorderLinePen As Integer
      Dim StartX, EndX As Double
      Dim StartY, EndY As Double
      Dim AnchorPointScreen_X, AnchorPointScreen_Y As Integer
      Dim AttachPoint_ScreenX, AttachPoint_ScreenY As Integer
      Dim FreeEndPoint_ScreenX, FreeEndPoint_ScreenY As Integer
      Dim TextSize As SizeF
      Dim StringFormat As New StringFormat
      Dim DrawAnnotation As Boolean
      Dim PixelRadius As Integer
      Dim ScreenRectangle As New Rectangle
      Dim EmptyRectangle As New Rectangle
      ' Annotations are placed using the stored plot rectangle rather than a parameter, so they
      ' line up with the last plot drawn.
      Dim DrawRect As Rectangle = m_SavedPlotRectangle

      ' The placeholder rectangle sits off the drawing surface at -100,-100. Annotations that are
      ' skipped therefore keep a saved rectangle there rather than one left over from an earlier
      ' draw.
      EmptyRectangle.X = -100
      EmptyRectangle.Y = -100
      EmptyRectangle.Width = 1
      EmptyRectangle.Height = 1

      ' Same range handling as in DrawPlotFunctions, but from the saved start and end values. On a
      ' log axis they are exponents converted with 10 ^.
      StartX = m_SavedStartX : EndX = m_SavedEndX
      If m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
        StartX = 10 ^ StartX
        EndX = 10 ^ EndX
      End If
      StartY = m_SavedStartY : EndY = m_SavedEndY
      If m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
        StartY = 10 ^ StartY
        EndY = 10 ^ EndY
      End If

      For AnnotationIndex = 0 To m_Annotation.Count - 1
        ActiveAnnotation = m_Annotation(AnnotationIndex)
        If ActiveAnnotation.Alive Then

          ' Both saved rectangles are reset before any test, so a hidden, empty or skipped
          ' annotation never keeps its previous screen position.
          ActiveAnnotation.SavedTextRectangle = EmptyRectangle
          ActiveAnnotation.SavedAttachmentLineFreeEndRectangle = EmptyRectangle

          DrawAnnotation = True 'We will assume that we can draw the annotation unless we find that it cannot be drawn using the current axes.
          If Not ActiveAnnotation.Visible Then DrawAnnotation = False
          If ActiveAnnotation.Text = "" Then DrawAnnotation = False
          ' The two flags are complementary. While the drag background bitmap is being saved, the
          ' dragged annotation is left out. When drawing only the dragged one, every other
          ' annotation is left out.
          If m_SavingBitmapForAnnotationDrag And AnnotationIndex = m_AnnotationIndex Then DrawAnnotation = False
          If DrawDraggedAnnotationOnly And AnnotationIndex <> m_AnnotationIndex Then DrawAnnotation = False

          If DrawAnnotation Then

            If m_XAxis.AxisType = cGraphAxis.eAxisType.Linear Then
              ' The anchor maps exactly like a plot point. For example, a coordinate of 5 on a 0
              ' to 10 range with DrawRect.X 50 and width 400 gives 250.
              AnchorPointScreen_X = CInt(DrawRect.X + (ActiveAnnotation.TextAnchorHorizontalCoordinate - StartX) / (EndX - StartX) * DrawRect.Width)
            ElseIf m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
              If ActiveAnnotation.TextAnchorHorizontalCoordinate > 0 Then
                AnchorPointScreen_X = CInt(DrawRect.X + (xMath.ALog10(ActiveAnnotation.TextAnchorHorizontalCoordinate) - xMath.ALog10(StartX)) / (xMath.ALog10(EndX) - xMath.ALog10(StartX)) * DrawRect.Width)
              Else
                Continue For 'All X coordinates are greater than zero on a log axis. Therefore, if this one is zero or negative, we don't draw anything.
              End If
            End If

            If m_YAxis.AxisType = cGraphAxis.eAxisType.Linear Then
              AnchorPointScreen_Y = CInt(DrawRect.Y + DrawRect.Height - (ActiveAnnotation.TextAnchorVerticalCoordinate - StartY) / (EndY - StartY) * DrawRect.Height)
            ElseIf m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
              If ActiveAnnotation.TextAnchorVerticalCoordinate > 0 Then
                AnchorPointScreen_Y = CInt(DrawRect.Y + DrawRect.Height - (xMath.ALog10(ActiveAnnotation.TextAnchorVerticalCoordinate) - xMath.ALog10(StartY)) / (xMath.ALog10(EndY) - xMath.ALog10(StartY)) * DrawRect.Height)
              Else
                Continue For 'All Y coordinates are greater than zero on a log axis. Therefore, if this one is zero or negative, we don't draw anything.
              End If
            End If

            'Now lets figure the screen rectangle that will be used to contain the annotation's text.
            TextSize = g.MeasureString(ActiveAnnotation.Text, ActiveAnnotation.Font, ActiveAnnotation.TextMaxWidth)
            ' The mapped anchor is moved so that it becomes the text box's top-left corner. For
            ' example, MiddleCenter with an 80 x 20 text at anchor (200,100) gives a corner of
            ' (160,90).
            Select Case ActiveAnnotation.TextAnchorLocation
              Case ContentAlignment.TopLeft
                'Do nothing because AnchorPointScreen coordinates correspond to the top left hand corner of the annotation rectangle.
              Case ContentAlignment.TopCenter
                AnchorPointScreen_X = CInt(AnchorPointScreen_X - TextSize.Width / 2)
              Case ContentAlignment.TopRight
                AnchorPointScreen_X = CInt(AnchorPointScreen_X - TextSize.Width)
              Case ContentAlignment.MiddleLeft
                AnchorPointScreen_Y = CInt(AnchorPointScreen_Y - TextSize.Height / 2)
              Case ContentAlignment.MiddleCenter
                AnchorPointScreen_X = CInt(AnchorPointScreen_X - TextSize.Width / 2)
                AnchorPointScreen_Y = CInt(AnchorPointScreen_Y - TextSize.Height / 2)
              Case ContentAlignment.MiddleRight
                AnchorPointScreen_X = CInt(AnchorPointScreen_X - TextSize.Width)
                AnchorPointScreen_Y = CInt(AnchorPointScreen_Y - TextSize.Height / 2)
              Case ContentAlignment.BottomLeft
                AnchorPointScreen_Y = CInt(AnchorPointScreen_Y - TextSize.Height)
              Case ContentAlignment.BottomCenter
                AnchorPointScreen_X = CInt(AnchorPointScreen_X - TextSize.Width / 2)
                AnchorPointScreen_Y = CInt(AnchorPointScreen_Y - TextSize.Height)
              Case ContentAlignment.BottomRight
                AnchorPointScreen_X = CInt(AnchorPointScreen_X - TextSize.Width)
                AnchorPointScreen_Y = CInt(AnchorPointScreen_Y - TextSize.Height)
            End Select
            ScreenRectangle.X = AnchorPointScreen_X
            ScreenRectangle.Y = AnchorPointScreen_Y
            ' The extra pixel of width gives the measured text a little room inside the box used
            ' by DrawString.
            ScreenRectangle.Width = CInt(TextSize.Width) + 1
            ScreenRectangle.Height = CInt(TextSize.Height)

            ' The background is filled before the text is drawn, so the text stays on top.
            Using MyBrush As New SolidBrush(ActiveAnnotation.BackColor)
              g.FillRectangle(MyBrush, ScreenRectangle)
            End Using

            StringFormat.Alignment = ActiveAnnotation.Alignment
            Using MyBrush As New SolidBrush(ActiveAnnotation.TextColor)
              g.DrawString(ActiveAnnotation.Text, ActiveAnnotation.Font, MyBrush, ScreenRectangle, StringFormat)
            End Using

            ' Pen strokes straddle the rectangle edge, so a wide border is pushed outward by half
            ' its extra width to keep it off the text. For example, width 3 gives ceiling(1) = 1
            ' pixel per side, and width 4 gives ceiling(1.5) = 2.
            If ActiveAnnotation.BorderLineVisible And ActiveAnnotation.BorderLineWidth > 1 Then
              ExpandBorderForBorderLinePen = CInt(System.Math.Ceiling((ActiveAnnotation.BorderLineWidth - 1) / 2))
              ScreenRectangle.X -= ExpandBorderForBorderLinePen
              ScreenRectangle.Y -= ExpandBorderForBorderLinePen
              ScreenRectangle.Width += 2 * ExpandBorderForBorderLinePen
              ScreenRectangle.Height += 2 * ExpandBorderForBorderLinePen
            End If

            If ActiveAnnotation.BorderLineVisible Then
              Using MyPen As New Pen(ActiveAnnotation.BorderLineColor, CSng(ActiveAnnotation.BorderLineWidth))
                g.DrawRectangle(MyPen, ScreenRectangle)
              End Using
            End If

            ' The saved rectangle includes any border expansion, so it covers everything drawn for
            ' the text box.
            ActiveAnnotation.SavedTextRectangle = ScreenRectangle

            If ActiveAnnotation.AttachLineVisible Then 'Now lets figure out where we are going to attach the line to.

              ' The attach point is taken from the possibly expanded rectangle, so the line meets
              ' the outside of a thick border.
              Select Case ActiveAnnotation.AttachLineAnchorLocation
                Case ContentAlignment.TopLeft
                  AttachPoint_ScreenX = ScreenRectangle.X
                  AttachPoint_ScreenY = ScreenRectangle.Y
                Case ContentAlignment.TopCenter
                  AttachPoint_ScreenX = CInt(ScreenRectangle.X + ScreenRectangle.Width / 2)
                  AttachPoint_ScreenY = ScreenRectangle.Y
                Case ContentAlignment.TopRight
                  AttachPoint_ScreenX = ScreenRectangle.X + ScreenRectangle.Width
                  AttachPoint_ScreenY = ScreenRectangle.Y
                Case ContentAlignment.MiddleLeft
                  AttachPoint_ScreenX = ScreenRectangle.X
                  AttachPoint_ScreenY = CInt(ScreenRectangle.Y + ScreenRectangle.Height / 2)
                Case ContentAlignment.MiddleCenter
                  AttachPoint_ScreenX = CInt(ScreenRectangle.X + ScreenRectangle.Width / 2)
                  AttachPoint_ScreenY = CInt(ScreenRectangle.Y + ScreenRectangle.Height / 2)
                Case ContentAlignment.MiddleRight
                  AttachPoint_ScreenX = ScreenRectangle.X + ScreenRectangle.Width
                  AttachPoint_ScreenY = CInt(ScreenRectangle.Y + ScreenRectangle.Height / 2)
                Case ContentAlignment.BottomLeft
                  AttachPoint_ScreenX = ScreenRectangle.X
                  AttachPoint_ScreenY = ScreenRectangle.Y + ScreenRectangle.Height
                Case ContentAlignment.BottomCenter
                  AttachPoint_ScreenX = CInt(ScreenRectangle.X + ScreenRectangle.Width / 2)
                  AttachPoint_ScreenY = ScreenRectangle.Y + ScreenRectangle.Height
                Case ContentAlignment.BottomRight
                  AttachPoint_ScreenX = ScreenRectangle.X + ScreenRectangle.Width
                  AttachPoint_ScreenY = ScreenRectangle.Y + ScreenRectangle.Height
              End Select

              ' The offsets are added in screen pixels after the alignment point is chosen, not in
              ' data units.
              AttachPoint_ScreenX += ActiveAnnotation.AttachLineAnchorHorizontalOffset
              AttachPoint_ScreenY += ActiveAnnotation.AttachLineAnchorVerticalOffset

              ' The free end is mapped from data coordinates with the same axis formulas used for
              ' the text anchor.
              If m_XAxis.AxisType = cGraphAxis.eAxisType.Linear Then
                FreeEndPoint_ScreenX = CInt(DrawRect.X + (ActiveAnnotation.AttachLineFreeEndHorizontalCoordinate - StartX) / (EndX - StartX) * DrawRect.Width)
              ElseIf m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
                If ActiveAnnotation.AttachLineFreeEndHorizontalCoordinate > 0 Then
                  FreeEndPoint_ScreenX = CInt(DrawRect.X + (xMath.ALog10(ActiveAnnotation.AttachLineFreeEndHorizontalCoordinate) - xMath.ALog10(StartX)) / (xMath.ALog10(EndX) - xMath.ALog10(StartX)) * DrawRect.Width)
                Else
                  ' Leaving here skips only the line. The text box is already drawn and saved, and
                  ' the free-end rectangle stays at the off-surface placeholder.
                  Continue For 'All X coordinates are greater than zero on a log axis. Therefore, if this one is zero or negative, we don't draw anything.
                End If
              End If

              If m_YAxis.AxisType = cGraphAxis.eAxisType.Linear Then
                FreeEndPoint_ScreenY = CInt(DrawRect.Y + DrawRect.Height - (ActiveAnnotation.AttachLineFreeEndVerticalCoordinate - StartY) / (EndY - StartY) * DrawRect.Height)
              ElseIf m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
                If ActiveAnnotation.AttachLineFreeEndVerticalCoordinate > 0 Then
                  FreeEndPoint_ScreenY = CInt(DrawRect.Y + DrawRect.Height - (xMath.ALog10(ActiveAnnotation.AttachLineFreeEndVerticalCoordinate) - xMath.ALog10(StartY)) / (xMath.ALog10(EndY) - xMath.ALog10(StartY)) * DrawRect.Height)
                Else
                  Continue For 'All Y coordinates are greater than zero on a log axis. Therefore, if this one is zero or negative, we don't draw anything.
                End If
              End If

              Using MyPen As New Pen(ActiveAnnotation.AttachLineColor, CSng(ActiveAnnotation.AttachLineWidth))
                g.DrawLine(MyPen, AttachPoint_ScreenX, AttachPoint_ScreenY, FreeEndPoint_ScreenX, FreeEndPoint_ScreenY)
              End Using

            End If

            ' The free end is saved as an 8 x 8 square centred on it, that is, 4 pixels each way.
            If ActiveAnnotation.AttachLineVisible Then
              PixelRadius = 4
              ScreenRectangle.X = FreeEndPoint_ScreenX - PixelRadius
              ScreenRectangle.Y = FreeEndPoint_ScreenY - PixelRadius
              ScreenRectangle.Width = 2 * PixelRadius
              ScreenRectangle.Height = 2 * PixelRadius
              ActiveAnnotation.SavedAttachmentLineFreeEndRectangle = ScreenRectangle
            End If

          End If

        End If

      Next AnnotationIndex

    Catch ex As Exception
      Return False
    End Try

  End Function

  ''' <summary>
  ''' Draws a small marker centred on (x, y) in a single colour. A shape that matches none of the
  ''' cases draws nothing, and the function returns True in every case.
  ''' </summary>
  Private Function DrawMarker(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal MarkerShape As eMarkerShapeType, ByVal MarkerColor As Color) As Boolean
    Dim MarkerPen As Pen
    Dim MarkerBrush As SolidBrush
    Dim PixelRadius As Integer
    Dim DrawRect As Rectangle
    Dim SquareHalfWidth As Integer
    Dim SquareBrush As SolidBrush

    Select Case MarkerShape
      Case eMarkerShapeType.Circle
        MarkerBrush = New SolidBrush(MarkerColor)
        MarkerPen = New Pen(MarkerColor)
        ' The circle is filled and then outlined in the same colour on a 6 x 6 box, so its edge is
        ' drawn as a full outline.
        PixelRadius = 3
        DrawRect.X = x - PixelRadius
        DrawRect.Y = y - PixelRadius
        DrawRect.Width = 2 * PixelRadius
        DrawRect.Height = DrawRect.Width
        g.FillEllipse(MarkerBrush, DrawRect)
        g.DrawEllipse(MarkerPen, DrawRect)
        MarkerBrush.Dispose()
        MarkerPen.Dispose()
      Case eMarkerShapeType.Square
        SquareBrush = New SolidBrush(MarkerColor)
        ' The square is filled only, with no outline, over a 6 x 6 box.
        SquareHalfWidth = 3
        DrawRect.X = x - SquareHalfWidth
        DrawRect.Y = y - SquareHalfWidth
        DrawRect.Width = 2 * SquareHalfWidth
        DrawRect.Height = DrawRect.Width
        g.FillRectangle(SquareBrush, DrawRect)
        SquareBrush.Dispose()
      Case eMarkerShapeType.Diamond
        Dim SolidBrush As New SolidBrush(MarkerColor)
        ' The diamond's four points lie 4 pixels left, above, right and below the centre, giving
        ' an 8-pixel span each way.
        Dim HalfDiagonal As Integer = 4
        Dim PointList(3) As Point
        PointList(0).X = x - HalfDiagonal
        PointList(0).Y = y
        PointList(1).X = x
        PointList(1).Y = y - HalfDiagonal
        PointList(2).X = x + HalfDiagonal
        PointList(2).Y = y
        PointList(3).X = x
        PointList(3).Y = y + HalfDiagonal
        g.FillPolygon(SolidBrush, PointList)
        SolidBrush.Dispose()
      Case eMarkerShapeType.Triangle
        Dim SolidBrush As New SolidBrush(MarkerColor)
        ' The triangle points upward: its apex is 4 pixels above the centre, and its 8-pixel base
        ' lies 4 pixels below.
        Dim HalfSide As Integer = 4
        Dim PointList(2) As Point
        PointList(0).X = x
        PointList(0).Y = y - HalfSide
        PointList(1).X = x + HalfSide
        PointList(1).Y = y + HalfSide
        PointList(2).X = x - HalfSide
        PointList(2).Y = y + HalfSide
        g.FillPolygon(SolidBrush, PointList)
        SolidBrush.Dispose()
      Case eMarkerShapeType.X
        ' The X is two 2-pixel-wide diagonal strokes reaching 3 pixels from the centre along each
        ' axis.
        Dim Pen As New Pen(MarkerColor, 2)
        Dim PixelWidth As Integer = 3
        g.DrawLine(Pen, x - PixelWidth, y - PixelWidth, x + PixelWidth, y + PixelWidth)
        g.DrawLine(Pen, x - PixelWidth, y + PixelWidth, x + PixelWidth, y - PixelWidth)
        Pen.Dispose()
      Case eMarkerShapeType.Cross
        Dim Pen As New Pen(MarkerColor, 2)
        ' The cross is two 2-pixel-wide strokes, horizontal and vertical, reaching 4 pixels from
        ' the centre.
        Dim PixelWidth As Integer = 4
        g.DrawLine(Pen, x - PixelWidth, y, x + PixelWidth, y)
        g.DrawLine(Pen, x, y + PixelWidth, x, y - PixelWidth)
        Pen.Dispose()
    End Select

    Return True
  End Function

End Class
