' Turns plot data values into pixel positions and readout text for the graph's mouse display, and
' finds which plot function point or segment lies near a mouse position. GetSecondaryCoordinates
' turns x and y into text from the entries of each visible secondary axis. GetCoordinatesLabel
' combines the primary values, that secondary text, plot function and point information and, for
' line snapping, a before/after run of points into one label. SetMousePixelsFromCoordinates,
' DoSnap and DoSnapForRightClick all read the saved plot rectangle and the saved axis extents
' (m_SavedStartX, m_SavedEndX, m_SavedStartY, m_SavedEndY), so their results only mean something
' while those fields describe the current plot area. On a log axis those extents are held as
' base-10 exponents, which is why one routine applies Log10 to its inputs and the two snap
' routines raise the extents back with Pow(10, ...).
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class cGraph
    Inherits cModelBase

#Region " Type definitions "

    'Following is used to convert between full values and pixels

#End Region

#Region " Public Interfaces for VBA call "

    ''' <summary>
    ''' For the X axis and then the Y axis, maps a value onto that axis' secondary entries. The
    ''' result is the text of an entry within MouseTolerance of the value, "&lt; first" or "&gt;
    ''' last" when the value lies beyond the ends by more than the tolerance, or "Between a and b"
    ''' when it falls in a gap. It returns True on every path, and an output stays empty when its
    ''' secondary axis is hidden or has no entries.
    ''' </summary>
    Function GetSecondaryCoordinates(ByVal x As Double, ByVal y As Double, ByRef SecondaryX As String, ByRef SecondaryY As String) As Boolean
        ' Cleared first so that a hidden or empty secondary axis leaves its output empty, which
        ' GetCoordinatesLabel reads as having no secondary text.
        SecondaryX = ""
        SecondaryY = ""

        ' Pass 1 pairs x with the X axis' secondary axis, and pass 2 pairs y with the Y axis'
        ' secondary axis.
        For i As Integer = 1 To 2
            Dim MyAxis As cGraphSecondaryAxis
            Dim Value As Double

            If i = 1 Then
                MyAxis = Me.m_XAxis.SecondaryAxis
                Value = x
            Else
                MyAxis = Me.m_YAxis.SecondaryAxis
                Value = y
            End If


            'Get Coordinate
            Dim Coord() As Double

            'Get tolerance for finding the correct item
            Dim MyTolerance As Double
            ' The tolerance is compared directly against AxisValue differences, so it is in the
            ' same units as the axis values, not pixels.
            MyTolerance = MyAxis.MouseTolerance

            With MyAxis
                If .Visible AndAlso .AxisData.Count > 0 Then
                    ' SortingArray holds the values and SecondarySortingArray holds their original
                    ' indices. Array.Sort with a keys array and an items array reorders the
                    ' indices together with the values, so the entries can be read in ascending
                    ' order without reordering AxisData itself.
                    Dim SortingArray(.AxisData.Count - 1) As Double
                    Dim SecondarySortingArray(.AxisData.Count - 1) As Integer
                    For j As Integer = 0 To .AxisData.Count - 1
                        SortingArray(j) = .AxisData(j).AxisValue
                        SecondarySortingArray(j) = j
                    Next
                    Array.Sort(SortingArray, SecondarySortingArray)

                    ' Coord and strCoord hold values and texts in ascending value order. For
                    ' example, AxisData values 30, 10, 20 with texts C, A, B sort to indices 1, 2,
                    ' 0, giving Coord 10, 20, 30 and strCoord A, B, C.
                    ReDim Coord(.AxisData.Count - 1)
                    Dim strCoord(.AxisData.Count - 1) As String

                    For j As Integer = 0 To .AxisData.Count - 1
                        Coord(j) = .AxisData(SecondarySortingArray(j)).AxisValue
                        strCoord(j) = .AxisData(SecondarySortingArray(j)).TextValue
                    Next

                    'Initialize the string variable
                    Dim strClosestText As String = ""

                    ' Traced with Coord 10, 20, 30, texts A, B, C and tolerance 1: value 8 gives
                    ' "< A", 31.5 gives "> C", and 20.5 gives "B". A value of 15 matches no window
                    ' and is handled by the gap search below.
                    If Value < Coord(0) - MyTolerance Then
                        strClosestText = "<" & VB.Space(1) & CStr(strCoord(0))

                    ElseIf Value > Coord(.AxisData.Count - 1) + MyTolerance Then
                        strClosestText = ">" & VB.Space(1) & CStr(strCoord(.AxisData.Count - 1))

                    Else
                        ' When tolerance windows overlap, the first entry in ascending order wins.
                        For j As Integer = 0 To .AxisData.Count - 1
                            If Value >= Coord(j) - MyTolerance AndAlso Value <= Coord(j) + MyTolerance Then
                                strClosestText = strCoord(j)
                                Exit For
                            End If
                        Next
                    End If

                    ' Reached when the value lies within the range but outside every tolerance
                    ' window. The gap test uses strict comparisons, so 15 between 10 and 20 yields
                    ' "Between A and B".
                    If strClosestText = "" Then
                        For j As Integer = 0 To .AxisData.Count - 2
                            If Value > Coord(j) AndAlso Value < Coord(j + 1) Then
                                strClosestText = "Between" & VB.Space(1) & CStr(strCoord(j)) & VB.Space(1) & "and" & VB.Space(1) & CStr(strCoord(j + 1))
                                Exit For
                            End If
                        Next
                    End If

                    'Getting an X coordinate or a Y coordinate ?
                    If i = 1 Then
                        SecondaryX = strClosestText
                    Else
                        SecondaryY = strClosestText
                    End If

                End If
            End With
        Next

        'Returns successfull
        Return True

    End Function
    ''' <summary>
    ''' Builds a label of the form "prefix x, y" followed by optional parts. The prefix comes from
    ''' MyType. The parenthesised secondary text and the bracketed plot function and point
    ''' information depend on the text extent. A braces part with the run of equal points around the
    ''' snapped point is added only for snapped labels under line snapping.
    ''' </summary>
    Public Function GetCoordinatesLabel(ByVal MyType As eCoordinatesLabelType, ByVal x As Double, ByVal y As Double, ByVal SecondaryX As String, ByVal SecondaryY As String, Optional ByVal PFNumber As Integer = -1, Optional ByVal PFPoint As Integer = -1) As String
        Dim MyAxis As cGraphAxis
        Dim CoordString, strSecondary As String

        ' The text extent decides which optional parts are appended. Max and Min labels use
        ' m_MaxMinLabelTextExtent, and the other two label types use m_CoordinatesLabelTextExtent.
        Dim MyTextExtent As eCoordinatesLabelTextExtent

        'Note: this var has the string for the x and why coordinates of the vertex
        Dim VertexString As String = ""
        CoordString = ""

        ' A NotSnapped label gets no prefix, while Snapped, Max and Min labels start with "Snapped
        ' to ", "MAX: " or "MIN: ".
        If MyType = eCoordinatesLabelType.NotSnapped Then 'The most common type
            MyTextExtent = m_CoordinatesLabelTextExtent
        ElseIf MyType = eCoordinatesLabelType.Snapped Then
            MyTextExtent = m_CoordinatesLabelTextExtent
            CoordString = CoordString & "Snapped to" & VB.Space(1)
        ElseIf MyType = eCoordinatesLabelType.Max Then
            MyTextExtent = m_MaxMinLabelTextExtent
            CoordString = CoordString & "MAX:" & VB.Space(1)
        ElseIf MyType = eCoordinatesLabelType.Min Then
            MyTextExtent = m_MaxMinLabelTextExtent
            CoordString = CoordString & "MIN:" & VB.Space(1)
        End If

        ' Becomes True only when some axis has secondary text that does not replace its primary
        ' value. It gates the parenthesised part added later.
        Dim SecondaryExists As Boolean = False
        For i As Integer = 1 To 2
            Dim Value As Double

            If i = 1 Then
                MyAxis = Me.XAxis
                strSecondary = SecondaryX
                Value = x
            Else
                MyAxis = Me.YAxis
                strSecondary = SecondaryY
                Value = y
            End If

            Dim SecondaryString As String


            With MyAxis
                ' The secondary text stands in for the number only when the axis' secondary axis
                ' replaces the primary axis and GetSecondaryCoordinates produced text for it.
                ' Otherwise the primary value is formatted below.
                If .SecondaryAxis.ReplacesPrimaryAxis And Not strSecondary = "" Then
                    SecondaryString = strSecondary
                Else
                    ' The primary value is formatted by cDisplayUnit using the axis'
                    ' UnitsTypeForLabels.
                    SecondaryString = cDisplayUnit.GetDisplayValueWithNoConversion(Value, .UnitsTypeForLabels)
                    If Not VertexString = "" Then
                        SecondaryString = SecondaryString & VB.Space(1) & VertexString
                    End If
                    If Not .SecondaryAxis.ReplacesPrimaryAxis And Not strSecondary = "" Then
                        SecondaryExists = True
                    End If
                End If

                CoordString = CoordString & SecondaryString

                ' The separator is added only after the x part, so the result reads "x, y" with no
                ' trailing comma.
                If i = 1 Then
                    CoordString = CoordString & "," & VB.Space(1)
                End If
            End With
        Next

        'Add info
        Select Case MyTextExtent
            ' If the formatted values are 2 and 5, SecondaryX is "Between A and B", SecondaryY is
            ' empty and neither replaces the primary value, the label becomes "2, 5   (Between A
            ' and B)". Once SecondaryExists is set, both non-empty secondary texts are listed,
            ' including one that already replaced its primary value.
            Case eCoordinatesLabelTextExtent.PrimaryAndSecondary, eCoordinatesLabelTextExtent.PrimaryAndSecondaryAndPointInfo
                If SecondaryExists Then
                    CoordString = CoordString & Space(3) & "("
                    If Not SecondaryX = "" Then
                        CoordString = CoordString & SecondaryX
                    End If
                    If Not SecondaryY = "" Then
                        If Not SecondaryX = "" Then
                            CoordString = CoordString & "," & VB.Space(1)
                        End If
                        CoordString = CoordString & SecondaryY
                    End If
                    CoordString = CoordString & ")"
                End If
            Case Else
                'Nothing here
        End Select


        'Add point information
        Select Case MyTextExtent
            Case eCoordinatesLabelTextExtent.PrimaryAndPointInfo, eCoordinatesLabelTextExtent.PrimaryAndSecondaryAndPointInfo
                ' A negative PFNumber, which is the default, means no plot function is named.
                ' Otherwise PFNumber is used directly as an index into m_PlotFunction. A blank or
                ' whitespace-only legend falls back to a generic name, giving for example "[Plot
                ' Function 2, Point 7]".
                If PFNumber >= 0 Then
                    CoordString = CoordString & Space(3) & "["
                    If Not Trim(m_PlotFunction.Item(PFNumber).LegendText) = "" Then
                        CoordString = CoordString & m_PlotFunction.Item(PFNumber).LegendText
                    Else
                        CoordString = CoordString & "Plot Function" & VB.Space(1) & PFNumber
                    End If
                    If PFPoint >= 0 Then
                        CoordString = CoordString & ", " & "Point" & VB.Space(1) & PFPoint
                    End If
                    CoordString = CoordString & "]"
                End If
            Case Else
                'Nothing here
        End Select

        'Add the line segment to coordinate string
        If MyType = eCoordinatesLabelType.Snapped And PFNumber >= 0 And PFPoint >= 0 Then
            ' First and Last both start at the snapped point, so when no neighbour matches they
            ' stay equal and nothing is appended.
            If Me.m_SnapType = eSnapType.ToPlotFunctionLine Then
                Dim First, Last As Integer
                First = PFPoint
                Last = PFPoint

                Select Case m_SnapToFunctionLineDirection
                    Case eSnapToFunctionLineDirection.Horizontal

                        ' The search is skipped when the Y axis' secondary axis replaces its
                        ' primary axis. The match limit s is 1e-10 of the saved Y span, so for a
                        ' span of 0 to 100 it is 1e-8 and only practically equal Y values join the
                        ' run.
                        If Not Me.m_YAxis.SecondaryAxis.ReplacesPrimaryAxis Then
                            'Get adjacent points to add to label
                            Dim s As Double = (Math.Abs(Me.m_SavedEndY - Me.m_SavedStartY) * 10 ^ -10)
                            'backwards as well as forwards
                            For j As Integer = PFPoint - 1 To 0 Step -1
                                ' Walks backwards and stops at the first point whose Y differs by
                                ' more than s, so the run stays contiguous.
                                If Math.Abs(Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(PFPoint).Y - Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(j).Y) <= s Then
                                    First = j
                                Else
                                    Exit For
                                End If
                            Next
                            ' Walks forwards with the same rule, stopping at the first differing
                            ' point or at the end of the point list.
                            For j As Integer = PFPoint + 1 To Me.m_PlotFunction.Item(PFNumber).PlotPoints.Count - 1
                                If Math.Abs(Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(PFPoint).Y - Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(j).Y) <= s Then
                                    Last = j
                                Else
                                    Exit For
                                End If
                            Next
                        End If
                    Case eSnapToFunctionLineDirection.Vertical

                        ' Mirrors the horizontal case using X values, the saved X span and the X
                        ' axis' secondary setting.
                        If Not Me.m_XAxis.SecondaryAxis.ReplacesPrimaryAxis Then
                            'Get adjacent points to add to label
                            Dim s As Double = (Math.Abs(Me.m_SavedEndX - Me.m_SavedStartX) * 10 ^ -10)
                            'backwards as well as forwards
                            For j As Integer = PFPoint - 1 To 0 Step -1
                                If Math.Abs(Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(PFPoint).X - Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(j).X) <= s Then
                                    First = j
                                Else
                                    Exit For
                                End If
                            Next
                            For j As Integer = PFPoint + 1 To Me.m_PlotFunction.Item(PFNumber).PlotPoints.Count - 1
                                If Math.Abs(Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(PFPoint).X - Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(j).X) <= s Then
                                    Last = j
                                Else
                                    Exit For
                                End If
                            Next
                        End If
                End Select

                ' For point Y values 3, 5, 5, 5, 2 with snapped point 2 under horizontal snapping,
                ' the walks give First 1 and Last 3. The label then gets "{Before: x1, 5    After:
                ' x3, 5}", where x1 and x3 are those points' X values, and every value is
                ' multiplied by the function's scale factors before formatting.
                If First <> Last Then
                    Dim strLine As String = ""
                    strLine = Space(3) & "{Before:" & VB.Space(1)
                    strLine = strLine & cDisplayUnit.GetDisplayValueWithNoConversion(Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(First).X * Me.m_PlotFunction.Item(PFNumber).ScaleFactorX, Me.m_YAxis.UnitsTypeForLabels)
                    strLine = strLine & "," & VB.Space(1)
                    strLine = strLine & cDisplayUnit.GetDisplayValueWithNoConversion(Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(First).Y * Me.m_PlotFunction.Item(PFNumber).ScaleFactorY, Me.m_YAxis.UnitsTypeForLabels)
                    strLine = strLine & Space(4) & "After:" & VB.Space(1)
                    strLine = strLine & cDisplayUnit.GetDisplayValueWithNoConversion(Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(Last).X * Me.m_PlotFunction.Item(PFNumber).ScaleFactorX, Me.m_YAxis.UnitsTypeForLabels)
                    strLine = strLine & "," & VB.Space(1)
                    strLine = strLine & cDisplayUnit.GetDisplayValueWithNoConversion(Me.m_PlotFunction.Item(PFNumber).PlotPoints.Item(Last).Y * Me.m_PlotFunction.Item(PFNumber).ScaleFactorY, Me.m_YAxis.UnitsTypeForLabels)
                    strLine = strLine & "}"

                    CoordString = CoordString & strLine
                End If
            End If
        End If

        GetCoordinatesLabel = CoordString

    End Function
    ''' <summary>
    ''' Converts a data coordinate to pixel coordinates inside the saved plot rectangle. On a log
    ''' axis the value is first replaced by its Log10, because the saved extents for that axis are
    ''' exponents. It returns False when a log axis receives zero, and the outputs are still written
    ''' in that case.
    ''' </summary>
    Public Function SetMousePixelsFromCoordinates(ByVal x As Double, ByVal y As Double, ByRef MouseX As Double, ByRef MouseY As Double) As Boolean
        Dim GoodData As Boolean = True
        If Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
            If x = 0 Then
                GoodData = False
            Else
                'Note the conversion to log takes place below for eLogAxis type axes
                x = System.Math.Log10(x)
            End If
        End If
        ' Linear interpolation across the plot width: with rectangle X 50, width 400 and extents 0
        ' to 10, x = 2.5 gives 50 + 400 * 2.5 / 10 = 150.
        MouseX = m_SavedPlotRectangle.X + (m_SavedPlotRectangle.Width * (x - m_SavedStartX)) / (m_SavedEndX - m_SavedStartX)

        If Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
            If y = 0 Then
                GoodData = False
            Else
                'Note the conversion to log takes place below for eLogAxis type axes
                y = System.Math.Log10(y)
            End If
        End If
        ' Screen Y grows downward, so the value is measured down from the top edge. With rectangle
        ' Y 20, height 300 and extents 0 to 10, y = 10 gives 20 (the top edge) and y = 0 gives 20
        ' + 300 = 320 (the bottom edge).
        MouseY = m_SavedPlotRectangle.Y - (m_SavedPlotRectangle.Height * (y - m_SavedEndY)) / (m_SavedEndY - m_SavedStartY)

        'Return the results
        Return GoodData

    End Function


#End Region

#Region " Event handlers "

    Private Sub picBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_PicBox.Resize
        'Redraw the graph, background included, at the new size
        DrawNow(True)
    End Sub

#End Region

#Region " Private routines "

    '-------------------------------------------------
    '/// <summary>
    '/// Purpose: Snaps to the closest function point within tolerances
    '/// The picture box should be resposible for changing the shape of the mouse cursor
    '/// </summary>
    '/// <remarks>
    '/// Note: This routine returns the pixel location of the snapped point,
    '///       It is the responsibility of subsequent routines to convert this location to the
    '///       the SolutionDisplayUntis or to convert it to the values along the axes.
    '///
    '///       The basic method used to find the closest point (PFPoint) is to
    '///       convert all points to screen coordinates, then compare the
    '///       2 dimensional vectors (difference in x and y). Passing those
    '///       points that are outside the plot rectangle down converting to
    '///       screen from 1 dimensional vectors. Some pathological cases
    '///       might break this algorithm.
    '/// </remarks>
    Private Function DoSnap(ByVal x As Integer, ByVal y As Integer, ByRef SnapX As Integer, ByRef SnapY As Integer, ByRef PFNumber As Integer, ByRef PFPoint As Integer) As Boolean
        ' First and Last bound the range of plot function indices the search walks over.
        Dim First, Last As Integer
        Dim Dist As Double

        'Cap start y and end y because looping over all the PFs and PFPoints happens 
        'after this loop, but every time the routine is called
        Dim StartXVal, EndXVal, StartYVal, EndYVal As Double
        Dim TheX, TheY As Integer

        ' ProposedDist shrinks each time a candidate is accepted. Because the test below uses <=,
        ' a later point at the same distance replaces an earlier one.
        Dim MaxDist As Double = m_SnapTolerance
        Dim ProposedDist As Double = MaxDist

        Dim i As Integer
        Dim Snap As Boolean
        Dim p As cGraphPlotFunction
        Dim j As Integer

        Try
            ' The guards that follow return False before PFNumber and PFPoint are reset, so those
            ' outputs keep the caller's values when the position is outside the plot area or a
            ' drag or zoom is in progress.
            DoSnap = False

            'If not snapping, then return false
            'If not hitting the plot area then return false
            If Not Me.m_SavedPlotRectangle.Contains(x, y) Then
                Exit Function
            End If
            'No snapping when zooming or panning
            If Me.m_DoingAnnotationDrag Then
                Exit Function
            End If
            If Me.m_DoingZoom Then
                Exit Function
            End If
            PFNumber = -1
            PFPoint = -1

            ' Looped over each PF Point from 1..last in Step 1 below, 
            'so it sets First = 0... last = PF.count - 1 in each case
            Select Case Me.m_SnapType
                ' With snapping off the function returns False, and PFNumber and PFPoint are left
                ' at -1.
                Case eSnapType.None
                    Exit Function
                ' Point snapping searches every plot function.
                Case eSnapType.ToPoints
                    First = 0
                    Last = Me.PlotFunction.Count - 1
                ' Line snapping searches only m_SnapFunction, and only if it is a valid index of a
                ' function marked Alive. Otherwise the function returns False without searching.
                Case eSnapType.ToPlotFunctionLine
                    Snap = False
                    If Me.PlotFunction.Count > 0 Then
                        If Me.m_SnapFunction >= 0 And Me.m_SnapFunction <= Me.PlotFunction.Count - 1 Then
                            If Me.PlotFunction.Item(Me.m_SnapFunction).Alive Then Snap = True
                        End If
                        If Snap Then
                            First = Me.m_SnapFunction
                            Last = First
                            PFNumber = First
                        End If
                    End If
                    If Not Snap Then Exit Function
            End Select

            ' The saved extents on a log axis are exponents, so they are raised back to data
            ' values here. For example, saved extents 0 and 3 become 1 and 1000, and the log-axis
            ' pixel formulas below apply ALog10 to them again.
            StartXVal = m_SavedStartX
            EndXVal = m_SavedEndX
            If Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
                StartXVal = System.Math.Pow(10, StartXVal)
                EndXVal = System.Math.Pow(10, EndXVal)
            End If
            StartYVal = m_SavedStartY
            EndYVal = m_SavedEndY
            If Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
                StartYVal = System.Math.Pow(10, StartYVal)
                EndYVal = System.Math.Pow(10, EndYVal)
            End If

            'Step 1. Find the closest point to the proposed mouse position
            For i = First To Last
                p = Me.PlotFunction.Item(i)
                With p
                    ' Functions that are not alive, not visible or have no points are skipped.
                    If .Alive And .Visible Then
                        If .PlotPoints.Count > 0 Then
                            For j = 0 To .PlotPoints.Count - 1
                                ' The X pixel is computed for point snapping, for vertical line
                                ' snapping with LineAndPoints, and for horizontal LineAndPoints
                                ' snapping toward the mouse cursor. In other modes TheX keeps its
                                ' value from an earlier point.
                                Snap = False
                                If Me.m_SnapType = eSnapType.ToPoints Then
                                    Snap = True
                                End If
                                If Me.m_SnapType = eSnapType.ToPlotFunctionLine Then
                                    If Me.m_SnapToFunctionLineDirection = eSnapToFunctionLineDirection.Vertical Then
                                        If Me.m_SnapToFunctionLineType = eSnapToFunctionLineType.LineAndPoints Then
                                            Snap = True
                                        End If
                                    ElseIf Me.m_SnapToFunctionLineDirection = eSnapToFunctionLineDirection.Horizontal AndAlso Me.m_SnapToFunctionLineType = eSnapToFunctionLineType.LineAndPoints AndAlso Me.m_SnapToFunctionLinePointType = eSnapToFunctionLinePointType.ToMouseCursor Then
                                        Snap = True
                                    End If
                                End If

                                If Snap Then
                                    If Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Linear Then
                                        ' With rectangle X 50, width 400, extents 0 to 10 and a
                                        ' scaled point X of 2, TheX is 50 + 0.2 * 400 = 130.
                                        TheX = CInt((Me.m_SavedPlotRectangle.X) + (((.PlotPoints.Item(j).X * .ScaleFactorX) - StartXVal) / (EndXVal - StartXVal)) * Me.m_SavedPlotRectangle.Width)
                                    ElseIf Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
                                        ' On a log axis, points whose scaled X is zero or negative
                                        ' have no position and are skipped.
                                        If .PlotPoints.Item(j).X * .ScaleFactorX <= 0 Then
                                            Continue For
                                        End If
                                        TheX = CInt((Me.m_SavedPlotRectangle.X) + (xMath.ALog10(.PlotPoints.Item(j).X * .ScaleFactorX) - xMath.ALog10(StartXVal)) / (xMath.ALog10(EndXVal) - xMath.ALog10(StartXVal)) * Me.m_SavedPlotRectangle.Width)
                                    End If

                                    ' Points that land left or right of the plot rectangle are
                                    ' skipped, so an off-screen point is never a snap target.
                                    If TheX < Me.m_SavedPlotRectangle.X OrElse TheX > Me.m_SavedPlotRectangle.X + Me.m_SavedPlotRectangle.Width Then
                                        Continue For
                                    End If
                                End If
                                ' Applies the same selection to the Y pixel with the directions
                                ' swapped: it is computed for point snapping, horizontal
                                ' LineAndPoints snapping, and vertical LineAndPoints snapping
                                ' toward the mouse cursor.
                                Snap = False
                                If Me.m_SnapType = eSnapType.ToPoints Then
                                    Snap = True
                                End If
                                If Me.m_SnapType = eSnapType.ToPlotFunctionLine Then
                                    If Me.m_SnapToFunctionLineDirection = eSnapToFunctionLineDirection.Horizontal Then
                                        If Me.m_SnapToFunctionLineType = eSnapToFunctionLineType.LineAndPoints Then
                                            Snap = True
                                        End If
                                    ElseIf Me.m_SnapToFunctionLineDirection = eSnapToFunctionLineDirection.Vertical AndAlso Me.m_SnapToFunctionLineType = eSnapToFunctionLineType.LineAndPoints AndAlso Me.m_SnapToFunctionLinePointType = eSnapToFunctionLinePointType.ToMouseCursor Then
                                        Snap = True
                                    End If
                                End If
                                If Snap Then
                                    If Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Linear Then
                                        ' The Y pixel is measured up from the bottom edge. With
                                        ' rectangle Y 20, height 300 and extents 0 to 10, a scaled
                                        ' Y of 10 gives 320 - 300 = 20, the top edge.
                                        TheY = CInt((Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height) - (((.PlotPoints.Item(j).Y * .ScaleFactorY) - StartYVal) / (EndYVal - StartYVal)) * Me.m_SavedPlotRectangle.Height)
                                    ElseIf Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
                                        If .PlotPoints.Item(j).Y * .ScaleFactorY <= 0 Then
                                            Continue For
                                        End If
                                        TheY = CInt((Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height) - ((xMath.ALog10(.PlotPoints.Item(j).Y * .ScaleFactorY) - xMath.ALog10(StartYVal)) / (xMath.ALog10(EndYVal) - xMath.ALog10(StartYVal)) * Me.m_SavedPlotRectangle.Height))
                                    End If

                                    ' Points above or below the plot rectangle are skipped.
                                    If TheY > Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height OrElse TheY < Me.m_SavedPlotRectangle.Y Then
                                        Continue For
                                    End If
                                End If

                                ' Point snapping, and LineAndPoints toward the mouse cursor, use
                                ' straight-line pixel distance. The crosshair and line-only modes
                                ' measure only along the snapping direction, so horizontal
                                ' snapping compares Y pixels and vertical snapping compares X
                                ' pixels.
                                Select Case Me.m_SnapType
                                    Case eSnapType.None
                                        'Nothing
                                    Case eSnapType.ToPoints
                                        Dist = System.Math.Sqrt(((TheX - x) ^ 2) + ((TheY - y) ^ 2))
                                    Case eSnapType.ToPlotFunctionLine
                                        Select Case Me.m_SnapToFunctionLineType
                                            Case eSnapToFunctionLineType.LineOnly
                                                Select Case Me.m_SnapToFunctionLineDirection
                                                    Case eSnapToFunctionLineDirection.Horizontal
                                                        Dist = System.Math.Abs(TheY - y)
                                                    Case eSnapToFunctionLineDirection.Vertical
                                                        Dist = System.Math.Abs(TheX - x)
                                                    Case Else
                                                        'Nothing
                                                End Select
                                            Case eSnapToFunctionLineType.LineAndPoints
                                                Select Case Me.m_SnapToFunctionLinePointType
                                                    Case eSnapToFunctionLinePointType.ToMouseCrosshair
                                                        Select Case Me.m_SnapToFunctionLineDirection
                                                            Case eSnapToFunctionLineDirection.Horizontal
                                                                Dist = System.Math.Abs(TheY - y)
                                                            Case eSnapToFunctionLineDirection.Vertical
                                                                Dist = System.Math.Abs(TheX - x)
                                                            Case Else
                                                                'Nothing
                                                        End Select
                                                    Case eSnapToFunctionLinePointType.ToMouseCursor
                                                        Dist = System.Math.Sqrt(((TheX - x) ^ 2) + ((TheY - y) ^ 2))
                                                End Select
                                            Case Else
                                                'Nothing
                                        End Select
                                End Select

                                ' The first candidate must be within m_SnapTolerance pixels, and
                                ' each later one must be at least as close as the best so far.
                                If Dist <= ProposedDist Then
                                    DoSnap = True
                                    ProposedDist = Dist
                                    PFNumber = i
                                    PFPoint = j
                                    ' Point snapping moves both coordinates, while line snapping
                                    ' writes only the coordinate along its direction. The other
                                    ' output keeps whatever the caller passed in.
                                    Select Case Me.m_SnapType
                                        Case eSnapType.None
                                            'nothing
                                        Case eSnapType.ToPoints
                                            SnapX = TheX
                                            SnapY = TheY
                                        Case eSnapType.ToPlotFunctionLine
                                            Select Case Me.m_SnapToFunctionLineDirection
                                                Case eSnapToFunctionLineDirection.Horizontal
                                                    SnapY = TheY
                                                Case eSnapToFunctionLineDirection.Vertical
                                                    SnapX = TheX
                                                Case Else
                                                    'nothing
                                            End Select
                                    End Select
                                End If
                            Next j
                        End If
                    End If
                End With
            Next i

            'Return the results
            Return DoSnap

        Catch ex As Exception
            ' Any exception makes the result False, although outputs written before the failure
            ' keep their values.
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Finds the plot function whose drawn polyline passes nearest the click, testing each segment
    ''' between consecutive points in pixel space, and returns only the function index.
    ''' xMath.PointonLineXYWithTol gives the position Lambda along a segment. The distance from the
    ''' click to that spot decides the winner, and because the comparison is strict, the earlier
    ''' function keeps a tie.
    ''' </summary>
    Private Function DoSnapForRightClick(ByVal x As Integer, ByVal y As Integer, ByRef PFNumber As Integer) As Boolean
        Dim Y2, Y1, X2, X1, Lambda, DX, DY, Dist As Double

        'Cap start y and end y because looping over all the PFs and PFPoints happens 
        'after this loop, but every time the routine is called
        Dim StartXVal, EndXVal, StartYVal, EndYVal As Double

        Dim SnapTol As Double = m_SnapTolerance
        ' A hit must both pass PointonLineXYWithTol with m_SnapTolerance and lie under twice that
        ' tolerance from the click.
        Dim ProposedDist As Double = 2 * SnapTol

        Dim i, j As Integer
        Dim p As cGraphPlotFunction

        Try
            DoSnapForRightClick = False

            'If not snapping, then return false
            'If not hitting the plot area then return false
            If Not Me.m_SavedPlotRectangle.Contains(x, y) Then
                Exit Function
            End If
            'No snapping when zooming or panning
            If Me.m_DoingAnnotationDrag Then
                Exit Function
            End If
            If Me.m_DoingZoom Then
                Exit Function
            End If
            ' Reset only after the guards, so an early exit leaves the caller's PFNumber
            ' untouched.
            PFNumber = -1

            ' Log-axis extents are turned back into data values, as in DoSnap.
            StartXVal = m_SavedStartX
            EndXVal = m_SavedEndX
            If Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
                StartXVal = System.Math.Pow(10, StartXVal)
                EndXVal = System.Math.Pow(10, EndXVal)
            End If
            StartYVal = m_SavedStartY
            EndYVal = m_SavedEndY
            If Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
                StartYVal = System.Math.Pow(10, StartYVal)
                EndYVal = System.Math.Pow(10, EndYVal)
            End If

            For i = 0 To Me.PlotFunction.Count - 1
                p = Me.PlotFunction.Item(i)
                With p
                    If .Alive And .Visible Then
                        If .PlotPoints.Count > 0 Then
                            ' Each pass handles the segment from point j - 1 to point j, so a
                            ' function with a single point has no segments to test.
                            For j = 1 To .PlotPoints.Count - 1       'Look at pairs of points only.  Starts 1... last

                                ' Only the first segment converts its start point. Later segments
                                ' reuse the previous end point, so each point is converted once.
                                If j = 1 Then                   'first point, set point 1 on the point selected -1
                                    If Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Linear Then
                                        X1 = CInt((Me.m_SavedPlotRectangle.X) + (((.PlotPoints.Item(j - 1).X * .ScaleFactorX) - StartXVal) / (EndXVal - StartXVal)) * Me.m_SavedPlotRectangle.Width)
                                    ElseIf Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
                                        If .PlotPoints.Item(j - 1).X * .ScaleFactorX <= 0 Then
                                            'can't convert to log, skip functions locally negative or zero
                                            Continue For
                                        End If
                                        X1 = CInt((Me.m_SavedPlotRectangle.X) + (xMath.ALog10(.PlotPoints.Item(j - 1).X * .ScaleFactorX) - xMath.ALog10(StartXVal)) / (xMath.ALog10(EndXVal) - xMath.ALog10(StartXVal)) * Me.m_SavedPlotRectangle.Width)
                                    End If
                                Else
                                    ' The end pixel of the previous segment becomes the start of
                                    ' this one.
                                    X1 = X2        'and for subsequent points, set point 1 on the x2 from the last iteration
                                End If
                                If Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Linear Then
                                    X2 = CInt((Me.m_SavedPlotRectangle.X) + (((.PlotPoints.Item(j).X * .ScaleFactorX) - StartXVal) / (EndXVal - StartXVal)) * Me.m_SavedPlotRectangle.Width)
                                ElseIf Me.m_XAxis.AxisType = cGraphAxis.eAxisType.Log Then
                                    If .PlotPoints.Item(j).X * .ScaleFactorX <= 0 Then
                                        'can't convert to log, skip functions locally negative or zero
                                        Continue For
                                    End If
                                    X2 = CInt((Me.m_SavedPlotRectangle.X) + (xMath.ALog10(.PlotPoints.Item(j).X * .ScaleFactorX) - xMath.ALog10(StartXVal)) / (xMath.ALog10(EndXVal) - xMath.ALog10(StartXVal)) * Me.m_SavedPlotRectangle.Width)
                                End If

                                ' The Y start pixel follows the same rule as X: it is converted on
                                ' the first segment and carried over afterwards.
                                If j = 1 Then
                                    If Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Linear Then
                                        Y1 = CInt((Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height) - (((.PlotPoints.Item(j - 1).Y * .ScaleFactorY) - StartYVal) / (EndYVal - StartYVal)) * Me.m_SavedPlotRectangle.Height)
                                    ElseIf Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
                                        If .PlotPoints.Item(j - 1).Y * .ScaleFactorY <= 0 Then
                                            'can't convert to log, skip functions locally negative or zero
                                            Continue For
                                        End If
                                        Y1 = CInt((Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height) - ((xMath.ALog10(.PlotPoints.Item(j - 1).Y * .ScaleFactorY) - xMath.ALog10(StartYVal)) / (xMath.ALog10(EndYVal) - xMath.ALog10(StartYVal)) * Me.m_SavedPlotRectangle.Height))
                                    End If
                                Else
                                    Y1 = Y2
                                End If
                                If Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Linear Then
                                    Y2 = CInt((Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height) - (((.PlotPoints.Item(j).Y * .ScaleFactorY) - StartYVal) / (EndYVal - StartYVal)) * Me.m_SavedPlotRectangle.Height)
                                ElseIf Me.m_YAxis.AxisType = cGraphAxis.eAxisType.Log Then
                                    If .PlotPoints.Item(j).Y * .ScaleFactorY <= 0 Then
                                        'can't convert to log, skip functions locally negative or zero
                                        Continue For
                                    End If
                                    Y2 = CInt((Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height) - ((xMath.ALog10(.PlotPoints.Item(j).Y * .ScaleFactorY) - xMath.ALog10(StartYVal)) / (xMath.ALog10(EndYVal) - xMath.ALog10(StartYVal)) * Me.m_SavedPlotRectangle.Height))
                                End If

                                ' A segment is dropped only when both of its ends lie beyond the
                                ' same edge, tested once both ends are converted, since the next
                                ' segment starts from this one's X2 and Y2. A segment that crosses
                                ' the plot rectangle with both ends outside it is still tested.
                                If X1 < Me.m_SavedPlotRectangle.X And X2 < Me.m_SavedPlotRectangle.X Then
                                    Continue For
                                End If
                                If X1 > Me.m_SavedPlotRectangle.X + Me.m_SavedPlotRectangle.Width And X2 > Me.m_SavedPlotRectangle.X + Me.m_SavedPlotRectangle.Width Then
                                    Continue For
                                End If

                                If Y1 < Me.m_SavedPlotRectangle.Y And Y2 < Me.m_SavedPlotRectangle.Y Then
                                    Continue For
                                End If
                                If Y1 > Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height And Y2 > Me.m_SavedPlotRectangle.Y + Me.m_SavedPlotRectangle.Height Then
                                    Continue For
                                End If

                                ' Lambda is returned by the call and places the tested spot
                                ' between the segment's two ends.
                                If xMath.PointonLineXYWithTol(x, y, X1, Y1, X2, Y2, SnapTol, Lambda) Then
                                    'Lambda is  where the point lies in the line, between 0 and 1

                                    'Location of the point along the line
                                    DX = X1 + Lambda * (X2 - X1)
                                    ' With ends (100, 200) and (200, 200) and Lambda 0.25, the
                                    ' spot is (125, 200), so a click at (125, 203) gives Dist 3.
                                    DY = Y1 + Lambda * (Y2 - Y1)

                                    'Get distance between
                                    Dist = System.Math.Sqrt((DX - x) ^ 2 + (DY - y) ^ 2)
                                    ' The strict comparison keeps the first function found when
                                    ' two segments are equally close.
                                    If Dist < ProposedDist Then
                                        DoSnapForRightClick = True
                                        ProposedDist = Dist
                                        PFNumber = i
                                    End If
                                End If

                            Next j
                        End If
                    End If
                End With
            Next i

        Catch ex As Exception
            ' Any exception reports no hit, although PFNumber may already hold an earlier
            ' candidate.
            DoSnapForRightClick = False
        End Try

    End Function

#End Region

End Class
