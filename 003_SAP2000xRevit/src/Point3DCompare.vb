Imports System.Windows.Media.Media3D

''' <summary>
''' Element used to compare two points
''' </summary>
''' <remarks></remarks>
Friend Class Point3DCompare
    Inherits Comparer(Of Point3D)

    'The tolerance on point distance 
    Private mTol As Double

    'The constructor with tolerance
    Public Sub New(Optional ByVal tol As Double = -1)
        ' -1 is a marker meaning use the shared merge tolerance, so an explicit tolerance of
        ' -1 cannot be requested.
        mTol = If(tol = -1, PointCoordCompare.mergeTolerance, tol)
    End Sub

    ''' <summary>
    ''' Compares two SAP points
    ''' </summary>
    ''' <param name="pt1">The first point</param>
    ''' <param name="pt2">The  second point</param>
    ''' <param name="tol"></param>
    ''' <returns>
    ''' 0 if points are within pointtolerance
    ''' -1 if pt1 is before pt2
    ''' +1 if pt1 is after pt2
    ''' </returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function SharedCompare(ByVal pt1 As Point3D, ByVal pt2 As Point3D, Optional ByVal tol As Double = -1) As Integer
        '- Quick-outs if they are different
        tol = If(tol = -1, PointCoordCompare.mergeTolerance, tol)
        ' Axes are compared in X, Y, Z order, and the first one differing by more than tol
        ' decides the sign. The order is not transitive: with tol 1, points 0 and 0.6 compare
        ' equal, 0.6 and 1.2 compare equal, but 0 and 1.2 do not.
        If pt1.X < (pt2.X - tol) Then Return -1
        If pt1.X > (pt2.X + tol) Then Return 1
        If pt1.Y < (pt2.Y - tol) Then Return -1
        If pt1.Y > (pt2.Y + tol) Then Return 1
        If pt1.Z < (pt2.Z - tol) Then Return -1
        If pt1.Z > (pt2.Z + tol) Then Return 1
        Return 0
    End Function

    ''' <summary>
    ''' Indicates whether the point is at the origin
    ''' </summary>
    ''' <param name="pt1">The point</param>
    ''' <returns>True if at the origin, false if not</returns>
    ''' <remarks></remarks>
    Friend Shared Function IsAtOrigin(ByVal pt1 As Point3D, Optional ByVal tol As Double = -1) As Boolean
        tol = If(tol = -1, PointCoordCompare.mergeTolerance, tol)
        ' Each axis is tested on its own, so the accepted region is a cube of half-width tol,
        ' not a sphere.
        If Math.Abs(pt1.X) > tol Then Return False
        If Math.Abs(pt1.Y) > tol Then Return False
        If Math.Abs(pt1.Z) > tol Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Compares two SAP points
    ''' </summary>
    ''' <param name="pt1">The first point</param>
    ''' <param name="pt2">The  second point</param>
    ''' <returns>
    ''' 0 if points are within pointtolerance
    ''' -1 if pt1 is before pt2
    ''' +1 if pt1 is after pt2
    ''' </returns>
    ''' <remarks></remarks>
    Public Overrides Function Compare(ByVal pt1 As Point3D, ByVal pt2 As Point3D) As Integer
        Return SharedCompare(pt1, pt2, mTol)
    End Function
End Class
