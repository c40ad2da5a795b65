Imports System.Windows.Media.Media3D

''' <summary>
''' Element used to contain a 3D plane
''' </summary>
''' <remarks>The element is defined by 3 unique points</remarks>
Friend Structure ZENLELIXPlane
    ''' <summary>
    ''' mXAxis and mZAxis are stored as unit vectors. The Y axis is derived on demand and never
    ''' stored.
    ''' </summary>
    Private mOrigin As Point3D
    Private mXAxis As Vector3D
    Private mZAxis As Vector3D

    Sub New(ByVal pt1 As Point3D, ByVal pt2 As Point3D, ByVal pt3 As Point3D)
        mOrigin = pt1
        mXAxis = pt2 - pt1
        mXAxis.Normalize()
        Dim tempAxis As Vector3D = pt3 - pt1
        ' Z is perpendicular to both edges from pt1, so the three points must not be colinear.
        ' Counterclockwise points seen from above give an upward normal.
        mZAxis = Vector3D.CrossProduct(mXAxis, tempAxis)
        mZAxis.Normalize()
    End Sub

    ''' <summary>
    ''' x is not made perpendicular to z here. LocalX and LocalY are true plane coordinates only
    ''' when the caller passes perpendicular axes.
    ''' </summary>
    Sub New(ByVal pt As Point3D, ByVal x As Vector3D, ByVal z As Vector3D)
        mOrigin = pt
        mXAxis = x
        mXAxis.Normalize()
        mZAxis = z
        mZAxis.Normalize()
    End Sub
    ''' <summary>
    ''' Function indicating whether the plane is on a specified point
    ''' </summary>
    ''' <param name="pt">The point to check</param>
    ''' <param name="tol">The tolerance used for the check</param>
    ''' <returns>True if the point is on the specified point</returns>
    ''' <remarks></remarks>
    Public Function IsOn(ByVal pt As Point3D, ByVal tol As Double) As Boolean
        '- Check if the point is on the plane
        Dim d As Double = OrientedDistanceTo(pt)
        ' The signed distance along the normal is compared by its absolute value, so both
        ' sides of the plane are accepted.
        Return Math.Abs(d) <= tol
    End Function
    ''' <summary>
    ''' Returns the shortest distance of a point from a plane
    ''' </summary>
    ''' <param name="pt">The origin point</param>
    ''' <returns>The shortest distance of a point from a plane</returns>
    ''' <remarks></remarks>
    Public Function OrientedDistanceTo(ByVal pt As Point3D) As Double
        '- Get the distance from the elevation
        Dim v As Vector3D = pt - mOrigin

        '- Scalar product
        Return Vector3D.DotProduct(v, mZAxis)
    End Function
    ''' <summary>
    ''' Returns the local X coordinate of a point located in the reference plane
    ''' </summary>
    ''' <param name="pt">The origin point</param>
    ''' <returns>The local X coordinate</returns>
    ''' <remarks></remarks>
    Public Function LocalX(ByVal pt As Point3D) As Double
        Dim v As Vector3D = pt - mOrigin
        Return Vector3D.DotProduct(v, mXAxis)
    End Function
    ''' <summary>
    ''' Returns the local Y coordinate of a point located in the reference plane
    ''' </summary>
    ''' <param name="pt">The origin point</param>
    ''' <returns>The local Y coordinate</returns>
    ''' <remarks></remarks>
    Public Function LocalY(ByVal pt As Point3D) As Double
        Dim v As Vector3D = pt - mOrigin
        Return Vector3D.DotProduct(v, YAxis)
    End Function
    ''' <summary>
    ''' Returns the Y axis
    ''' </summary>
    ''' <value></value>
    ''' <returns>The Y axis perpendicular to the other two axes</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property YAxis() As Vector3D
        Get
            ' Z cross X gives a right-handed Y. It has unit length only when X is
            ' perpendicular to Z.
            Return Vector3D.CrossProduct(mZAxis, mXAxis)
        End Get
    End Property
    ''' <summary>
    ''' Indicates whether the plane normal axis is vertical
    ''' </summary>
    ''' <value></value>
    ''' <returns>True if the plane normal axis is vertical</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsVertical() As Boolean
        Get
            ' A vertical plane has a normal perpendicular to global Z.
            Return Vector3DCompare.PerpendicularVectors(mZAxis, Vector3DCompare.ZAxis, Vector3DCompare.mergeTolerance)
        End Get
    End Property
    ''' <summary>
    ''' Indicates whether the plane normal axis is horizontal
    ''' </summary>
    ''' <value></value>
    ''' <returns>True if the plane normal axis is horizontal</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsHorizontal() As Boolean
        Get
            ' A horizontal plane has a normal parallel to global Z, pointing either up or
            ' down.
            Return Vector3DCompare.ParallelVectors(mZAxis, Vector3DCompare.ZAxis, Vector3DCompare.mergeTolerance)
        End Get
    End Property
    ''' <summary>
    ''' Indicates whether the plane is vertical within a specified angle in degrees
    ''' </summary>
    ''' <param name="tolAngle">The specified angle in Degrees</param>
    ''' <value></value>
    ''' <returns>True if the plane is vertical</returns>
    ''' <remarks></remarks>
    Public Function IsSomewhatVertical(ByVal tolAngle As Double) As Boolean
        ' The normal's Z component is the sine of the plane's tilt from vertical. Example:
        ' tolAngle 5 accepts an absolute normal Z below about 0.087.
        Return Math.Abs(mZAxis.Z) < Math.Sin(tolAngle * Math.PI / 180)
    End Function
End Structure
