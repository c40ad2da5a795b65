<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportLog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportLog))
        Me.rtbLog = New System.Windows.Forms.RichTextBox
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSaveLogAs = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileDone = New System.Windows.Forms.ToolStripMenuItem
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewMessages = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewWarnings = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewErrors = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuViewLines = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbErrors = New System.Windows.Forms.ToolStripButton
        Me.tsbWarnings = New System.Windows.Forms.ToolStripButton
        Me.tsbMessages = New System.Windows.Forms.ToolStripButton
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.tsLabel = New System.Windows.Forms.ToolStripLabel
        Me.tsProgress = New System.Windows.Forms.ToolStripProgressBar
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'rtbLog
        '
        Me.rtbLog.BackColor = System.Drawing.SystemColors.Window
        Me.rtbLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbLog.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbLog.Location = New System.Drawing.Point(0, 0)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.ReadOnly = True
        Me.rtbLog.Size = New System.Drawing.Size(583, 490)
        Me.rtbLog.TabIndex = 1
        Me.rtbLog.Text = ""
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ViewToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(583, 24)
        Me.MenuStrip1.TabIndex = 2
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileSaveLogAs, Me.ToolStripSeparator1, Me.mnuFileDone})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuFileSaveLogAs
        '
        Me.mnuFileSaveLogAs.Name = "mnuFileSaveLogAs"
        Me.mnuFileSaveLogAs.Size = New System.Drawing.Size(144, 22)
        Me.mnuFileSaveLogAs.Text = "&Save Log As..."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(141, 6)
        '
        'mnuFileDone
        '
        Me.mnuFileDone.Name = "mnuFileDone"
        Me.mnuFileDone.Size = New System.Drawing.Size(144, 22)
        Me.mnuFileDone.Text = "&Done"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewMessages, Me.mnuViewWarnings, Me.mnuViewErrors, Me.mnuViewLines})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(42, 20)
        Me.ViewToolStripMenuItem.Text = "&View"
        '
        'mnuViewMessages
        '
        Me.mnuViewMessages.Checked = True
        Me.mnuViewMessages.CheckOnClick = True
        Me.mnuViewMessages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewMessages.Name = "mnuViewMessages"
        Me.mnuViewMessages.Size = New System.Drawing.Size(163, 22)
        Me.mnuViewMessages.Text = "&Messages"
        '
        'mnuViewWarnings
        '
        Me.mnuViewWarnings.Checked = True
        Me.mnuViewWarnings.CheckOnClick = True
        Me.mnuViewWarnings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewWarnings.Name = "mnuViewWarnings"
        Me.mnuViewWarnings.Size = New System.Drawing.Size(163, 22)
        Me.mnuViewWarnings.Text = "&Warnings"
        '
        'mnuViewErrors
        '
        Me.mnuViewErrors.Checked = True
        Me.mnuViewErrors.CheckOnClick = True
        Me.mnuViewErrors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewErrors.Name = "mnuViewErrors"
        Me.mnuViewErrors.Size = New System.Drawing.Size(163, 22)
        Me.mnuViewErrors.Text = "&Errors"
        '
        'mnuViewLines
        '
        Me.mnuViewLines.CheckOnClick = True
        Me.mnuViewLines.Name = "mnuViewLines"
        Me.mnuViewLines.Size = New System.Drawing.Size(163, 22)
        Me.mnuViewLines.Text = "&Lines Not Imported"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbErrors, Me.tsbWarnings, Me.tsbMessages})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(583, 25)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbErrors
        '
        Me.tsbErrors.Checked = True
        Me.tsbErrors.CheckOnClick = True
        Me.tsbErrors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsbErrors.Image = Global.SAPImport.My.Resources.Resources.error_1_
        Me.tsbErrors.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbErrors.Name = "tsbErrors"
        Me.tsbErrors.Size = New System.Drawing.Size(54, 22)
        Me.tsbErrors.Text = "Errors"
        Me.tsbErrors.ToolTipText = "Click to show/hide error messages"
        '
        'tsbWarnings
        '
        Me.tsbWarnings.Checked = True
        Me.tsbWarnings.CheckOnClick = True
        Me.tsbWarnings.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsbWarnings.Image = Global.SAPImport.My.Resources.Resources.warning_1_
        Me.tsbWarnings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbWarnings.Name = "tsbWarnings"
        Me.tsbWarnings.Size = New System.Drawing.Size(72, 22)
        Me.tsbWarnings.Text = "Warnings"
        Me.tsbWarnings.ToolTipText = "Click to show/hide warning messages"
        '
        'tsbMessages
        '
        Me.tsbMessages.Checked = True
        Me.tsbMessages.CheckOnClick = True
        Me.tsbMessages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsbMessages.Image = Global.SAPImport.My.Resources.Resources.INFO_1_
        Me.tsbMessages.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbMessages.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMessages.Name = "tsbMessages"
        Me.tsbMessages.Size = New System.Drawing.Size(75, 22)
        Me.tsbMessages.Text = "Messages"
        Me.tsbMessages.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tsbMessages.ToolTipText = "Click to show/hide information messages"
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.BottomToolStripPanel
        '
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.ToolStrip2)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.AutoScroll = True
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.rtbLog)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(583, 490)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.Size = New System.Drawing.Size(583, 564)
        Me.ToolStripContainer1.TabIndex = 4
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.MenuStrip1)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsLabel, Me.tsProgress})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(583, 25)
        Me.ToolStrip2.Stretch = True
        Me.ToolStrip2.TabIndex = 0
        '
        'tsLabel
        '
        Me.tsLabel.Name = "tsLabel"
        Me.tsLabel.Size = New System.Drawing.Size(81, 22)
        Me.tsLabel.Text = "ToolStripLabel1"
        '
        'tsProgress
        '
        Me.tsProgress.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsProgress.Name = "tsProgress"
        Me.tsProgress.Size = New System.Drawing.Size(200, 22)
        Me.tsProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'ImportLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(583, 564)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportLog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ImportLog"
        Me.TopMost = True
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveLogAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileDone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewMessages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewWarnings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewErrors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbErrors As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbWarnings As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMessages As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents mnuViewLines As System.Windows.Forms.ToolStripMenuItem
End Class
