Imports System.Windows.Media.Media3D

''' <summary>
''' Vector tools
''' </summary>
''' <remarks></remarks>
Friend Class Vector3DCompare
    Public Shared ReadOnly XAxis As New Vector3D(1, 0, 0)
    Public Shared ReadOnly YAxis As New Vector3D(0, 1, 0)
    Public Shared ReadOnly ZAxis As New Vector3D(0, 0, 1)
    Public Shared ReadOnly mergeTolerance As Double = PointCoordCompare.mergeTolerance
    ''' <summary>
    ''' Indicates whether a vector is of zero-length
    ''' </summary>
    ''' <param name="v">The vector</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the vector is zero-length, False if it's not</returns>
    ''' <remarks></remarks>
    Shared Function ZeroLengthVector(ByVal v As Vector3D, ByVal tol As Double) As Boolean
        ' The test is per component, so an accepted vector may be up to tol times sqrt(3)
        ' long.
        If Math.Abs(v.X) > tol Then Return False
        If Math.Abs(v.Y) > tol Then Return False
        If Math.Abs(v.Z) > tol Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Shared routine that indicates whether two vectors are perpendicular 
    ''' </summary>
    ''' <param name="v1">Vector number 1</param>
    ''' <param name="v2">Vector number 2</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the vectors are perpendicular, False if not</returns>
    ''' <remarks></remarks>
    Shared Function PerpendicularVectors(ByVal v1 As Vector3D, ByVal v2 As Vector3D, _
        ByVal tol As Double) As Boolean
        ' Vector3D is a structure, so normalizing changes only the copies and the caller's
        ' vectors stay as they were.
        v1.Normalize()
        v2.Normalize()

        ' For unit vectors the absolute dot product is the cosine of the angle between them.
        ' Example: tol 0.01 accepts angles within about 0.57 degrees of 90.
        Return Math.Abs(Vector3D.DotProduct(v1, v2)) < tol
    End Function
    ''' <summary>
    ''' Shared routine that indicates whether two vectors are parallel
    ''' </summary>
    ''' <param name="v1">Vector number 1</param>
    ''' <param name="v2">Vector number 2</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the vectors are parallel, False if not</returns>
    ''' <remarks></remarks>
    Shared Function ParallelVectors(ByVal v1 As Vector3D, ByVal v2 As Vector3D, _
        ByVal tol As Double) As Boolean
        v1.Normalize()
        v2.Normalize()

        ' For unit vectors the cross product length is the sine of the angle between them, so
        ' opposite directions also count as parallel.
        Return Vector3D.CrossProduct(v1, v2).Length < tol
    End Function
    ''' <summary>
    ''' Shared routine that indicates vertical vectors within tolerance
    ''' </summary>
    ''' <param name="v">The vector</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the vector is vertical, False if not</returns>
    ''' <remarks></remarks>
    Shared Function IsVertical(ByVal v As Vector3D, ByVal tol As Double) As Boolean
        v.Normalize()
        ' The horizontal length of the unit vector is the sine of its angle from vertical.
        Return Math.Sqrt(v.X * v.X + v.Y * v.Y) <= tol
    End Function
    ''' <summary>
    ''' Shared routine that indicates horizontal vectors within tolerance
    ''' </summary>
    ''' <param name="v">The vector</param>
    ''' <param name="tol">The tolerance</param>
    ''' <returns>True if the vector is horizontal, False if not</returns>
    ''' <remarks></remarks>
    Shared Function IsHorizontal(ByVal v As Vector3D, ByVal tol As Double) As Boolean
        v.Normalize()
        ' Passes when the angle from horizontal is below asin(tol).
        Return PerpendicularVectors(v, ZAxis, tol)
    End Function
End Class
