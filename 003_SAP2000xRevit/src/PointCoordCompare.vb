''' <summary>
''' Orders doubles with a tolerance: values within mergeTolerance (0.01) of each other compare
''' equal, so 3.005 against 3.0 gives 0 while 3.02 against 3.0 gives 1.
''' </summary>
Friend Class PointCoordCompare
    Inherits Comparer(Of Double)

    Public Shared ReadOnly csixRevitVerticalityTolerance As Double = 1 / 100
    Public Shared ReadOnly sapVerticalityTolerance As Double = 1 / 1000
    Public Shared ReadOnly mergeTolerance As Double = 1 / 100

    Public Shared Function SharedCompare(x As Double, y As Double) As Integer
        If (x < (y - mergeTolerance)) Then
            Return -1
        ElseIf (x > (y + mergeTolerance)) Then
            Return 1
        Else
            Return 0
        End If
    End Function

    Public Overloads Overrides Function Compare(x As Double, y As Double) As Integer
        Return SharedCompare(x, y)
    End Function
End Class
