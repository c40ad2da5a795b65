Imports System.Windows.Media.Media3D

''' <summary>
''' Element used to contain a 3D line segment
''' </summary>
''' <remarks>The element is defined from an existing line with start and end</remarks>
Friend Structure ZENLELIXLineSeg
    ''' <summary>
    ''' EndPoint, PointFromX, PointFromRatio and LocalRatio all rely on mLength. A zero mLength
    ''' makes LocalRatio return infinity or NaN instead of throwing.
    ''' </summary>
    Private mLine As ZenleLixLine3D
    Public mLength As Double

    Sub New(ByVal p1 As Point3D, ByVal p2 As Point3D)
        mLine = New ZenleLixLine3D(p1, p2)
        mLength = (p2 - p1).Length
    End Sub

    Sub New(ByVal origin As Point3D, ByVal dir As Vector3D, ByVal length As Double)
        mLine = New ZenleLixLine3D(origin, dir)
        mLength = length
    End Sub
    ''' <summary>
    ''' Intersects the segment with another one. Returns True when the two meet, at a crossing
    ''' point or along a common stretch; pt is where they meet. doesIntersect is True only for a
    ''' common stretch longer than tol, given in overlap, which runs the way seg runs, from the end
    ''' nearer seg's origin.
    ''' </summary>
    Public Function IntersectWith(ByVal seg As ZENLELIXLineSeg, ByRef doesIntersect As Boolean, ByRef pt As Point3D, _
        ByRef overlap As ZENLELIXLineSeg, ByVal tol As Double) As Boolean
        doesIntersect = False
        If Not IsColinearWith(seg, tol) Then
            If Not mLine.IntersectWith(seg.mLine, pt, tol) Then Return False
            Return IsOn(pt, tol) AndAlso seg.IsOn(pt, tol)
        End If
        '- Both segments as ranges along seg
        Dim a As Double = seg.LocalX(Origin)
        Dim b As Double = seg.LocalX(EndPoint)
        Dim lo As Double = Math.Max(0, Math.Min(a, b))
        Dim hi As Double = Math.Min(seg.mLength, Math.Max(a, b))
        If hi < lo - tol Then Return False
        pt = seg.PointFromX(lo)
        If hi - lo <= tol Then Return True
        overlap = New ZENLELIXLineSeg(pt, seg.Axis, hi - lo)
        doesIntersect = True
        Return True
    End Function
    ''' <summary>
    ''' Function indicating whether the line segment is on a specified point
    ''' </summary>
    ''' <param name="pt">The point to check</param>
    ''' <param name="tol">The tolerance used for the check</param>
    ''' <returns>True if the point is on the specified point</returns>
    ''' <remarks></remarks>
    Public Function IsOn(ByVal pt As Point3D, ByVal tol As Double) As Boolean
        '- Checks if the point is at the extremity
        If IsAtExtremity(pt, tol) Then Return True
        '- Checks the perpendicularity
        If Not mLine.IsOn(pt, tol) Then Return False
        '- Now checks the coordinates
        Dim x As Double = mLine.LocalX(pt)
        ' The range test on local x has no tolerance. Points slightly past either end are
        ' accepted only through the extremity check above.
        Return x >= 0 AndAlso x <= mLength
    End Function
    ''' <summary>
    ''' Returns true if the point is at the origin of the segment
    ''' </summary>
    ''' <param name="pt">The point to check</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the point is at the segment's origin</returns>
    ''' <remarks></remarks>
    Public Function IsAtOrigin(ByVal pt As Point3D, ByVal tol As Double) As Boolean
        Return Point3DCompare.SharedCompare(pt, Origin, tol) = 0
    End Function
    ''' <summary>
    ''' Returns true if the point is at the end of the segment
    ''' </summary>
    ''' <param name="pt">The point to check</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the point is at the segment's end</returns>
    ''' <remarks></remarks>
    Public Function IsAtEnd(ByVal pt As Point3D, ByVal tol As Double) As Boolean
        Return Point3DCompare.SharedCompare(pt, EndPoint, tol) = 0
    End Function
    ''' <summary>
    ''' Returns true if the point is at one end of the segment
    ''' </summary>
    ''' <param name="pt">The point to check</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the point is at the segment's extremity</returns>
    ''' <remarks></remarks>
    Public Function IsAtExtremity(ByVal pt As Point3D, ByVal tol As Double) As Boolean
        Return IsAtOrigin(pt, tol) Or IsAtEnd(pt, tol)
    End Function
    ''' <summary>
    ''' Returns the local X coordinate of a point located in the reference plane
    ''' </summary>
    ''' <param name="pt">The origin point</param>
    ''' <returns>The local X coordinate</returns>
    ''' <remarks></remarks>
    Public Function LocalX(ByVal pt As Point3D) As Double
        Return mLine.LocalX(pt)
    End Function
    ''' <summary>
    ''' Returns the local X coordinate of a point located in the reference plane as
    ''' a ratio of the total length of the line segment
    ''' </summary>
    ''' <param name="pt">The origin point</param>
    ''' <returns>The local X coordinate</returns>
    ''' <remarks></remarks>
    Public Function LocalRatio(ByVal pt As Point3D) As Double
        ' Example: mLength 10 and a point 2.5 along the axis from the origin give a ratio of
        ' 0.25.
        Return LocalX(pt) / mLength
    End Function
    ''' <summary>
    ''' Returns the point given the local x ordinate along the line
    ''' </summary>
    ''' <param name="x">The local X coordinate to use</param>
    ''' <returns>The point</returns>
    ''' <remarks></remarks>
    Public Function PointFromX(ByVal x As Double) As Point3D
        ' The inverse of LocalX for points on the line. Negative x lies behind the origin.
        Return Me.Origin + x * Me.Axis
    End Function
    ''' <summary>
    ''' Returns the point given a local ratio along the line
    ''' </summary>
    ''' <param name="r">The local ratio to use</param>
    ''' <returns>The point</returns>
    ''' <remarks></remarks>
    Public Function PointFromRatio(ByVal r As Double) As Point3D
        ' Ratio 0 gives the origin and 1 the end point. Values outside 0..1 extrapolate along
        ' the line.
        Return Me.Origin + r * mLength * Me.Axis
    End Function
    ''' <summary>
    ''' Overloaded Function indicating whether the line segment
    ''' is colinear with another line segment
    ''' </summary>
    ''' <param name="otherSeg">The other line Segment</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the segments are on a common line</returns>
    ''' <remarks></remarks>
    Public Function IsColinearWith(ByVal otherSeg As ZENLELIXLineSeg, ByVal tol As Double) As Boolean
        ' Both ends of the other segment are tested against the infinite line, not against
        ' this segment's extent, so two separate segments on one line still count as colinear.
        If Not mLine.IsOn(otherSeg.Origin, tol) Then Return False
        If Not mLine.IsOn(otherSeg.EndPoint, tol) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Overloaded Function indicating whether the line segment
    ''' is parallel to another line segment
    ''' </summary>
    ''' <param name="otherSeg">The other line Segment</param>
    ''' <returns>True if the segments are parallel</returns>
    ''' <remarks></remarks>
    Public Function IsParallelTo(ByVal otherSeg As ZENLELIXLineSeg) As Boolean
        ' Opposite directions also count as parallel.
        Return mLine.IsParallelTo(otherSeg.mLine)
    End Function
    ''' <summary>
    ''' Overloaded Function indicating whether the line segment
    ''' is coplanar to another line segment
    ''' </summary>
    ''' <param name="otherSeg">The other line Segment</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the segments shared a common plane</returns>
    ''' <remarks></remarks>
    Public Function IsCoplanarWith(ByVal otherSeg As ZENLELIXLineSeg, ByVal tol As Double) As Boolean
        Return mLine.IsCoplanarWith(otherSeg.mLine, tol)
    End Function
    ''' <summary>
    ''' Returns the origin point
    ''' </summary>
    ''' <value></value>
    ''' <returns>The origin point</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Origin() As Point3D
        Get
            Return mLine.mOrigin
        End Get
    End Property
    ''' <summary>
    ''' Returns the end point
    ''' </summary>
    ''' <value></value>
    ''' <returns>The end point</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property EndPoint() As Point3D
        Get
            ' Recomputed on every access from mLength and the unit direction.
            Return mLine.mOrigin + mLength * mLine.mDirection
        End Get
    End Property
    ''' <summary>
    ''' Returns the axis of the line
    ''' </summary>
    ''' <value></value>
    ''' <returns>The line's axis</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Axis() As Vector3D
        Get
            Return mLine.mDirection
        End Get
    End Property
    ''' <summary>
    ''' Indicates whether the line is vertical
    ''' </summary>
    ''' <value></value>
    ''' <returns>True if the line segment is vertical</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsVertical() As Boolean
        Get
            ' Uses the merge tolerance on the horizontal part of the unit axis.
            Return Vector3DCompare.IsVertical(Axis, Vector3DCompare.mergeTolerance)
        End Get
    End Property
End Structure
