Friend Structure cRvtParameter
    '- The double value
    Public DValue As Double
    '- The integer value
    Public LValue As Integer
    '- The string value
    Public SValue As String
    '- The name of the parameter
    Public Name As String

    '- Initializes the parameter
    Public Sub Initialize(ByVal n As String, ByVal iv As Integer, ByVal dv As Double)
        ' Only the name, integer and double values are set here; SValue keeps whatever it held
        ' before.
        Name = n
        DValue = dv
        LValue = iv
    End Sub
End Structure
