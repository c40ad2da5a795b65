' Solves linear least-squares problems and sum-of-squares programs with linear constraints for the
' calculation, and reports solver failures to a shared log writer. SolveLeastSquare builds the
' normal equations AᵀA·x = Aᵀb and solves them with a root-free LDLᵀ factorization, which it does
' entirely in plain arrays. SolveLPSumOfSquares1 changes the constrained problem into the form
' taken by the Extreme.Mathematics QuadraticProgram: each variable is split into two halves, and
' the constraints are reordered into equality rows followed by less-or-equal rows. It then maps
' the solver's vector back to one value per variable.
Imports Extreme.Mathematics
Imports Extreme.Mathematics.Optimization

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ExtremeSolver
    ''' <summary>
    ''' Output folder and file prefix passed in by the caller; they are stored here and not read in
    ''' this class.
    ''' </summary>
    Private my_outputPath As String
    Private my_outputPrefix As String
    ''' <summary>
    ''' Failures from SolveLPSumOfSquares1 are written to this writer. The caller owns it and must
    ''' keep it open while solving.
    ''' </summary>
    Private my_outputLogWriter As System.IO.StreamWriter

    Public Sub New(ByVal outputPath As String, ByVal outputPrefix As String, ByVal outputLogWriter As System.IO.StreamWriter)
        my_outputPath = outputPath
        my_outputPrefix = outputPrefix
        my_outputLogWriter = outputLogWriter
    End Sub

    ''' <summary>
    ''' A and b are indexed from 0 to their upper bounds. The value of oper chooses the phases: 1
    ''' factorizes only, 2 solves only, and any other value does both. For example, with A =
    ''' [[1],[1]] and b = [1,3], AᵀA = [[2]] and Aᵀb = [4], so the result is [2], the mean of b.
    ''' </summary>
    Public Function SolveLeastSquare(ByVal A(,) As Double, ByVal b() As Double, Optional ByVal oper As Integer = 0) As Double()
        ' This method solve the least square problem A*x = b, and return
        ' the solution x in the form of an array of double precision values.

        Dim m, n, i, j, k As Integer
        Dim s, t, epsa, epsi As Double
        Dim AtA(,) As Double
        Dim u() As Double

        ' UBound gives the last index, so m and n are one less than the number of rows and the
        ' number of columns.
        m = UBound(A, 1)
        n = UBound(A, 2)
        ReDim AtA(n, n)
        ReDim u(n)
        ' A length mismatch only shows a message box and does not stop the run.
        If UBound(b, 1) <> m Then
            MsgBox("error")
        End If
        ' Builds the symmetric matrix AᵀA, filling the upper half and mirroring it into the lower
        ' half. At the same time it builds u = Aᵀb, which the solve phase overwrites with x.
        For i = 0 To n
            For j = i To n
                s = 0.0#
                For k = 0 To m
                    s = s + A(k, i) * A(k, j)
                Next k
                AtA(i, j) = s
                AtA(j, i) = s
            Next j
            s = 0.0#
            For k = 0 To m
                s = s + A(k, i) * b(k)
            Next k
            u(i) = s
        Next i
        If oper <> 2 Then
            ' The first pass finds the largest diagonal entry. The second pass finds the smallest
            ' diagonal entry that is still above 1e-12 of that maximum, and the pivot tolerance
            ' epsa is set to 1e-12 of that smallest entry.
            t = 0.0#
            For k = 0 To n
                s = Math.Abs(AtA(k, k))
                If t < s Then t = s
            Next k
            epsa = 0.000000000001 * t
            For k = 0 To n
                s = Math.Abs(AtA(k, k))
                If s > epsa Then
                    If t > s Then t = s
                End If
            Next k
            epsa = 0.000000000001 * t
            For k = 0 To n
                t = AtA(k, k)
                ' A negligible pivot decouples variable k: its row and column are zeroed and its
                ' diagonal is set to 1, so the elimination never divides by a near-zero value.
                If Math.Abs(t) <= epsa Then
                    For i = 0 To n
                        AtA(i, k) = 0.0#
                        AtA(k, i) = 0.0#
                    Next i
                    AtA(k, k) = 1.0#
                Else
                    ' Divides row k by the pivot to give the unit upper factor. The lower half
                    ' keeps the multipliers scaled by the pivot, and the solve phase relies on
                    ' this split.
                    For j = k + 1 To n
                        If AtA(k, j) <> 0.0# Then
                            s = Math.Abs(AtA(j, j))
                            AtA(k, j) = AtA(k, j) / t
                            For i = j To n
                                AtA(i, j) = AtA(i, j) - AtA(i, k) * AtA(k, j)
                                AtA(j, i) = AtA(i, j)
                            Next i
                            ' Variable j is also decoupled if elimination has shrunk its diagonal
                            ' to 1e-12 of its value before this update.
                            epsi = 0.000000000001 * s
                            If Math.Abs(AtA(j, j)) <= epsi Then
                                For i = 0 To n
                                    AtA(i, j) = 0.0#
                                    AtA(j, i) = 0.0#
                                Next i
                                AtA(j, j) = 1.0#
                            End If
                        End If
                    Next j
                End If
            Next k
        End If
        If oper <> 1 Then
            ' Forward pass: divides by each pivot and eliminates with the lower column, which
            ' gives Lᵀx.
            For k = 0 To n
                u(k) = u(k) / AtA(k, k)
                For i = k + 1 To n
                    u(i) = u(i) - AtA(i, k) * u(k)
                Next i
            Next k
            ' Back substitution uses the unit upper factor, so no division is needed. The last
            ' entry is already final.
            For k = n - 1 To 0 Step -1
                s = 0.0#
                For i = k + 1 To n
                    s = s + AtA(k, i) * u(i)
                Next i
                u(k) = u(k) - s
            Next k
        End If
        Return u
    End Function

    ''' <summary>
    ''' The cost of each variable is applied to both of its halves, x = p − q. The linear term is a
    ''' zero vector, so only the quadratic term drives the objective. On failure the method returns
    ''' zeros and sets solverFailed, and callers must check it.
    ''' </summary>
    Public Function SolveLPSumOfSquares1(ByVal C() As Double, ByVal A(,) As Double, ByVal b() As Double, ByVal constraintSensesStr() As String, ByRef solverFailed As Boolean) As Double()
        Try
            Dim x() As Double
            Dim M2 As Integer
            Dim C2() As Double
            Dim M3 As Integer
            Dim A3(,) As Double
            ReDim x(C.Length * 2 - 1)
            Dim objFcn As Extreme.Mathematics.Vector = Vector.Create(x)

            Dim C3(,) As Double
            ' Builds a diagonal quadratic matrix, for example C = [2,3] gives diag(2,3,2,3).
            ReDim C3(C.Length * 2 - 1, C.Length * 2 - 1)
            For i = 0 To C.Length - 1
                C3(i, i) = C(i)
                C3(C.Length + i, C.Length + i) = C(i)
            Next
            Dim objFcnMatrix As Extreme.Mathematics.Matrix = Matrix.Create(C3)

            ReDim C2(b.Length - 1)
            M2 = -1
            ReDim A3(A.GetLength(0) - 1, A.GetLength(1) - 1)
            M3 = -1
            ' Equality rows go first so that the count M2+1 can mark them for the solver. For
            ' senses ["<=","=",">="] with b = [5,1,2], C2 becomes [1,5,−2] and M2 = 0.
            For i = 0 To A.GetLength(0) - 1
                If constraintSensesStr(i) = "=" Then
                    M3 = M3 + 1
                    C2(M3) = b(i)
                    For j = 0 To A.GetLength(1) - 1
                        A3(M3, j) = A(i, j)
                    Next
                End If
            Next
            M2 = M3
            For i = 0 To A.GetLength(0) - 1
                If constraintSensesStr(i) = "<=" Then
                    M3 = M3 + 1
                    C2(M3) = b(i)
                    For j = 0 To A.GetLength(1) - 1
                        A3(M3, j) = A(i, j)
                    Next
                End If
            Next
            For i = 0 To A.GetLength(0) - 1
                ' A greater-or-equal row is negated on both sides, which turns it into a
                ' less-or-equal row.
                If constraintSensesStr(i) = ">=" Then
                    M3 = M3 + 1
                    C2(M3) = -b(i)
                    For j = 0 To A.GetLength(1) - 1
                        A3(M3, j) = -A(i, j)
                    Next
                End If
            Next

            Dim A4(,) As Double
            ReDim A4(A3.GetLength(0) - 1, A3.GetLength(1) * 2 - 1)
            ' Each constraint column is repeated with a negated copy, so that A·(p − q) equals
            ' A·x.
            For i = 0 To A3.GetLength(0) - 1
                For j = 0 To A3.GetLength(1) - 1
                    A4(i, j) = A3(i, j)
                    A4(i, A3.GetLength(1) + j) = -A3(i, j)
                Next
            Next
            Dim program As New QuadraticProgram(objFcn, objFcnMatrix, Matrix.Create(A4), Vector.Create(C2), M2 + 1)

            Dim vectord As Extreme.Mathematics.Vector = program.Solve()
            If vectord IsNot Nothing Then
                Dim v(C.Length - 1) As Double
                For i = 0 To C.Length - 1
                    ' Rebuilds each variable from the difference of its two halves.
                    v(i) = vectord(i) - vectord(C.Length + i)
                Next
                SolveLPSumOfSquares1 = v
            Else
                SolveLPSumOfSquares1 = New Double(C.Length - 1) {}
                solverFailed = True
                my_outputLogWriter.WriteLine()
                my_outputLogWriter.WriteLine("No solution found!")
                Exit Function
            End If
        Catch ex As Exception
            SolveLPSumOfSquares1 = New Double(C.Length - 1) {}
            solverFailed = True
            Dim errorMessage As String = System.Environment.NewLine & "An error occurred in the optimization solver." & System.Environment.NewLine
            errorMessage = errorMessage & "Error Message: " & ex.Message
            my_outputLogWriter.WriteLine(errorMessage)
        End Try
    End Function

End Class
