Public Class ImportLog
#Region " Member Declarations "

    Private m_logMessages() As String
    Private m_numberOfMessages As Integer
    Private m_numberOfInfos As Integer
    Private m_numberOfWarnings As Integer
    Private m_numberOfErrors As Integer

    Private m_showMessages As Boolean
    Private m_showWarnings As Boolean
    Private m_showErrors As Boolean
    Private m_showLinesNotImported As Boolean

#End Region

#Region " Member Functions "

    ''' <summary>
    ''' Resets counters, stored messages and filters for a new import, then shows the form. Call it
    ''' before any AppendLog.
    ''' </summary>
    Public Sub Initialize(ByVal fileType As FileType)

        '--- Set the title of the form, based on the file being imported
        Select Case fileType
            Case FileType.RISA3D
                Me.Text = "RISA-3D File Import"
            Case FileType.STAAD
                Me.Text = "STAAD File Import"
            Case FileType.STRUCAD3D
                Me.Text = "StruCAD*3D File Import"
            Case FileType.LandXML
                Me.Text = "LandXML Alignment Import"
        End Select

        '--- Initialize the numeric members
        ReDim m_logMessages(100)

        m_numberOfMessages = 0
        m_numberOfInfos = 0
        m_numberOfWarnings = 0
        m_numberOfErrors = 0

        m_showMessages = True
        m_showWarnings = True
        m_showErrors = True
        m_showLinesNotImported = False

        '--- Set the toolstrips and menu items checked state
        tsbMessages.Checked = m_showMessages
        tsbWarnings.Checked = m_showWarnings
        tsbErrors.Checked = m_showErrors

        mnuViewMessages.Checked = m_showMessages
        mnuViewWarnings.Checked = m_showWarnings
        mnuViewErrors.Checked = m_showErrors
        mnuViewLines.Checked = m_showLinesNotImported

        '--- Set the text on the toolbar buttons
        tsbMessages.Text = "0 Messages"
        tsbWarnings.Text = "0 Warnings"
        tsbErrors.Text = "0 Errors"

        '--- Make sure that the richtextbox is cleared. This designtime
        '    property does not seem to be working correctly!
        Call rtbLog.Clear()

        '--- Show the form
        Call Me.Show()

    End Sub

    Public Sub SetStatusText(ByVal text As String)
        Try
            tsLabel.Text = text
            ' Refresh repaints the strip immediately instead of waiting for the message loop.
            Call ToolStrip2.Refresh()
        Catch exc As Exception
        End Try
    End Sub

    Public Sub UpdateProgressBar()
        Try
            ' Stepping past the bar's Maximum throws. The exception is swallowed, so the bar stays
            ' full.
            tsProgress.Value += 1
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A message without a type counts as an information message.
    ''' </summary>
    Public Overloads Sub AppendLog(ByVal text As String)
        Call AppendLog(text, LogMessageType.InformationMsg)
    End Sub

    Overloads Sub AppendLog(ByVal text As String, ByVal msgType As LogMessageType)
        Try
            '--- Add the text to the log file, unless it is a line not imported
            If msgType <> LogMessageType.NotImportedMsg Then
                Call rtbLog.AppendText(text)
                Call rtbLog.AppendText(vbCrLf)
                ' Repaint now so each new line appears as it is logged.
                Call Me.Refresh()
            End If

            '--- ReDim the string array if necessary
            If m_numberOfMessages > UBound(m_logMessages) Then
                ReDim Preserve m_logMessages(m_numberOfMessages + 100)
            End If

            '--- Add this message to the internal array
            m_logMessages(m_numberOfMessages) = text
            m_numberOfMessages += 1


            '--- Update the particular message counter
            Select Case msgType
                Case LogMessageType.InformationMsg

                    m_numberOfInfos += 1
                    tsbMessages.Text = m_numberOfInfos & " Messages"

                Case LogMessageType.WarningMsg

                    m_numberOfWarnings += 1
                    tsbWarnings.Text = m_numberOfWarnings & " Warnings"

                Case LogMessageType.ErrorMsg

                    m_numberOfErrors += 1
                    tsbErrors.Text = m_numberOfErrors & " Errors"

            End Select

        Catch exc As Exception
        End Try

    End Sub

#End Region

#Region " Form Event Handlers "

    Private Sub mnuFileSaveLogAs_Click(ByVal sender As System.Object, _
                                       ByVal e As System.EventArgs) _
                                       Handles mnuFileSaveLogAs.Click

        Dim fileName As String
        Dim saveDialog As New SaveFileDialog

        saveDialog.Title = "Save Import Log As"
        saveDialog.Filter = "Import Log File (*.rtf)|*.rtf"
        saveDialog.InitialDirectory = "C:\"
        saveDialog.DefaultExt = ".log"
        saveDialog.RestoreDirectory = False

        If saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            fileName = saveDialog.FileName
            ' SaveFile with only a path writes rich text format.
            Call rtbLog.SaveFile(fileName)
        End If

    End Sub

    Private Sub mnuFileDone_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles mnuFileDone.Click

        '--- Close the form when the done button is clicked
        Call Me.Close()

    End Sub

    Private Sub mnuViewMessages_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles mnuViewMessages.Click

        '--- Set the toolbar button to a similar state
        tsbMessages.Checked = mnuViewMessages.Checked
        m_showMessages = mnuViewMessages.Checked

        '--- Show or hide the information messages
        Call UpdateMessages()

    End Sub

    Private Sub mnuViewWarnings_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles mnuViewWarnings.Click

        '--- Set the toolbar button to a similar state
        tsbWarnings.Checked = mnuViewWarnings.Checked
        m_showWarnings = mnuViewWarnings.Checked

        '--- Show or hide the Warning messages
        Call UpdateMessages()

    End Sub

    Private Sub mnuViewErrors_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles mnuViewErrors.Click

        '--- Set the toolbar button to a similar state
        tsbErrors.Checked = mnuViewErrors.Checked
        m_showErrors = mnuViewErrors.Checked

        '--- Show or hide the error messages
        Call UpdateMessages()

    End Sub

    Private Sub mnuViewLines_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles mnuViewLines.Click

        '--- Show or hide the lines not imported
        m_showLinesNotImported = mnuViewLines.Checked
        Call UpdateMessages()

    End Sub

    Private Sub tsbMessages_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles tsbMessages.Click

        '--- Set the menu item to a similar state
        mnuViewMessages.Checked = tsbMessages.Checked
        m_showMessages = tsbMessages.Checked

        '--- Show or hide the information messages
        Call UpdateMessages()

    End Sub

    Private Sub tsbWarnings_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles tsbWarnings.Click

        '--- Set the menu item to a similar state
        mnuViewWarnings.Checked = tsbWarnings.Checked
        m_showWarnings = tsbWarnings.Checked

        '--- Show or hide the Warning messages
        Call UpdateMessages()

    End Sub

    Private Sub tsbErrors_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) _
                                Handles tsbErrors.Click

        '--- Set the menu item to a similar state
        mnuViewErrors.Checked = tsbErrors.Checked
        m_showErrors = tsbErrors.Checked

        '--- Show or hide the error messages
        Call UpdateMessages()

    End Sub

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Rebuilds the visible log from the stored messages, applying the current show flags.
    ''' </summary>
    Private Sub UpdateMessages()
        Dim iCount As Integer
        Dim msg As String

        Me.Cursor = Cursors.WaitCursor

        '--- Clear the richtextbox
        Call rtbLog.Clear()
        ' The box is hidden while it is rebuilt so that it does not repaint after every appended
        ' line.
        rtbLog.Visible = False

        For iCount = 0 To m_numberOfMessages - 1
            msg = m_logMessages(iCount)

            ' Messages are classified by the prefix of their text, not by the type they were
            ' logged with. A line logged as ErrorMsg without an "ERROR:" prefix is shown under the
            ' messages filter here. Any text that matches none of the three prefixes falls through
            ' to the messages filter.
            If msg.StartsWith("ERROR:") Then
                '--- This is an error message
                If m_showErrors Then
                    Call rtbLog.AppendText(m_logMessages(iCount))
                    Call rtbLog.AppendText(vbCrLf)
                End If
            ElseIf msg.StartsWith("WARNING:") Then
                '--- This is a warning message
                If m_showWarnings Then
                    Call rtbLog.AppendText(m_logMessages(iCount))
                    Call rtbLog.AppendText(vbCrLf)
                End If
            ElseIf msg.StartsWith("LINE NOT IMPORTED:") Then
                '--- This is a line that was not imported
                If m_showLinesNotImported Then
                    Call rtbLog.AppendText(m_logMessages(iCount))
                    Call rtbLog.AppendText(vbCrLf)
                End If
            Else
                '--- This is an information message
                If m_showMessages Then
                    Call rtbLog.AppendText(m_logMessages(iCount))
                    Call rtbLog.AppendText(vbCrLf)
                End If
            End If
        Next iCount

        rtbLog.Visible = True
        Call Me.Refresh()
        Me.Cursor = Cursors.Default

    End Sub

#End Region


End Class
