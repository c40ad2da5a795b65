Option Explicit On
Option Strict On

Imports ZENLELIX.Common
Imports System.Windows.Forms

Namespace Global.ZENLELIX
''' <summary>
''' Load reads the label text and both points, so call SetLabel and SetFormLocation before showing
''' the form.
''' </summary>
Friend Class fInputError
    Private m_TxtPt As System.Drawing.Point
    Private m_TxtPtLeft As System.Drawing.Point

    Private Sub InputErrorForm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' close input error mgs when clicked.
        Me.Close()
    End Sub

    Private Sub InputErrorForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' close input error mgs when ESCAPE or RETURN key pressed.
        If Asc(e.KeyChar) = 27 Then
            Me.close() ' escape
        End If
        If e.KeyChar = ControlChars.Cr Then
            Me.close() ' return
        End If
    End Sub

    Private Sub InputErrorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ------------------------------------------------------------------------------
        ' This form is a popup that displays a label containing the input error message.
        ' The label is colored with the error text color to make it stand out.
        ' ------------------------------------------------------------------------------

        ' set the form to display in the center of the active screen
        xForm.CenterForm(Me, True, True, False)

        ' set the form to display the appropriate help file and topic
        xHelp.SetHelp(Me, HelpProvider1, 151)

        ' set the form to display no help button (only close button)
        Me.HelpButton = False

        ' set the form to remove the Ctrl menu
        xForm.CloseButton = False

        ' Text from SetLabel wins. InputErrMsg is used only when the label is still empty.
        If Label1.Text = "" Then
            Label1.Text = InputErrMsg
        End If

        ' resize form for possible text width
        If Label1.Width > Me.Width Then
            ' The label auto-sizes to its text. With a label 200 wide and dpi_ScaleX 1.5, the
            ' width becomes CInt(204.5) = 204.
            Me.Width = CInt(Label1.Width + 3 * xForm.dpi_ScaleX)
        End If

        ' Height minus ClientSize.Height is the border and caption. With client 39 in a form 78
        ' high and a label 13 high, this gives 39 + 16.25 = 55.
        Me.Height = CInt(Me.Height - Me.ClientSize.Height + (1.25 * Label1.Height))

        ' Set after centering, so the field position replaces the centered one.
        Me.Left = m_TxtPt.X
        Me.Top = m_TxtPt.Y

        ' Only the right edge is tested. When it spills over, the form ends at TxtPtLeft.X, e.g. X
        ' 900 and width 200 give Left 700.
        If Me.Left + Me.Width > Screen.PrimaryScreen.WorkingArea.Width Then
            Me.Left = m_TxtPtLeft.X - Me.Width
        End If

        ' show form
        Me.Visible = True

    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        Me.close()

    End Sub

    Public Sub SetFormLocation(ByVal TxtPt As System.Drawing.Point, ByVal TxtPtLeft As System.Drawing.Point)
        ' class method for setting private local points

        Me.m_TxtPt = TxtPt ' text point
        Me.m_TxtPtLeft = TxtPtLeft ' text point-Width of error form

    End Sub

    Public Sub SetLabel(ByVal InputErrMsg As String)
        ' class method for setting the label text

        Me.Label1.Text = InputErrMsg

    End Sub

End Class
End Namespace
