' Draws the graph's overlay lines, the snap dot, linear and logarithmic axes with their ticks,
' labels and grid, secondary-axis labels beside a primary axis, and borders. Each axis routine
' first gets a scale from ScaleAxisLinear or ScaleAxisLog and hands back StartValue,
' NumberIncrements and Increment through ByRef parameters. DrawSecondaryAxis takes those three
' values as its input, so it depends on the primary axis of the same orientation having been
' scaled first. On a log axis these values are decade exponents, not data values. The line and dot
' routines read m_SavedPlotRectangle and turn data coordinates into pixels with
' SetMousePixelsFromCoordinates. Every pen and brush is created for a single use and then
' disposed.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Drawing.Printing


Partial Public Class cGraph
    Inherits cModelBase

#Region " Properties "

#End Region

#Region " Drawing Methods "

    ''' <summary>
    ''' Draws every graph line that is alive, visible and on the requested layer. Callers can
    ''' therefore draw each layer separately, for example some lines behind the data and some in
    ''' front. Vertical and horizontal lines span the whole plot rectangle, while user lines are
    ''' clipped to it.
    ''' </summary>
    Private Sub DrawGraphLines(ByVal g As System.Drawing.Graphics, ByVal LineLayer As cGraph.eLineLayer)
        Dim MyPen As System.Drawing.Pen
        Dim i As Int32
        Dim ValuesOK As Boolean
        Dim StartIndex As Int32
        Dim X1 As Double
        Dim X2 As Double
        Dim Y1 As Double
        Dim Y2 As Double
        Dim MyRect As Rectangle
        ' The saved plot rectangle is the pixel frame that all clipping below is measured against.
        ' A zero width means there is no plot area to draw into, so nothing is drawn.
        MyRect = m_SavedPlotRectangle
        If MyRect.Width = 0 Then
            Exit Sub
        End If
        StartIndex = 0
        For i = StartIndex To Me.m_GraphLine.Count - 1
            If Me.m_GraphLine.Item(i).Alive = True Then
                If Me.m_GraphLine.Item(i).Visible = True Then
                    If Me.m_GraphLine.Item(i).LineLayer = LineLayer Then
                        ' Each line gets its own pen from GetPen, and that pen is disposed after
                        ' the Select block.
                        MyPen = Me.m_GraphLine.Item(i).GetPen()
                        Select Case Me.m_GraphLine.Item(i).LineType
                            Case cGraph.eLineType.VerticalAtX1Coord
                                ' Only the X data value matters for a vertical line, so Y is
                                ' passed as 0 and the returned pixel Y is ignored. The line is
                                ' skipped when its pixel X falls outside the plot rectangle, and
                                ' otherwise runs from the top of the rectangle to the bottom.
                                SetMousePixelsFromCoordinates(Me.m_GraphLine.Item(i).X1, 0, X1, Y1)
                                If (X1 <= MyRect.Right) And (X1 >= MyRect.Left) Then
                                    g.DrawLine(MyPen, CInt(Math.Round(X1)), MyRect.Top, CInt(Math.Round(X1)), MyRect.Bottom)
                                End If
                            Case cGraph.eLineType.HorizontalAtY1Coord
                                ' Works the same way as the vertical case with the axes swapped:
                                ' only the Y pixel is used, and the line spans the full plot
                                ' width.
                                SetMousePixelsFromCoordinates(0, Me.m_GraphLine.Item(i).Y1, X1, Y1)
                                If (Y1 <= MyRect.Bottom) And (Y1 >= MyRect.Top) Then
                                    g.DrawLine(MyPen, MyRect.Left, CInt(Math.Round(Y1)), MyRect.Right, CInt(Math.Round(Y1)))
                                End If
                            Case cGraph.eLineType.User
                                ' A user line is a segment between two data points. Both ends are
                                ' converted to pixels, and the segment is then clipped to the plot
                                ' rectangle in two stages.
                                SetMousePixelsFromCoordinates(Me.m_GraphLine.Item(i).X1, Me.m_GraphLine.Item(i).Y1, X1, Y1)
                                SetMousePixelsFromCoordinates(Me.m_GraphLine.Item(i).X2, Me.m_GraphLine.Item(i).Y2, X2, Y2)
                                ' Trivial rejection: if both endpoints lie beyond the same edge,
                                ' no part of the segment can be visible. The segment is then
                                ' dropped, and none of the divisions below are attempted.
                                ValuesOK = True

                                'see if either or both points is to be drawn
                                If Y1 > MyRect.Bottom And Y2 > MyRect.Bottom Then
                                    ValuesOK = False
                                ElseIf Y1 < MyRect.Top And Y2 < MyRect.Top Then
                                    ValuesOK = False
                                ElseIf X1 > MyRect.Right And X2 > MyRect.Right Then
                                    ValuesOK = False
                                ElseIf X1 < MyRect.Left And X2 < MyRect.Left Then
                                    ValuesOK = False
                                End If

                                'adjust the coordinates
                                If ValuesOK = True Then
                                    ' Each out-of-range endpoint is slid along the segment to the
                                    ' edge it crosses. For example, with (X1,Y1)=(0,100),
                                    ' (X2,Y2)=(200,300) and Left=50, Y1 becomes
                                    ' 100+50*(200/200)=150 and X1 becomes 50. The rejection above
                                    ' guarantees that when an endpoint is beyond a left or right
                                    ' edge, the other endpoint is not, so X2-X1 is nonzero in
                                    ' these four steps.
                                    If X1 < MyRect.Left Then
                                        Y1 = Y1 + (MyRect.Left - X1) * ((Y2 - Y1) / (X2 - X1))
                                        X1 = MyRect.Left
                                    End If
                                    If X1 > MyRect.Right Then
                                        Y1 = Y1 + (MyRect.Right - X1) * ((Y2 - Y1) / (X2 - X1))
                                        X1 = MyRect.Right
                                    End If
                                    If X2 < MyRect.Left Then
                                        Y2 = Y2 + (MyRect.Left - X2) * ((Y1 - Y2) / (X1 - X2))
                                        X2 = MyRect.Left
                                    End If
                                    If X2 > MyRect.Right Then
                                        Y2 = Y2 + (MyRect.Right - X2) * ((Y1 - Y2) / (X1 - X2))
                                        X2 = MyRect.Right
                                    End If
                                    ' The Y edges are clipped after the X edges and use the X
                                    ' values already adjusted. A point moved onto a side edge can
                                    ' therefore still be pulled onto the top or bottom edge.
                                    If Y1 < MyRect.Top Then
                                        X1 = X1 + (MyRect.Top - Y1) * ((X2 - X1) / (Y2 - Y1))
                                        Y1 = MyRect.Top
                                    End If
                                    If Y1 > MyRect.Bottom Then
                                        X1 = X1 + (MyRect.Bottom - Y1) * ((X2 - X1) / (Y2 - Y1))
                                        Y1 = MyRect.Bottom
                                    End If
                                    If Y2 < MyRect.Top Then
                                        X2 = X2 + (MyRect.Top - Y2) * ((X1 - X2) / (Y1 - Y2))
                                        Y2 = MyRect.Top
                                    End If
                                    If Y2 > MyRect.Bottom Then
                                        X2 = X2 + (MyRect.Bottom - Y2) * ((X1 - X2) / (Y1 - Y2))
                                        Y2 = MyRect.Bottom
                                    End If
                                    ' The clipped coordinates are doubles and are rounded to whole
                                    ' pixels only at the moment of drawing.
                                    g.DrawLine(MyPen, CInt(Math.Round(X1)), CInt(Math.Round(Y1)), CInt(Math.Round(X2)), CInt(Math.Round(Y2)))
                                End If
                        End Select
                        MyPen.Dispose()
                    End If
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Marks the snapped crosshair position with a filled dot. Every guard must pass before
    ''' anything is drawn: a laid-out plot, no zoom or annotation drag in progress, an active snap
    ''' type, the colored dot enabled with the Snapped label type, and the crosshair inside the plot
    ''' area.
    ''' </summary>
    Private Sub DrawRedDot(ByVal g As System.Drawing.Graphics)
        Dim MyBrush As System.Drawing.SolidBrush
        ' The radius is in pixels, so the dot's size stays the same whatever the axis scaling.
        Dim MyRadius As Int32 = m_SnapColoredDotRadiusPixels


        If Me.m_SavedPlotRectangle.Width = 0 Then Exit Sub

        ' The dot is suppressed while a zoom or an annotation drag is in progress.
        If Me.m_DoingZoom Then Exit Sub

        If Me.m_DoingAnnotationDrag Then Exit Sub

        'Exit on snap type of none.
        If Me.m_SnapType = eSnapType.None Then Exit Sub

        If Me.m_SnapColoredDot = False Then Exit Sub

        ' The dot is drawn only when the coordinate label type is Snapped, not for other label
        ' types.
        If Me.m_SnapColoredDotType <> eCoordinatesLabelType.Snapped Then Exit Sub

        'If not in plot area then exit
        If Me.m_GraphCrossHairCollection.Item(0).InParentPlotArea = False Then Exit Sub

        ' Only the first crosshair in the collection is used for the dot.
        With Me.m_GraphCrossHairCollection.Item(0)
            Dim cx As Double
            Dim cy As Double
            ' The dot is drawn only when SetMousePixelsFromCoordinates returns True for the
            ' crosshair's data coordinates.
            If SetMousePixelsFromCoordinates(.CoordinateX, .CoordinateY, cx, cy) Then
                MyBrush = New System.Drawing.SolidBrush(m_SnapColoredDotColor)
                ' FillEllipse takes a bounding box, so the box starts one radius up and left of
                ' the centre and is two radii wide. With radius 4 and cx=100, the box runs from 96
                ' to 104.
                g.FillEllipse(MyBrush, CInt(cx - MyRadius), CInt(cy - MyRadius), 2 * MyRadius, 2 * MyRadius)
                MyBrush.Dispose()
            End If

        End With


    End Sub

#End Region

#Region " Draw Axis Methods "

    ''' <summary>
    ''' Draws a linear axis: ticks, numbers, the power of ten of the numbers (as "E+03") in
    ''' AxisExponentRect when it is not 0, and the grid. When the secondary axis replaces the
    ''' primary, its labels are drawn instead of numbers; when it is beside the primary and
    ''' ShowSecondaryGridLinesWithPrimary is set, its values also get grid lines. User is
    ''' GetPlotMaxMin's flag for a range set on the axis. The scale from ScaleAxisLinear is handed
    ''' back through the ByRef parameters, with enough increments to reach MaxValue.
    ''' </summary>
    Private Function DrawAxisLinear(ByVal User As Boolean,
                ByVal MinValue As Double, ByVal MaxValue As Double,
                ByVal Axis As cGraphAxis,
                ByVal g As System.Drawing.Graphics,
                ByVal IsXAxis As Boolean,
                ByVal AxisExponentRect As System.Drawing.Rectangle, ByVal AxisDataRect As System.Drawing.Rectangle, ByVal PlotRect As System.Drawing.Rectangle, ByVal m_SpacePixels As Int32,
                ByRef StartValue As Double, ByRef NumberIncrements As Int32, ByRef Increment As Double) As Boolean

        Dim i As Int32
        Dim MyString As New System.Drawing.StringFormat()
        Dim MyPen As System.Drawing.Pen
        Dim MySize As System.Drawing.SizeF
        Dim MyBrush As System.Drawing.Brush
        Dim Exponent, NumDecimals As Int32
        Dim FormatString As String = "0."

        ' ScaleAxisLinear chooses StartValue, NumberIncrements and Increment. The lines after it
        ' only correct the count so that the last increment just reaches MaxValue.
        Me.ScaleAxisLinear(User, MinValue, MaxValue, Axis, g, PlotRect, IsXAxis, StartValue, NumberIncrements, Increment)
        ' A zero or negative increment would keep the loop below from ever ending, because
        ' StartValue would never advance toward MaxValue.
        If Increment <= 0 Then Increment = 1
        ' Slop absorbs floating-point error so that a MaxValue sitting exactly on a tick does not
        ' add an extra increment. It is scaled by the larger of the range and the increment, so a
        ' zero-width range still gets a nonzero tolerance.
        Dim Slop As Double = 0.000001 * Math.Max(Math.Abs(MaxValue - MinValue), Increment)
        ' Grows the count until the last tick reaches MaxValue. With StartValue 0, Increment 2,
        ' four increments and MaxValue 9.5, the end of 8 is short, so the count becomes 5 and the
        ' end becomes 10.
        Do While StartValue + NumberIncrements * Increment < MaxValue - Slop
            NumberIncrements += 1
        Loop
        ' Trims surplus increments while the second-to-last tick already reaches MaxValue, keeping
        ' at least one. With Increment 2, seven increments and MaxValue 9.5, the count drops from
        ' 7 to 6 to 5 and stops, because 4*2=8 falls short.
        Do While NumberIncrements > 1 AndAlso StartValue + (NumberIncrements - 1) * Increment >= MaxValue - Slop
            NumberIncrements -= 1
        Loop
        Dim AxisStart As Double = StartValue
        ' The axis spans exactly StartValue to EndValue. Every pixel position below is a fraction
        ' of this span, not of the MinValue to MaxValue range.
        Dim EndValue As Double = StartValue + NumberIncrements * Increment

        ' Position of a value along the rectangle, from its left or bottom edge.
        Dim ToPixel = Function(Value As Double, Rect As System.Drawing.Rectangle) As Int32
                          ' The mapping is linear, and the Y axis is flipped so that larger values
                          ' sit higher on screen. For an X axis with Rect.X 50, Width 400 and a
                          ' span of 0 to 10, the value 2.5 maps to pixel 150.
                          If IsXAxis Then Return CInt(Rect.X + (Value - AxisStart) / (EndValue - AxisStart) * Rect.Width)
                          Return CInt(Rect.Y + Rect.Height - (Value - AxisStart) / (EndValue - AxisStart) * Rect.Height)
                      End Function
        ' This lambda and DrawTick read MyPen and MyBrush from the enclosing method at the moment
        ' they run. Those variables must therefore hold the intended pen and brush before each
        ' call.
        Dim DrawGridLine = Sub(Pixel As Int32)
                               If IsXAxis Then
                                   g.DrawLine(MyPen, Pixel, PlotRect.Y, Pixel, PlotRect.Y + PlotRect.Height)
                               Else
                                   g.DrawLine(MyPen, PlotRect.X, Pixel, PlotRect.X + PlotRect.Width, Pixel)
                               End If
                           End Sub
        ' Draws the tick at a value and its text, below the tick on the X axis and left of it on
        ' the Y axis.
        Dim DrawTick = Sub(Value As Double, Text As String, TicLength As Int32, MyFont As System.Drawing.Font)
                           ' Tick positions are measured in AxisDataRect, while grid positions use
                           ' PlotRect. This keeps the labels lined up with the grid even when the
                           ' two rectangles differ in size.
                           Dim p As Int32 = ToPixel(Value, AxisDataRect)
                           MySize = g.MeasureString(Text, MyFont)
                           If IsXAxis Then
                               g.DrawLine(MyPen, p, AxisDataRect.Y, p, AxisDataRect.Y + TicLength)
                               MyString.Alignment = System.Drawing.StringAlignment.Center
                               ' On the X axis the text is centred under the tick, half a space
                               ' below its end.
                               g.DrawString(Text, MyFont, MyBrush, p, CSng(AxisDataRect.Y + TicLength + m_SpacePixels / 2), MyString)
                           Else
                               Dim x2 As Int32 = AxisDataRect.X + AxisDataRect.Width
                               g.DrawLine(MyPen, x2 - TicLength, p, x2, p)
                               MyString.Alignment = System.Drawing.StringAlignment.Far
                               ' On the Y axis the text is right-aligned to the left of the tick
                               ' and centred vertically on it, using the height just measured.
                               g.DrawString(Text, MyFont, MyBrush, CInt(x2 - TicLength - m_SpacePixels / 2), CInt(p - MySize.Height / 2), MyString)
                           End If
                       End Sub

        ' When the secondary axis replaces the primary, only its own values get ticks and grid
        ' lines. The function returns before any numeric labels or exponent are produced.
        If Axis.SecondaryAxis.ReplacesPrimaryAxis Then
            Dim MyData As cGraphSecondaryAxisData
            If Axis.SecondaryAxis.Visible Then
                MyPen = New System.Drawing.Pen(Axis.SecondaryAxis.AxisScaleTextColor)
                MyBrush = New System.Drawing.SolidBrush(Axis.SecondaryAxis.AxisScaleTextColor)
                For i = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                    MyData = CType(Axis.SecondaryAxis.AxisData.Item(i), cGraphSecondaryAxisData)
                    ' Secondary values outside the drawn span are skipped, with Slop letting
                    ' values that lie exactly on an end through.
                    If MyData.AxisValue >= StartValue - Slop And MyData.AxisValue <= EndValue + Slop Then
                        DrawTick(MyData.AxisValue, MyData.TextValue, Axis.SecondaryAxis.TicLength, Axis.SecondaryAxis.AxisScaleFont)
                    End If
                Next i
                MyPen.Dispose()
                MyBrush.Dispose()
            End If
            ' The grid is drawn even when the secondary axis itself is hidden, as long as the
            ' primary axis has its grid turned on.
            If Axis.GridVisible Then
                MyPen = New System.Drawing.Pen(Me.m_GridLineColor)
                For i = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                    MyData = CType(Axis.SecondaryAxis.AxisData.Item(i), cGraphSecondaryAxisData)
                    If MyData.AxisValue >= StartValue - Slop And MyData.AxisValue <= EndValue + Slop Then DrawGridLine(ToPixel(MyData.AxisValue, PlotRect))
                Next i
                MyPen.Dispose()
            End If
            Return True
        End If

        ' Numbers are shown divided by a power of ten that is a multiple of 3, with enough
        ' decimals to tell the increments apart.
        Me.GetAxisExponent(StartValue, EndValue, 3, Exponent, NumDecimals, FormatString)
        Dim Scale As Double = 10.0# ^ Exponent
        ' Counts the decimals the increment needs at the chosen power of ten. An increment of 0.05
        ' gives log10 of -1.30, a floor of -2, and so 2 decimals. The 0.000001 keeps an exact
        ' power such as 0.1 from rounding down to a further digit.
        Dim IncrementDecimals As Int32 = CInt(-Math.Floor(Math.Log10(Increment / Scale) + 0.000001))
        ' The format string is padded with zeros only when the increment needs more decimals than
        ' GetAxisExponent already allowed.
        If IncrementDecimals > NumDecimals Then FormatString &= New String("0"c, IncrementDecimals - NumDecimals)

        If Axis.Visible Then
            MyPen = New System.Drawing.Pen(Axis.AxisScaleTextColor)
            MyBrush = New System.Drawing.SolidBrush(Axis.AxisScaleTextColor)
            ' The loop runs from 0 to NumberIncrements inclusive, so there is one more tick than
            ' there are increments.
            For i = 0 To NumberIncrements
                Dim Value As Double = StartValue + i * Increment
                ' Values within Slop of zero are snapped to exactly 0, so rounding error does not
                ' print a tiny or negative-zero label.
                If Math.Abs(Value) < Slop Then Value = 0
                DrawTick(Value, (Value / Scale).ToString(FormatString), Axis.TicLength, Axis.AxisScaleFont)
            Next i
            If Exponent <> 0 Then
                MyString.Alignment = System.Drawing.StringAlignment.Near
                ' The two format sections show the sign either way, so 3 prints as E+03 and -6 as
                ' E-06.
                g.DrawString("E" & Exponent.ToString("+00;-00"), Axis.AxisScaleFont, MyBrush, AxisExponentRect.X, AxisExponentRect.Y, MyString)
            End If
            MyPen.Dispose()
            MyBrush.Dispose()
        End If

        If Axis.GridVisible Then
            MyPen = New System.Drawing.Pen(Me.m_GridLineColor)
            For i = 0 To NumberIncrements
                DrawGridLine(ToPixel(StartValue + i * Increment, PlotRect))
            Next i
            ' Extra grid lines for secondary values are added only when the secondary axis is
            ' shown beside the primary and the graph-level flag asks for them.
            If Axis.SecondaryAxis.Visible And m_ShowSecondaryGridLinesWithPrimary Then
                For i = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                    Dim MyData As cGraphSecondaryAxisData = CType(Axis.SecondaryAxis.AxisData.Item(i), cGraphSecondaryAxisData)
                    If MyData.AxisValue >= StartValue - Slop And MyData.AxisValue <= EndValue + Slop Then DrawGridLine(ToPixel(MyData.AxisValue, PlotRect))
                Next i
            End If
            MyPen.Dispose()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Draws a base-10 axis with one tick per decade and labels of the form 1E+nn. The scale that
    ''' ScaleAxisLog returns is in exponents: StartValue is the lowest decade and Increment is 1.
    ''' When the secondary axis replaces the primary, its values are instead placed by their log
    ''' position between MinValue and MaxValue.
    ''' </summary>
    Private Function DrawAxisLog(
                ByVal MinValue As Double, ByVal MaxValue As Double,
                ByVal Axis As cGraphAxis,
                ByVal g As System.Drawing.Graphics,
                ByVal IsXAxis As Boolean,
                ByVal AxisExponentRect As System.Drawing.Rectangle, ByVal AxisDataRect As System.Drawing.Rectangle, ByVal PlotRect As System.Drawing.Rectangle, ByVal m_SpacePixels As Int32,
                ByRef StartValue As Double, ByRef NumberIncrements As Int32, ByRef Increment As Double) As Boolean

        Dim i As Int32
        Dim MyExponentString As String
        Dim MyString As New System.Drawing.StringFormat()
        Dim MyPen As System.Drawing.Pen
        Dim MySize As System.Drawing.SizeF

        'find out what the axis scaling is.
        Me.ScaleAxisLog(MinValue, MaxValue, Axis, g, PlotRect, IsXAxis, StartValue, NumberIncrements, Increment)

        'use the secondary axis
        If Axis.SecondaryAxis.ReplacesPrimaryAxis = True Then
            Dim MySecondaryAxisData As cGraphSecondaryAxisData
            Dim Slop As Double
            'draw tic marks and numbers
            If Axis.SecondaryAxis.Visible = True Then
                ' The tolerance is relative to the data range, so values lying exactly on MinValue
                ' or MaxValue still pass the range test.
                Slop = 0.000001 * (MaxValue - MinValue)
                If IsXAxis = True Then
                    MyString.Alignment = System.Drawing.StringAlignment.Center
                    Dim y1 As Int32 = AxisDataRect.Y
                    Dim y2 As Int32 = y1 + Axis.SecondaryAxis.TicLength
                    MyPen = New System.Drawing.Pen(Axis.SecondaryAxis.AxisScaleTextColor)
                    For i = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                        MySecondaryAxisData = CType(Axis.SecondaryAxis.AxisData.Item(i), cGraphSecondaryAxisData)
                        If MySecondaryAxisData.AxisValue >= MinValue - Slop And MySecondaryAxisData.AxisValue <= MaxValue + Slop Then
                            Dim x1 As Int32
                            ' The position is the fraction of the log distance from MinValue to
                            ' MaxValue. With a range of 10 to 1000, a value of 100 lands halfway
                            ' across the rectangle.
                            x1 = CType(AxisDataRect.X + (xMath.ALog10(MySecondaryAxisData.AxisValue) - xMath.ALog10(MinValue)) / (xMath.ALog10(MaxValue) - xMath.ALog10(MinValue)) * AxisDataRect.Width, Int32)
                            g.DrawLine(MyPen, x1, y1, x1, y2)
                            MySize = g.MeasureString(MySecondaryAxisData.TextValue, Axis.SecondaryAxis.AxisScaleFont)
                            Using MyBrush As New System.Drawing.SolidBrush(Axis.SecondaryAxis.AxisScaleTextColor)
                                ' On the X axis the secondary text is placed so its bottom meets
                                ' the bottom of the axis data rectangle, centred on the tick.
                                g.DrawString(MySecondaryAxisData.TextValue, Axis.SecondaryAxis.AxisScaleFont, MyBrush, x1, AxisDataRect.Y + AxisDataRect.Height - MySize.Height, MyString)
                            End Using
                        End If
                    Next i
                    MyPen.Dispose()

                Else
                    MyString.Alignment = System.Drawing.StringAlignment.Far
                    Dim x2 As Int32 = AxisDataRect.X + AxisDataRect.Width
                    Dim x1 As Int32 = x2 - Axis.SecondaryAxis.TicLength
                    MyPen = New System.Drawing.Pen(Axis.SecondaryAxis.AxisScaleTextColor)
                    For i = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                        MySecondaryAxisData = CType(Axis.SecondaryAxis.AxisData.Item(i), cGraphSecondaryAxisData)
                        If MySecondaryAxisData.AxisValue >= MinValue - Slop And MySecondaryAxisData.AxisValue <= MaxValue + Slop Then
                            Dim y1 As Int32
                            y1 = CType(AxisDataRect.Y + AxisDataRect.Height - (xMath.ALog10(MySecondaryAxisData.AxisValue) - xMath.ALog10(MinValue)) / (xMath.ALog10(MaxValue) - xMath.ALog10(MinValue)) * AxisDataRect.Height, Int32)
                            g.DrawLine(MyPen, x1, y1, x2, y1)
                            MySize = g.MeasureString(MySecondaryAxisData.TextValue, Axis.SecondaryAxis.AxisScaleFont)
                            Using MyBrush As New System.Drawing.SolidBrush(Axis.SecondaryAxis.AxisScaleTextColor)
                                ' On the Y axis the text is right-aligned, half a space left of
                                ' the tick, and centred vertically on it.
                                g.DrawString(MySecondaryAxisData.TextValue, Axis.SecondaryAxis.AxisScaleFont, MyBrush, CInt(x1 - m_SpacePixels / 2), CInt(y1 - MySize.Height / 2), MyString)
                            End Using

                        End If
                    Next i
                    MyPen.Dispose()
                End If
            End If
            'draw grid
            If Axis.GridVisible = True Then
                ' Grid lines use the same log mapping as the ticks, but span PlotRect instead of
                ' the axis rectangle.
                MyPen = New System.Drawing.Pen(Me.m_GridLineColor)
                If IsXAxis = True Then
                    Dim y1 As Int32 = PlotRect.Y
                    Dim y2 As Int32 = y1 + PlotRect.Height
                    For i = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                        MySecondaryAxisData = CType(Axis.SecondaryAxis.AxisData.Item(i), cGraphSecondaryAxisData)
                        If MySecondaryAxisData.AxisValue >= MinValue - Slop And MySecondaryAxisData.AxisValue <= MaxValue + Slop Then
                            Dim x1 As Int32
                            x1 = CType(PlotRect.X() + (xMath.ALog10(MySecondaryAxisData.AxisValue) - xMath.ALog10(MinValue)) / (xMath.ALog10(MaxValue) - xMath.ALog10(MinValue)) * PlotRect.Width, Int32)
                            g.DrawLine(MyPen, x1, y1, x1, y2)
                        End If
                    Next i
                Else
                    Dim x1 As Int32 = PlotRect.X
                    Dim x2 As Int32 = x1 + PlotRect.Width
                    For i = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                        MySecondaryAxisData = CType(Axis.SecondaryAxis.AxisData.Item(i), cGraphSecondaryAxisData)
                        If MySecondaryAxisData.AxisValue >= MinValue - Slop And MySecondaryAxisData.AxisValue <= MaxValue + Slop Then
                            Dim y1 As Int32
                            y1 = CType(PlotRect.Y + PlotRect.Height - (xMath.ALog10(MySecondaryAxisData.AxisValue) - xMath.ALog10(MinValue)) / (xMath.ALog10(MaxValue) - xMath.ALog10(MinValue)) * PlotRect.Height, Int32)
                            g.DrawLine(MyPen, x1, y1, x2, y1)
                        End If
                    Next i
                End If
                MyPen.Dispose()
            End If
        Else

            'Draw the axis if visible.
            If Axis.Visible = True Then

                If IsXAxis = True Then
                    'draw tic marks and numbers
                    MyString.Alignment = System.Drawing.StringAlignment.Center
                    ' CurrentValue starts one increment low because it is raised before each
                    ' label. The first label is therefore the StartValue decade itself.
                    Dim CurrentValue As Double = StartValue - Increment
                    Dim y1 As Int32 = AxisDataRect.Y
                    Dim y2 As Int32 = y1 + Axis.TicLength
                    MyPen = New System.Drawing.Pen(Axis.AxisScaleTextColor)
                    For i = 0 To NumberIncrements
                        Dim x1 As Int32
                        ' Decade ticks are spaced evenly: tick i sits at i/NumberIncrements of the
                        ' width. This matches the grid's formula (exponent -
                        ' StartValue)/NumberIncrements.
                        x1 = CType(AxisDataRect.X + CDbl(i) / NumberIncrements * AxisDataRect.Width, Int32)
                        g.DrawLine(MyPen, x1, y1, x1, y2)
                        CurrentValue = CurrentValue + Increment

                        ' The exponent is printed with at least two digits. For example, 3 gives
                        ' "1E+03" and -2 gives "1E-02", where the minus sign comes from Format
                        ' itself.
                        If CurrentValue < 0 Then
                            MyExponentString = "1E" & Format(CurrentValue, "00")
                        Else
                            MyExponentString = "1E+" & Format(CurrentValue, "00")
                        End If

                        Using MyBrush As New System.Drawing.SolidBrush(Axis.AxisScaleTextColor)
                            g.DrawString(MyExponentString, Axis.AxisScaleFont, MyBrush, x1, AxisExponentRect.Y, MyString)
                        End Using
                    Next i
                    MyPen.Dispose()
                Else
                    'draw tic marks and numbers
                    MyString.Alignment = System.Drawing.StringAlignment.Far
                    Dim CurrentValue As Double = StartValue - Increment
                    Dim x2 As Int32 = AxisDataRect.X + AxisDataRect.Width
                    Dim x1 As Int32 = x2 - Axis.TicLength
                    MyPen = New System.Drawing.Pen(Axis.AxisScaleTextColor)
                    ' All labels are centred on their tick using the height of one sample label,
                    ' measured once before the loop.
                    MySize = g.MeasureString("1E+99", Axis.AxisScaleFont)
                    For i = 0 To NumberIncrements
                        Dim y1 As Int32
                        y1 = CType(AxisDataRect.Y + AxisDataRect.Height - CDbl(i) / NumberIncrements * AxisDataRect.Height, Int32)
                        g.DrawLine(MyPen, x1, y1, x2, y1)
                        CurrentValue = CurrentValue + Increment

                        If CurrentValue < 0 Then
                            MyExponentString = "1E" & Format(CurrentValue, "00")
                        Else
                            MyExponentString = "1E+" & Format(CurrentValue, "00")
                        End If

                        Using MyBrush As New System.Drawing.SolidBrush(Axis.AxisScaleTextColor)
                            g.DrawString(MyExponentString, Axis.AxisScaleFont, MyBrush, CInt(x1 - m_SpacePixels / 2), CInt(y1 - MySize.Height / 2), MyString)
                        End Using
                    Next i
                    MyPen.Dispose()
                End If
            End If
            'draw grid
            If Axis.GridVisible = True Then
                MyPen = New System.Drawing.Pen(Me.m_GridLineColor)
                If IsXAxis = True Then
                    Dim MyMaxValue As Double
                    Dim y1 As Int32 = PlotRect.Y
                    Dim y2 As Int32 = y1 + PlotRect.Height
                    Dim MyTempPower As Double
                    Dim MyTempPowerStep As Double
                    ' Each decade gets ten grid lines, running downward from its upper power in
                    ' nine equal steps. For StartValue 0 and i=1, the lines fall at 10, 9, 8 and
                    ' so on down to 1. Each line is placed by its log10 relative to StartValue
                    ' over the whole number of decades.
                    MyMaxValue = StartValue + NumberIncrements * Increment
                    For i = 1 To NumberIncrements
                        MyTempPower = CDbl(10) ^ (CDbl(StartValue) + i)
                        MyTempPowerStep = (CDbl(10) ^ (CDbl(StartValue) + i) - CDbl(10) ^ (CDbl(StartValue) + i - 1)) / 9
                        For j = 1 To 10
                            Dim x1 As Int32
                            Dim MyDeltaX As Double
                            MyDeltaX = xMath.ALog10(MyTempPower)
                            x1 = CType(PlotRect.X + (MyDeltaX - StartValue) / NumberIncrements * PlotRect.Width, Int32)
                            g.DrawLine(MyPen, x1, y1, x1, y2)
                            MyTempPower = CDbl(MyTempPower) - CDbl(MyTempPowerStep)
                        Next
                    Next i
                Else
                    Dim MyMaxValue As Double
                    Dim x1 As Int32 = PlotRect.X
                    Dim x2 As Int32 = x1 + PlotRect.Width
                    Dim MyTempPower As Double
                    Dim MyTempPowerStep As Double

                    MyMaxValue = StartValue + NumberIncrements * Increment
                    For i = 1 To NumberIncrements
                        MyTempPower = CDbl(10) ^ (CDbl(StartValue) + i)
                        MyTempPowerStep = (CDbl(10) ^ (CDbl(StartValue) + i) - CDbl(10) ^ (CDbl(StartValue) + i - 1)) / 9
                        For j = 1 To 10
                            Dim y1 As Int32
                            Dim MyDeltaX As Double
                            MyDeltaX = xMath.ALog10(MyTempPower)
                            y1 = CType(PlotRect.Y + PlotRect.Height - (MyDeltaX - StartValue) / NumberIncrements * PlotRect.Height, Int32)
                            g.DrawLine(MyPen, x1, y1, x2, y1)
                            MyTempPower = CDbl(MyTempPower) - CDbl(MyTempPowerStep)
                        Next
                    Next i
                End If
                MyPen.Dispose()
            End If
        End If



        Return True

    End Function

    ''' <summary>
    ''' Converts a positive data range into a whole number of decades and limits that count to what
    ''' fits along the plot. StartValue comes back as an exponent, and Increment is always 1.
    ''' </summary>
    Private Function ScaleAxisLog(
                ByVal MinValue As Double, ByVal MaxValue As Double,
                ByVal Axis As cGraphAxis,
                ByVal g As Graphics, ByVal PlotRect As Rectangle, ByVal IsXAxis As Boolean,
                ByRef StartValue As Double, ByRef NumberIncrements As Int32, ByRef Increment As Double) As Boolean

        ' Decade labels are kept at least 30 pixels apart, or further apart if the labels
        ' themselves need more room.
        Dim MyMinSpacingPixels As Int32 = 30
        Dim MyCurrentValue As Double
        Dim MyMinValue As Int32
        Dim MyMaxValue As Int32
        Dim MyNumber As Int32
        Dim MyStringSize As SizeF
        Dim MyMaxNumber As Int32
        Dim MyLogValue As Double

        'get the min and max exponent values
        MyLogValue = xMath.ALog10(MinValue)
        ' Convert the value range to whole decade exponents. For a positive log this takes the
        ' ceiling, and the decrement below then lowers an inexact minimum by one. For example, Min 50
        ' gives 2 then 1, Min 0.05 gives -2, Max 500 gives 3, and Max 0.05 gives -2 then -1.
        If MyLogValue <= 0 Then
            MyMinValue = CType(Int(MyLogValue), Int32)
        Else
            MyMinValue = CType(-Int(-(MyLogValue)), Int32)
        End If
        MyLogValue = xMath.ALog10(MaxValue)
        If MyLogValue <= 0 Then
            MyMaxValue = CType(Int(MyLogValue), Int32)
        Else
            MyMaxValue = CType(-Int(-(MyLogValue)), Int32)
        End If
        If MyMinValue > 0 AndAlso MyMinValue > xMath.ALog10(MinValue) Then
            MyMinValue = MyMinValue - 1
        End If
        If MyMaxValue < 0 AndAlso MyMaxValue < xMath.ALog10(MaxValue) Then
            MyMaxValue = MyMaxValue + 1
        End If
        ' The number of decades is taken from the rounded exponents. For Min 50 and Max 5000, the
        ' exponents are 1 and 4, which gives 3 decades.
        MyNumber = MyMaxValue - MyMinValue

        'find max number increments, MyMaxNumber
        If IsXAxis = True Then
            MyCurrentValue = MyMinSpacingPixels
            MyStringSize = g.MeasureString("1E+99", Axis.AxisScaleFont)
            If MyCurrentValue < MyStringSize.Width Then MyCurrentValue = MyStringSize.Width
            ' On the X axis each decade needs the width of a widest-case label such as "1E+99".
            ' With a 300-pixel plot and 50-pixel labels, at most 6 decades fit.
            MyMaxNumber = CType(PlotRect.Width / MyCurrentValue, Int32)
        Else
            MyCurrentValue = MyMinSpacingPixels
            MyStringSize = g.MeasureString("1E+99", Axis.AxisScaleFont)
            ' On the Y axis each decade needs one and a half label heights, leaving a gap between
            ' stacked labels.
            If MyCurrentValue < 1.5 * MyStringSize.Height Then MyCurrentValue = 1.5 * MyStringSize.Height
            MyMaxNumber = CType(PlotRect.Height / MyCurrentValue, Int32)
        End If

        'make our number increments to show, NumberIncrements
        If MyNumber > MyMaxNumber Then
            ' When too many decades are needed, the upper exponent is kept and the lowest decades
            ' are dropped, because StartValue is counted down from MyMaxValue.
            MyNumber = MyMaxNumber
        End If
        ' At least one decade is always returned, so callers never divide by a zero
        ' NumberIncrements.
        If MyNumber <= 0 Then MyNumber = 1

        'set return values, including increment
        StartValue = CType(MyMaxValue - MyNumber, Int32)
        ' In the example with exponents 1 to 4, StartValue is 1, NumberIncrements is 3 and
        ' Increment is 1.
        NumberIncrements = MyNumber
        Increment = 1

        Return True

    End Function

    ''' <summary>
    ''' Draws secondary-axis labels in their own rectangle beside the primary axis, using the
    ''' primary's scale. The function returns False without drawing when the secondary axis is
    ''' hidden or replaces the primary.
    ''' </summary>
    Private Function DrawSecondaryAxis(ByVal Axis As cGraphAxis, ByVal g As System.Drawing.Graphics, ByVal IsXAxis As Boolean,
    ByVal AxisSecondaryDataRect As System.Drawing.Rectangle, ByVal m_SpacePixels As Int32,
    ByRef StartValue As Double, ByRef NumberIncrements As Int32, ByRef Increment As Double) As Boolean

        Dim MyPen As System.Drawing.Pen
        Dim MySize As SizeF
        Dim MyString As New System.Drawing.StringFormat()
        Dim MyCurrentValue As Double
        Dim MyMaxValue As Double
        Dim Slop As Double
        Dim j As Int32
        Dim x1 As Int32
        Dim y1 As Int32
        Dim x2 As Int32
        Dim y2 As Int32

        If Axis.SecondaryAxis.Visible = False Then Exit Function
        If Axis.SecondaryAxis.ReplacesPrimaryAxis = True Then Exit Function

        MyCurrentValue = StartValue
        MyMaxValue = StartValue + NumberIncrements * Increment
        ' On a log axis the scale values are exponents, so they are raised to powers of ten before
        ' comparing them with the secondary values. StartValue 1 with three increments becomes a
        ' range of 10 to 10000.
        If Axis.AxisType = cGraphAxis.eAxisType.Log Then
            MyCurrentValue = CDbl(10) ^ CDbl(MyCurrentValue)
            MyMaxValue = CDbl(10) ^ CDbl(MyMaxValue)
        End If
        ' The tolerance lets secondary values that lie exactly on either end of the range still be
        ' drawn.
        Slop = 0.000001 * (MyMaxValue - MyCurrentValue)
        Dim MySecondaryAxisData As cGraphSecondaryAxisData
        If IsXAxis = True Then
            MyString.Alignment = StringAlignment.Center
            ' On the X axis the ticks rise from the bottom edge of the rectangle, with the text
            ' centred at its top. This mirrors the primary axis, whose ticks hang down.
            y1 = AxisSecondaryDataRect.Y + AxisSecondaryDataRect.Height
            y2 = y1 - Axis.SecondaryAxis.TicLength
            MyPen = New System.Drawing.Pen(Axis.SecondaryAxis.AxisScaleTextColor)
            For j = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                MySecondaryAxisData = CType(Axis.SecondaryAxis.AxisData.Item(j), cGraphSecondaryAxisData)
                If CDbl(MySecondaryAxisData.AxisValue) >= CDbl(MyCurrentValue) - Slop And CDbl(MySecondaryAxisData.AxisValue) <= CDbl(MyMaxValue) + Slop Then
                    If Axis.AxisType = cGraphAxis.eAxisType.Linear Then
                        ' The linear and log mappings match the ones the primary axis uses, so
                        ' each secondary value lines up with the same data value on the primary
                        ' axis.
                        x1 = CType(AxisSecondaryDataRect.X + (MySecondaryAxisData.AxisValue - MyCurrentValue) / (MyMaxValue - MyCurrentValue) * AxisSecondaryDataRect.Width, Int32)
                    ElseIf Axis.AxisType = cGraphAxis.eAxisType.Log Then
                        x1 = CType(AxisSecondaryDataRect.X + (xMath.ALog10(MySecondaryAxisData.AxisValue) - xMath.ALog10(MyCurrentValue)) / (xMath.ALog10(MyMaxValue) - xMath.ALog10(MyCurrentValue)) * AxisSecondaryDataRect.Width, Int32)
                    End If
                    g.DrawLine(MyPen, x1, y1, x1, y2)
                    Using MyBrush As New System.Drawing.SolidBrush(Axis.SecondaryAxis.AxisScaleTextColor)
                        g.DrawString(MySecondaryAxisData.TextValue, Axis.SecondaryAxis.AxisScaleFont, MyBrush, x1, AxisSecondaryDataRect.Y, MyString)
                    End Using
                End If
            Next j
            MyPen.Dispose()
        Else
            MyString.Alignment = StringAlignment.Near
            x1 = AxisSecondaryDataRect.X
            ' On the Y axis the ticks point right from the left edge, and the text is left-aligned
            ' half a space past the tick end, centred vertically on it.
            x2 = x1 + Axis.SecondaryAxis.TicLength
            MyPen = New System.Drawing.Pen(Axis.SecondaryAxis.AxisScaleTextColor)
            For j = 0 To Axis.SecondaryAxis.AxisData.Count - 1
                MySecondaryAxisData = CType(Axis.SecondaryAxis.AxisData.Item(j), cGraphSecondaryAxisData)
                If CDbl(MySecondaryAxisData.AxisValue) >= CDbl(MyCurrentValue) - Slop And CDbl(MySecondaryAxisData.AxisValue) <= CDbl(MyMaxValue) + Slop Then
                    If Axis.AxisType = cGraphAxis.eAxisType.Linear Then
                        y1 = CType(AxisSecondaryDataRect.Y + AxisSecondaryDataRect.Height - (MySecondaryAxisData.AxisValue - MyCurrentValue) / (MyMaxValue - MyCurrentValue) * AxisSecondaryDataRect.Height, Int32)
                    ElseIf Axis.AxisType = cGraphAxis.eAxisType.Log Then
                        y1 = CType(AxisSecondaryDataRect.Y + AxisSecondaryDataRect.Height - (xMath.ALog10(MySecondaryAxisData.AxisValue) - xMath.ALog10(MyCurrentValue)) / (xMath.ALog10(MyMaxValue) - xMath.ALog10(MyCurrentValue)) * AxisSecondaryDataRect.Height, Int32)
                    End If
                    g.DrawLine(MyPen, x1, y1, x2, y1)
                    MySize = g.MeasureString(MySecondaryAxisData.TextValue, Axis.SecondaryAxis.AxisScaleFont)
                    Using MyBrush As New System.Drawing.SolidBrush(Axis.SecondaryAxis.AxisScaleTextColor)
                        g.DrawString(MySecondaryAxisData.TextValue, Axis.SecondaryAxis.AxisScaleFont, MyBrush, CInt(x2 + m_SpacePixels / 2), CInt(y1 - MySize.Height / 2), MyString)
                    End Using
                End If
            Next j
            MyPen.Dispose()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Outlines Rect with the border's pen when the border is visible. Rect is passed ByVal, so the
    ''' inset below changes only the local copy.
    ''' </summary>
    Private Function DrawBorder(ByVal g As System.Drawing.Graphics, ByVal Border As cGraphBorder, ByVal Rect As System.Drawing.Rectangle) As Boolean
        Dim MyBorder As cGraphBorder
        Dim MyWidth As Int32

        MyBorder = Border
        With MyBorder

            If .Visible = True Then
                ' A pen is centred on the rectangle's edge. For the full control rectangle, the
                ' rectangle is pulled in so the whole line width stays visible.
                If Rect.Equals(Me.m_SavedFullRectangle) Then
                    ' The inset is the ceiling of half of (LineWidth - 1). A width of 4 gives 1.5,
                    ' rounded up to 2, which moves each side in by 2 pixels. A width of 1 gives no
                    ' inset.
                    MyWidth = CType(-Int((0 - (.LineWidth - 1)) / 2), Integer)
                    Rect.X = Rect.X + MyWidth
                    Rect.Y = Rect.Y + MyWidth
                    Rect.Width = Rect.Width - 2 * MyWidth
                    Rect.Height = Rect.Height - 2 * MyWidth
                End If
                ' The pen is created from the border's colour and width, and the Using block
                ' disposes it once the rectangle is drawn.
                Using MyPen As New System.Drawing.Pen(.LineColor, .LineWidth)
                    g.DrawRectangle(MyPen, Rect)
                End Using
            End If
        End With


    End Function

#End Region

End Class
