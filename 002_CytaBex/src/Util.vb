''' <summary>
''' Shared helpers on plain Double arrays. Every method that returns an array builds a new one, and
''' no method writes to its inputs.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class Util
    'Static properties
    Public Shared sep As Char = IO.Path.DirectorySeparatorChar

    'Utility Methods to duplicate vector and matrix math
    'Calculations acomplished here do not take into condideration units

    'Returns a vector of elements equal to elements of vectorA scalared by scalar.
    'Vector A remains unchanged.
    'Returned vector is a new object. Does not pass by reference.
    Public Shared Function ScaleVector(ByVal vectorA() As Double, ByVal scalar As Double) As Double()

        ' An empty vectorA gives an empty result, since an upper bound of -1 declares a
        ' zero-length array.
        Dim returnVector(vectorA.Length - 1) As Double


        For i As Integer = 0 To vectorA.Length - 1
            returnVector(i) = vectorA(i) * scalar
        Next

        ScaleVector = returnVector

    End Function

    'Returns a vector of elements equal to elements of vectorA added by elements of vectorB
    'Vector A and Vector B dimensions must be equal. Vectors A and B remain unchanged.
    'vectorA and vectorB may be equal objects
    'Returned Vector is a new object. Does not pass by reference.
    Public Shared Function AddVectors(ByVal vectorA() As Double, ByVal vectorB() As Double) As Double()

        ' Lengths are not checked here. A shorter vectorB throws IndexOutOfRangeException, a
        ' longer one has its extra elements ignored, and the result always has the length of
        ' vectorA.
        Dim returnVector(vectorA.Length - 1) As Double


        For i As Integer = 0 To vectorA.Length - 1
            returnVector(i) = vectorA(i) + vectorB(i)
        Next

        AddVectors = returnVector

    End Function

    'Returns a vector of elements equal to elements of vectorA subtracted by elements of vectorB
    'Vector A and Vector B dimensions must be equal. Vectors A and B remain unchanged.
    'vectorA and vectorB may be equal objects
    'Returned Vector is a new object. Does not pass by reference.
    Public Shared Function SubtractVectors(ByVal vectorA() As Double, ByVal vectorB() As Double) As Double()

        ' A negated copy of vectorB is added to vectorA, so the length rules of AddVectors apply
        ' and vectorB itself is left unchanged.
        SubtractVectors = AddVectors(vectorA, ScaleVector(vectorB, -1))

    End Function

    'Returns a vector of elements equal to elements of vectorA multiplied with elements of vectorB
    'Vector A and Vector B dimensions must be equal. Vectors A and B remain unchanged.
    'vectorA and vectorB may be equal objects
    'Returned Vector is a new object. Does not pass by reference.
    Public Shared Function ElementMultiplyVectors(ByVal vectorA() As Double, ByVal vectorB() As Double) As Double()

        If vectorA.Length = vectorB.Length Then
            Dim returnVector(vectorA.Length - 1) As Double


            For i As Integer = 0 To vectorA.Length - 1
                returnVector(i) = vectorA(i) * vectorB(i)
            Next

            ElementMultiplyVectors = returnVector
        Else
            Throw New ArgumentException("Util.ElementMultiplyVectors; ArgumentException Occured")
        End If


    End Function

    'Returns a vector of elements equal to elements of vectorA divided by elements of vectorB
    'Vector A and Vector B dimensions must be equal. Vectors A and B remain unchanged.
    'vectorA and vectorB may be equal objects
    'Returned Vector is a new object. Does not pass by reference.
    Public Shared Function ElementDivideVectors(ByVal vectorA() As Double, ByVal vectorB() As Double) As Double()

        If vectorA.Length = vectorB.Length Then
            Dim returnVector(vectorA.Length - 1) As Double


            For i As Integer = 0 To vectorA.Length - 1
                ' Division follows Double rules and throws nothing for zero divisors: 1/0 gives
                ' PositiveInfinity and 0/0 gives NaN.
                returnVector(i) = vectorA(i) / vectorB(i)
            Next

            ElementDivideVectors = returnVector
        Else
            Throw New ArgumentException("Util.ElementDivideVectors; ArgumentException Occured")
        End If


    End Function

    ''' <summary>
    ''' Returns a new vector of the absolute values of vectorA, which stays unchanged. Negative zero
    ''' and NaN fail the &lt; 0 test and are copied as they are.
    ''' </summary>
    Public Shared Function AbsValVector(ByVal vectorA() As Double) As Double()

        Dim returnVector(vectorA.Length - 1) As Double


        For i As Integer = 0 To vectorA.Length - 1
            If vectorA(i) < 0 Then
                returnVector(i) = -1 * vectorA(i)
            Else
                returnVector(i) = vectorA(i)
            End If
        Next

        AbsValVector = returnVector

    End Function

    'Returns the dot product of two vectors (vectorA*vectorB in maxima)
    'Vector A and Vector B dimensions must be equal. Vectors A and B remain unchanged.
    'vectorA and vectorB may be equal objects
    Public Shared Function DotProduct(ByVal vectorA() As Double, ByVal vectorB() As Double) As Double

        Dim sum As Double

        If vectorA.Length = vectorB.Length Then
            ' Two empty vectors give a dot product of 0.
            sum = 0
            For i As Integer = 0 To vectorA.Length - 1
                sum = sum + (vectorA(i) * vectorB(i))
            Next

            DotProduct = sum
        Else
            Throw New ArgumentException("Util.DotProduct; ArgumentException Occured")
        End If


    End Function

    'Creates a nxn Diagional matrix by setting the Diagonal elements
    'receieved vector receievd
    'Vector remains unchanged.
    'Created matrix is a new object. Does not pass by reference.
    Public Shared Function DiagonalMatrixFromVector(ByVal vector() As Double) As Double(,)


        ' New Double arrays start at zero, so only the diagonal needs setting. An empty vector
        ' gives a 0x0 matrix.
        Dim returnMatrix(vector.Length - 1, vector.Length - 1) As Double

        For i As Integer = 0 To vector.Length - 1

            returnMatrix(i, i) = vector(i)

        Next

        DiagonalMatrixFromVector = returnMatrix

    End Function

    'Creates a 1x(vector.length) matrix by setting the elements of the matrix to element values vector
    'Vector remains unchanged.
    'Created matrix is a new object. Does not pass by reference.
    Public Shared Function OneRowMatrixFromVector(ByVal vector() As Double) As Double(,)


        Dim returnMatrix(0, vector.Length - 1) As Double

        For i As Integer = 0 To vector.Length - 1

            returnMatrix(0, i) = vector(i)

        Next

        OneRowMatrixFromVector = returnMatrix

    End Function

    'Creates a (vector.length)x1 matrix by setting the elements of the matrix to element values vector
    'Vector remains unchanged.
    'Created matrix is a new object. Does not pass by reference.
    Public Shared Function OneColMatrixFromVector(ByVal vector() As Double) As Double(,)

        Dim returnMatrix(vector.Length - 1, 0) As Double


        For i As Integer = 0 To vector.Length - 1

            returnMatrix(i, 0) = vector(i)

        Next

        OneColMatrixFromVector = returnMatrix

    End Function

    'Retruns the result of the matrix product (leftMatrix*rightMatrix).
    'leftMatrix columns must equal rightMatrix rows (the inner matix dimentions must agree)
    'Input arguments unmodified.
    'Return value is a new array and does not pass by reference.
    Public Shared Function MatrixMultiply(ByVal leftMatrix(,) As Double,
                                           ByVal rightMatrix As Double(,)) As Double(,)

        ' Only the inner dimensions are compared. The result has the row count of leftMatrix and
        ' the column count of rightMatrix.
        If leftMatrix.GetLength(1) = rightMatrix.GetLength(0) Then
            Dim returnMatrix(leftMatrix.GetLength(0) - 1, rightMatrix.GetLength(1) - 1) As Double

            'Go from left to right, top to bottom
            For i As Integer = 0 To returnMatrix.GetLength(0) - 1

                For j As Integer = 0 To returnMatrix.GetLength(1) - 1

                    ' Each entry copies one row and one column before taking the dot product. A
                    ' 2x3 times 3x4 product gives a 2x4 result built from 8 dot products of length
                    ' 3.
                    returnMatrix(i, j) = Util.DotProduct(Util.GetRow(leftMatrix, i), Util.GetCol(rightMatrix, j))

                Next j

            Next i

            MatrixMultiply = returnMatrix

        Else

            Throw New ArgumentException("Util.MatrixMultiply; ArgumentException Occured")
        End If

    End Function

    'Returns a vector of elements equal to a specified row of elements of matrix
    'Input matrix remains unchanged
    'Returned vector is a new object. Does not pass by reference.
    Public Shared Function GetRow(ByVal matrix(,) As Double,
                                   ByVal rowIndex As Integer) As Double()

        ' rowIndex is not checked. Outside the row range the first read throws
        ' IndexOutOfRangeException, unless the matrix has no columns, in which case an empty
        ' vector is returned.
        Dim returnVector(matrix.GetLength(1) - 1) As Double


        For i As Integer = 0 To returnVector.Length - 1

            returnVector(i) = matrix(rowIndex, i)

        Next

        GetRow = returnVector

    End Function

    'Returns a vector of elements equal to a specified column of elements of matrix
    'Input matrix remains unchanged
    'Returned vector is a new object. Does not pass by reference.
    Public Shared Function GetCol(ByVal matrix(,) As Double,
                                   ByVal colIndex As Integer) As Double()

        ' colIndex is not checked. Outside the column range the first read throws
        ' IndexOutOfRangeException, unless the matrix has no rows, in which case an empty vector
        ' is returned.
        Dim returnVector(matrix.GetLength(0) - 1) As Double


        For i As Integer = 0 To returnVector.Length - 1

            returnVector(i) = matrix(i, colIndex)

        Next

        GetCol = returnVector

    End Function

    ''' <summary>
    ''' Writes a blank line, the name, then one element per line. An empty array writes
    ''' "&lt;name&gt; empty" instead. The writer is neither flushed nor closed here.
    ''' </summary>
    Public Shared Sub PrintVector(ByVal writer As IO.StreamWriter, ByVal vect() As String, Optional ByVal vectName As String = "Vector")

        writer.WriteLine()
        writer.WriteLine(vectName + ":")

        If vect.Length > 0 Then
            For i = 0 To vect.Length - 1
                writer.WriteLine(vect(i))
            Next
        Else
            writer.WriteLine(vectName + " empty")
        End If


    End Sub
    Public Shared Sub PrintVector(ByVal writer As IO.StreamWriter, ByVal vect() As Integer, Optional ByVal vectName As String = "Vector")

        writer.WriteLine()
        writer.WriteLine(vectName + ":")

        If vect.Length > 0 Then
            For i = 0 To vect.Length - 1
                writer.WriteLine(vect(i))
            Next
        Else
            writer.WriteLine(vectName + " empty")
        End If


    End Sub
    Public Shared Sub PrintVector(ByVal writer As IO.StreamWriter, ByVal vect() As Double, Optional ByVal vectName As String = "Vector")

        writer.WriteLine()
        writer.WriteLine(vectName + ":")

        If vect.Length > 0 Then
            For i = 0 To vect.Length - 1
                writer.WriteLine(vect(i))
            Next
        Else
            writer.WriteLine(vectName + " empty")
        End If


    End Sub

    ''' <summary>
    ''' vect and labelVect must have the same length, or ArgumentException is thrown before anything
    ''' is written.
    ''' </summary>
    Public Shared Sub PrintVectwLabels(ByVal writer As IO.StreamWriter, ByVal vect() As String, ByVal labelVect() As String, Optional ByVal vectName As String = "Vector")

        If vect.Length = labelVect.Length Then
            writer.WriteLine()
            writer.WriteLine(vectName + ":")

            If vect.Length > 0 Then
                For i = 0 To vect.Length - 1
                    writer.WriteLine(labelVect(i) + " " + vect(i))
                Next
            Else
                writer.WriteLine(vectName + " empty")
            End If
        Else
            Throw New ArgumentException("Util.PrintVectwLabels; ArgumentException Occured")
        End If

    End Sub
    Public Shared Sub PrintVectwLabels(ByVal writer As IO.StreamWriter, ByVal vect() As Integer, ByVal labelVect() As String, Optional ByVal vectName As String = "Vector")

        If vect.Length = labelVect.Length Then
            writer.WriteLine()
            writer.WriteLine(vectName + ":")

            If vect.Length > 0 Then
                For i = 0 To vect.Length - 1
                    writer.WriteLine(labelVect(i) + " " + CStr(vect(i)))
                Next
            Else
                writer.WriteLine(vectName + " empty")
            End If
        Else
            Throw New ArgumentException("Util.PrintVectwLabels; ArgumentException Occured")
        End If

    End Sub
    ''' <summary>
    ''' Unlike the String and Integer overloads, which print the label first, this overload prints
    ''' the value first and the label after it.
    ''' </summary>
    Public Shared Sub PrintVectwLabels(ByVal writer As IO.StreamWriter, ByVal vect() As Double, ByVal labelVect() As String, Optional ByVal vectName As String = "Vector")

        If vect.Length = labelVect.Length Then
            writer.WriteLine()
            writer.WriteLine(vectName + ":")

            If vect.Length > 0 Then
                For i = 0 To vect.Length - 1
                    ' NaN fails the >= 0 test and takes the negative branch, where it prints as
                    ' NaN.
                    If vect(i) >= 0 Then
                        writer.WriteLine(String.Format("{0:e}", vect(i)) + " " + labelVect(i))
                    Else
                        ' "{0:e}" always gives six mantissa decimals, so a negative value is one
                        ' character wider than a non-negative one. Five decimals restore the
                        ' width: -1234.56 prints as -1.23456e+003 (13 chars).
                        writer.WriteLine(String.Format("{0:e5}", vect(i)) + " " + labelVect(i))
                    End If
                Next
            Else
                writer.WriteLine(vectName + " empty")
            End If
        Else
            Throw New ArgumentException("Util.PrintVectwLabels; ArgumentException Occured")
        End If

    End Sub

    Public Shared Sub PrintMatrix(ByVal writer As IO.StreamWriter, ByVal matrix(,) As Double, Optional ByVal matrixName As String = "Matrix")

        writer.WriteLine()
        writer.WriteLine(matrixName + ":")

        ' Length counts all elements, so a matrix with zero rows or zero columns prints the empty
        ' message.
        If matrix.Length > 0 Then
            For i = 0 To matrix.GetLength(0) - 1
                For j = 0 To matrix.GetLength(1) - 1
                    ' Negative entries are printed with one decimal fewer so that every entry has
                    ' the same width and the columns line up. NaN also takes that branch.
                    If matrix(i, j) >= 0 Then
                        'This is a hack to format the numner the way I want it. Maxima this
                        writer.Write(String.Format("{0:e}", matrix(i, j)))
                    Else
                        'This is a hack to format the numner the way I want it. Maxima this
                        writer.Write(String.Format("{0:e5}", matrix(i, j)))
                    End If
                    ' Every entry, including the last in a row, is followed by a space, so each
                    ' row ends with one trailing space.
                    writer.Write(" ")
                Next j
                writer.WriteLine()
            Next i
        Else
            writer.WriteLine(matrixName + " empty")
        End If


    End Sub

    'Console Printing Shared Functions
    Public Shared Sub CPrintVector(ByVal vect() As String, Optional ByVal vectName As String = "Vector")


        ' Same layout as the StreamWriter PrintVector, written to the console instead.
        Console.WriteLine()
        Console.WriteLine(vectName + ":")

        If vect.Length > 0 Then
            For i = 0 To vect.Length - 1
                Console.WriteLine(vect(i))
            Next
        Else
            Console.WriteLine(vectName + " empty")
        End If


    End Sub
    Public Shared Sub CPrintVector(ByVal vect() As Integer, Optional ByVal vectName As String = "Vector")

        Console.WriteLine()
        Console.WriteLine(vectName + ":")

        If vect.Length > 0 Then
            For i = 0 To vect.Length - 1
                Console.WriteLine(vect(i))
            Next
        Else
            Console.WriteLine(vectName + " empty")
        End If

    End Sub
    Public Shared Sub CPrintVector(ByVal vect() As Double, Optional ByVal vectName As String = "Vector")

        Console.WriteLine()
        Console.WriteLine(vectName + ":")

        If vect.Length > 0 Then
            For i = 0 To vect.Length - 1
                Console.WriteLine(vect(i))
            Next
        Else
            Console.WriteLine(vectName + " empty")
        End If


    End Sub
    Public Shared Sub CPrintMatrix(ByVal matrix(,) As Double, Optional ByVal matrixName As String = "Matrix")


        Console.WriteLine()
        Console.WriteLine(matrixName + ":")

        If matrix.Length > 0 Then
            For i = 0 To matrix.GetLength(0) - 1
                For j = 0 To matrix.GetLength(1) - 1
                    ' Same width rule as PrintMatrix: negative entries get one decimal fewer, and
                    ' NaN also takes that branch.
                    If matrix(i, j) >= 0 Then
                        'This is a hack to format the numner the way I want it. Maxima this
                        Console.Write(String.Format("{0:e}", matrix(i, j)))
                    Else
                        'This is a hack to format the numner the way I want it. Maxima this
                        Console.Write(String.Format("{0:e5}", matrix(i, j)))
                    End If
                    Console.Write(" ")
                Next j
                Console.WriteLine()
            Next i
        Else
            Console.WriteLine(matrixName + " empty")
        End If


    End Sub

End Class
