''' <summary>
''' Form class whose Load handler is empty, so loading the form runs no extra code.
''' </summary>
Public Class Form1

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


End Class
