' Stand-in for the Extreme Optimization numerics library (Extreme.Mathematics), which no registry
' serves. It holds only the members CytaBex's ExtremeSolver calls: Vector (Create, Item), Matrix
' (Create) and Optimization.QuadraticProgram (New, Solve), written from those calls.

''' <summary>
''' A dense vector of doubles, copied from the array it is created from.
''' </summary>
Public Class Vector
    Friend ReadOnly Values() As Double

    Private Sub New(ByVal values() As Double)
        Me.Values = values
    End Sub

    Public Shared Function Create(ByVal values() As Double) As Vector
        Return New Vector(CType(values.Clone(), Double()))
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As Double
        Get
            Return Values(index)
        End Get
    End Property
End Class

''' <summary>
''' A dense matrix of doubles, copied from the array it is created from.
''' </summary>
Public Class Matrix
    Friend ReadOnly Values(,) As Double

    Private Sub New(ByVal values(,) As Double)
        Me.Values = values
    End Sub

    Public Shared Function Create(ByVal values(,) As Double) As Matrix
        Return New Matrix(CType(values.Clone(), Double(,)))
    End Function
End Class

Namespace Optimization

    ''' <summary>
    ''' Minimises ½xᵀHx + cᵀx subject to the first k rows of Ax = b, the other rows Ax &lt;= b, and
    ''' x &gt;= 0. H must be diagonal with positive entries. Solve uses Hildreth's dual coordinate
    ''' iteration: one multiplier per row of A (free for the k equality rows, &gt;= 0 for the others)
    ''' and one per bound x_i &gt;= 0, with x = -H⁻¹(c + Gᵀλ) kept up to date.
    ''' </summary>
    Public Class QuadraticProgram
        Private Const MaxSweeps As Integer = 200000
        Private Const RelTol As Double = 0.000000000001

        Private ReadOnly _c() As Double
        Private ReadOnly _hInv() As Double
        Private ReadOnly _a(,) As Double
        Private ReadOnly _b() As Double
        Private ReadOnly _k As Integer

        Public Sub New(ByVal c As Vector, ByVal H As Matrix, ByVal A As Matrix, ByVal b As Vector, ByVal k As Integer)
            Dim n As Integer = c.Values.Length
            If H.Values.GetLength(0) <> n Or H.Values.GetLength(1) <> n Or A.Values.GetLength(1) <> n Or A.Values.GetLength(0) <> b.Values.Length Then
                Throw New ArgumentException("QuadraticProgram: the sizes of c, H, A and b do not match.")
            End If
            ReDim _hInv(n - 1)
            For i As Integer = 0 To n - 1
                For j As Integer = 0 To n - 1
                    If (i = j And H.Values(i, j) <= 0) Or (i <> j And H.Values(i, j) <> 0) Then
                        Throw New ArgumentException("QuadraticProgram: H must be diagonal and positive.")
                    End If
                Next
                _hInv(i) = 1 / H.Values(i, i)
            Next
            _c = c.Values
            _a = A.Values
            _b = b.Values
            _k = k
        End Sub

        ''' <summary>
        ''' Returns the minimiser, or Nothing when the iteration finds no point that meets every
        ''' row and bound (an infeasible program).
        ''' </summary>
        Public Function Solve() As Vector
            Dim n As Integer = _c.Length
            Dim m As Integer = _b.Length
            Dim lambda(m + n - 1) As Double
            Dim x(n - 1) As Double
            For j As Integer = 0 To n - 1
                x(j) = -_hInv(j) * _c(j)
            Next
            ' P_rr = g_r H⁻¹ g_rᵀ for the rows of A; a bound row -e_j gives H⁻¹_jj.
            Dim p(m - 1) As Double
            For r As Integer = 0 To m - 1
                For j As Integer = 0 To n - 1
                    p(r) += _a(r, j) * _a(r, j) * _hInv(j)
                Next
            Next

            For sweep As Integer = 1 To MaxSweeps
                For r As Integer = 0 To m - 1
                    If p(r) = 0 Then Continue For
                    Dim newLambda As Double = lambda(r) + Residual(r, x) / p(r)
                    If r >= _k And newLambda < 0 Then newLambda = 0
                    Dim d As Double = newLambda - lambda(r)
                    lambda(r) = newLambda
                    For j As Integer = 0 To n - 1
                        x(j) -= _hInv(j) * _a(r, j) * d
                    Next
                Next
                For j As Integer = 0 To n - 1
                    ' Bound row -x_j <= 0: residual -x_j, P = H⁻¹_jj.
                    Dim newLambda As Double = Math.Max(0, lambda(m + j) - x(j) / _hInv(j))
                    x(j) += _hInv(j) * (newLambda - lambda(m + j))
                    lambda(m + j) = newLambda
                Next
                If KktMet(x, lambda) Then Return Vector.Create(x)
            Next
            Return Nothing
        End Function

        Private Function Residual(ByVal r As Integer, ByVal x() As Double) As Double
            Dim s As Double = -_b(r)
            For j As Integer = 0 To x.Length - 1
                s += _a(r, j) * x(j)
            Next
            Return s
        End Function

        ''' <summary>
        ''' Feasibility and complementary slackness within a tolerance relative to each row's size.
        ''' </summary>
        Private Function KktMet(ByVal x() As Double, ByVal lambda() As Double) As Boolean
            Dim m As Integer = _b.Length
            For r As Integer = 0 To m - 1
                Dim size As Double = 1 + Math.Abs(_b(r))
                For j As Integer = 0 To x.Length - 1
                    size += Math.Abs(_a(r, j) * x(j))
                Next
                Dim res As Double = Residual(r, x)
                Dim tol As Double = RelTol * size
                If r < _k And Math.Abs(res) > tol Then Return False
                If r >= _k And (res > tol Or (lambda(r) > 0 And res < -tol)) Then Return False
            Next
            For j As Integer = 0 To x.Length - 1
                If x(j) < -RelTol * (1 + Math.Abs(x(j))) Then Return False
                If lambda(m + j) > 0 And x(j) > RelTol * (1 + Math.Abs(x(j))) Then Return False
            Next
            Return True
        End Function

    End Class

End Namespace
