' Form logic that lets the start station be typed only while layout-line conversion is chosen.
Imports SAP2000v16

Public Class ImportAlignmentOptions
    ''' <summary>
    ''' Runs on each toggle, so the text box follows the check box both ways.
    ''' </summary>
    Private Sub chkConvertToLayoutLine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkConvertToLayoutLine.CheckedChanged
        If chkConvertToLayoutLine.Checked = True Then
            txtStartStation.ReadOnly = False
        Else
            txtStartStation.ReadOnly = True
        End If
    End Sub

End Class
