Imports System.Windows.Media.Media3D

''' <summary>
''' Element used to contain a 3D line
''' </summary>
''' <remarks>The element is defined by an origin point and a direction</remarks>
Friend Structure ZenleLixLine3D
    ''' <summary>
    ''' Both constructors normalize the direction, so dot products with it give distances along
    ''' the line. Pt1 and Pt2 must differ for a direction to exist.
    ''' </summary>
    Public mOrigin As Point3D
    Public mDirection As Vector3D

    Sub New(ByVal Pt1 As Point3D, ByVal Pt2 As Point3D)
        mOrigin = Pt1
        mDirection = Pt2 - mOrigin
        mDirection.Normalize()
    End Sub

    Sub New(ByVal pt1 As Point3D, ByVal d As Vector3D)
        mOrigin = pt1
        mDirection = d
        mDirection.Normalize()
    End Sub

    ''' <summary>
    ''' Returns the shortest distance of a point from a line
    ''' </summary>
    ''' <param name="pt">The origin point</param>
    ''' <returns>The shortest distance of a point from a line</returns>
    ''' <remarks></remarks>
    Public Function DistanceTo(ByVal pt As Point3D) As Double
        Dim u, c As Vector3D

        '- Gets the shortest vector from the line to the point
        u = pt - mOrigin
        ' Removing the projection on the unit direction leaves the perpendicular part.
        ' Example: origin (0,0,0), direction X, point (3,4,0): the dot product is 3, c is
        ' (0,4,0), and the distance is 4.
        Dim dotProd As Double = Vector3D.DotProduct(u, mDirection)
        c = u - dotProd * mDirection

        DistanceTo = c.Length
    End Function
    ''' <summary>
    ''' Returns the local X coordinate of a point located in the reference plane
    ''' </summary>
    ''' <param name="pt">The origin point</param>
    ''' <returns>The local X coordinate</returns>
    ''' <remarks></remarks>
    Public Function LocalX(ByVal pt As Point3D) As Double
        ' The result is signed and negative for points behind the origin.
        Return Vector3D.DotProduct((pt - mOrigin), mDirection)
    End Function
    ''' <summary>
    ''' Function indicating whether the line is on a specified point
    ''' </summary>
    ''' <param name="pt">The point to check</param>
    ''' <param name="tol">The tolerance used for th check</param>
    ''' <returns>True if the point is on the specified point</returns>
    ''' <remarks></remarks>
    Public Function IsOn(ByVal pt As Point3D, ByVal tol As Double) As Boolean
        If Point3DCompare.SharedCompare(pt, mOrigin, tol) = 0 Then Return True
        Return DistanceTo(pt) < tol
    End Function
    ''' <summary>
    ''' Returns the intersection of one line with another line
    ''' </summary>
    ''' <param name="otherLine">The other line with which the line is intersected</param>
    ''' <param name="intPoint">The intersection point</param>
    ''' <param name="tol">The tolerance on intersection point</param>
    ''' <returns>
    ''' * true if the line is not parallel to the line
    ''' * false if the line is parallel to the line (no intersection possible). 
    ''' In the case that IntersectWith is false, the intersection point is not set.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function IntersectWith(ByVal otherLine As ZenleLixLine3D, ByRef intPoint As Point3D, _
        ByVal tol As Double) As Boolean
        ' Parallel or non-coplanar lines return False and leave intPoint unchanged.
        If IsParallelTo(otherLine) Then Return False
        If Not IsCoplanarWith(otherLine, tol) Then Return False

        '- Step 1: Finds a line normal to the two lines
        Dim u As Vector3D = Vector3D.CrossProduct(mDirection, otherLine.mDirection)
        u.Normalize()

        '- Step 2: Finds a line normal to the current line and parallel to the plane
        Dim V2 As Vector3D = Vector3D.CrossProduct(u, mDirection)

        '- Step 3: The intersection is obtained at the point where the second line 
        'crosses the plane passing through the other line and the supplementary line
        Dim c As Double = Vector3D.DotProduct(V2, otherLine.mDirection)
        ' V2 lies in the common plane and is perpendicular to this line. Solving (otherOrigin
        ' + t*d - mOrigin)·V2 = 0 gives t = -(otherOrigin - mOrigin)·V2 / (V2·d). Because the
        ' lines are not parallel, c is not zero.
        Dim t As Double = Vector3D.DotProduct((otherLine.mOrigin - mOrigin), _
            V2) / -c
        intPoint = otherLine.mOrigin + t * otherLine.mDirection

        Return True
    End Function
    ''' <summary>
    ''' Indicates if one line is parallel to another line
    ''' </summary>
    ''' <param name="otherLine">The other line with which it is checked against</param>
    ''' <returns>True is the line is parallel to the other line</returns>
    ''' <remarks></remarks>
    Public Function IsParallelTo(ByVal otherLine As ZenleLixLine3D) As Boolean
        ' Always uses the merge tolerance, whatever tol the caller passed.
        Return Vector3DCompare.ParallelVectors(mDirection, otherLine.mDirection, _
            Vector3DCompare.mergeTolerance)
    End Function
    ''' <summary>
    ''' Function indicating whether the line is colinear with another line
    ''' </summary>
    ''' <param name="otherLine">The line with which the line is checked against</param>
    ''' <param name="tol">The tolerance used for the check</param>
    ''' <returns>True if the line is colinear with the other line</returns>
    ''' <remarks></remarks>
    Public Function IsColinearWith(ByVal otherLine As ZenleLixLine3D, ByVal tol As Double) As Boolean
        ' A shared point plus parallel directions means both describe the same infinite line.
        Return IsOn(otherLine.mOrigin, tol) AndAlso IsParallelTo(otherLine)
    End Function
    ''' <summary>
    ''' Function indicating whether the line is coplanar to another line
    ''' </summary>
    ''' <param name="otherLine">The line with which the line is checked against</param>
    ''' <param name="tol">The tolerance used for the check</param>
    ''' <returns>True if the line has a common plane with another line</returns>
    ''' <remarks></remarks>
    Public Function IsCoplanarWith(ByVal otherLine As ZenleLixLine3D, ByVal tol As Double) As Boolean
        ' Parallel lines, colinear ones included, always share a plane, so they return True.
        If IsParallelTo(otherLine) Then Return True

        '- Gets the normal axis between the two lines
        Dim p As Vector3D = Vector3D.CrossProduct(mDirection, otherLine.mDirection)

        '- Now check if third point is on plane
        Dim pl As New ZENLELIXPlane(mOrigin, mDirection, p)
        ' p is normal to both directions, so the plane through mOrigin with normal p holds
        ' this line. The other line lies in it when its origin does.
        Return pl.IsOn(otherLine.mOrigin, tol)
    End Function
End Structure
