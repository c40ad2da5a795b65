' Provides a help dialog that opens a bundled PDF manual stored beside the running assembly, opens
' a web page, shows an about window, or closes. Launch failures for the manual or the page are
' caught and shown in a message box instead of propagating.
Imports System.IO

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ResourcesForm


    Private Sub DocumentationShowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DocumentationShowButton.Click
        Try
            ' The path is built from the executing assembly's folder rather than the working
            ' directory, so the manual is found wherever the program is installed.
            Dim tDocPath As String = Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
            Dim tIncludePath As String = tDocPath & CytaBex.Util.sep & "Manuals" & CytaBex.Util.sep & "Technical Notes" & CytaBex.Util.sep &
                                         "S-TN-LOP-001.pdf"
            ' This passes the file to the shell's associated viewer, so a missing file or absent
            ' PDF handler throws and is reported below.
            System.Diagnostics.Process.Start(tIncludePath)

        Catch ex As Exception
            Dim tMessage As String = String.Format("An error occurred while opening the documentation.{0}", Environment.NewLine)
            tMessage &= "Error Message: " & ex.Message
            MsgBox(tMessage)
        End Try
    End Sub

    Private Sub WebShowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebShowButton.Click
        Try
            System.Diagnostics.Process.Start("http://www.structuresvendor.example")
        Catch ex As Exception
            Dim tMessage As String = String.Format("An error occurred while opening the webpage.{0}", Environment.NewLine)
            tMessage &= "Error Message: " & ex.Message
            MsgBox(tMessage)
        End Try
    End Sub

    Private Sub AboutShowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutShowButton.Click
        ' Each click creates a new modeless instance, so repeated clicks open several windows.
        Dim aboutForm As AboutForm = New AboutForm
        aboutForm.Show()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

    Private Sub ResourcesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.Sap2k
        Me.OKButton.Select()
    End Sub
End Class
