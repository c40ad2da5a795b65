Option Strict On
Option Explicit On

''' <summary>
''' Message handed from xForm to the fInputError popup.
''' </summary>
Public Module modDummy

    Public InputErrMsg As String = ""

End Module
