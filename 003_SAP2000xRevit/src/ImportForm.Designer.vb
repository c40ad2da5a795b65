<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportForm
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
        Me.SectionNamesDataGridView = New System.Windows.Forms.DataGridView()
        Me.RevitAreaLoadsCheckBox = New System.Windows.Forms.CheckBox()
        Me.RevitOpeningsCheckBox = New System.Windows.Forms.CheckBox()
        Me.RevitLineLoadsCheckBox = New System.Windows.Forms.CheckBox()
        Me.RevitPointLoadsCheckBox = New System.Windows.Forms.CheckBox()
        Me.RevitFloorsCheckBox = New System.Windows.Forms.CheckBox()
        Me.RevitWallsCheckBox = New System.Windows.Forms.CheckBox()
        Me.RevitFramesCheckBox = New System.Windows.Forms.CheckBox()
        Me.grpBoxMain = New System.Windows.Forms.GroupBox()
        Me.grpBox = New System.Windows.Forms.GroupBox()
        Me.grpBoxSections = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SectionsFile = New System.Windows.Forms.Label()
        Me.SectionsFileButton = New System.Windows.Forms.Button()
        Me.grpBoxFile = New System.Windows.Forms.GroupBox()
        Me.ErrorMessageLabel = New System.Windows.Forms.Label()
        Me.ExrFileToImportPath = New System.Windows.Forms.Label()
        Me.ReadExrProgressBar = New System.Windows.Forms.ProgressBar()
        Me.SelectEXRFileButton = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.RevitTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SAP2000PropertyColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        CType(Me.SectionNamesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxMain.SuspendLayout()
        Me.grpBox.SuspendLayout()
        Me.grpBoxSections.SuspendLayout()
        Me.grpBoxFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'SectionNamesDataGridView
        '
        Me.SectionNamesDataGridView.AllowUserToAddRows = False
        Me.SectionNamesDataGridView.AllowUserToDeleteRows = False
        Me.SectionNamesDataGridView.AllowUserToResizeRows = False
        Me.SectionNamesDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.SectionNamesDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SectionNamesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SectionNamesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RevitTypeColumn, Me.SAP2000PropertyColumn})
        Me.SectionNamesDataGridView.Location = New System.Drawing.Point(149, 24)
        Me.SectionNamesDataGridView.MultiSelect = False
        Me.SectionNamesDataGridView.Name = "SectionNamesDataGridView"
        Me.SectionNamesDataGridView.RowHeadersVisible = False
        Me.SectionNamesDataGridView.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SectionNamesDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.SectionNamesDataGridView.Size = New System.Drawing.Size(320, 172)
        Me.SectionNamesDataGridView.TabIndex = 40
        '
        'RevitAreaLoadsCheckBox
        '
        Me.RevitAreaLoadsCheckBox.AutoSize = True
        Me.RevitAreaLoadsCheckBox.Enabled = False
        Me.RevitAreaLoadsCheckBox.Location = New System.Drawing.Point(24, 168)
        Me.RevitAreaLoadsCheckBox.Name = "RevitAreaLoadsCheckBox"
        Me.RevitAreaLoadsCheckBox.Size = New System.Drawing.Size(97, 17)
        Me.RevitAreaLoadsCheckBox.TabIndex = 38
        Me.RevitAreaLoadsCheckBox.Text = "No Area Loads"
        Me.RevitAreaLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitOpeningsCheckBox
        '
        Me.RevitOpeningsCheckBox.AutoSize = True
        Me.RevitOpeningsCheckBox.Enabled = False
        Me.RevitOpeningsCheckBox.Location = New System.Drawing.Point(24, 96)
        Me.RevitOpeningsCheckBox.Name = "RevitOpeningsCheckBox"
        Me.RevitOpeningsCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.RevitOpeningsCheckBox.TabIndex = 35
        Me.RevitOpeningsCheckBox.Text = "No Openings"
        Me.RevitOpeningsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitLineLoadsCheckBox
        '
        Me.RevitLineLoadsCheckBox.AutoSize = True
        Me.RevitLineLoadsCheckBox.Enabled = False
        Me.RevitLineLoadsCheckBox.Location = New System.Drawing.Point(24, 144)
        Me.RevitLineLoadsCheckBox.Name = "RevitLineLoadsCheckBox"
        Me.RevitLineLoadsCheckBox.Size = New System.Drawing.Size(95, 17)
        Me.RevitLineLoadsCheckBox.TabIndex = 34
        Me.RevitLineLoadsCheckBox.Text = "No Line Loads"
        Me.RevitLineLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitPointLoadsCheckBox
        '
        Me.RevitPointLoadsCheckBox.AutoSize = True
        Me.RevitPointLoadsCheckBox.Enabled = False
        Me.RevitPointLoadsCheckBox.Location = New System.Drawing.Point(24, 120)
        Me.RevitPointLoadsCheckBox.Name = "RevitPointLoadsCheckBox"
        Me.RevitPointLoadsCheckBox.Size = New System.Drawing.Size(99, 17)
        Me.RevitPointLoadsCheckBox.TabIndex = 33
        Me.RevitPointLoadsCheckBox.Text = "No Point Loads"
        Me.RevitPointLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitFloorsCheckBox
        '
        Me.RevitFloorsCheckBox.AutoSize = True
        Me.RevitFloorsCheckBox.Enabled = False
        Me.RevitFloorsCheckBox.Location = New System.Drawing.Point(24, 72)
        Me.RevitFloorsCheckBox.Name = "RevitFloorsCheckBox"
        Me.RevitFloorsCheckBox.Size = New System.Drawing.Size(71, 17)
        Me.RevitFloorsCheckBox.TabIndex = 32
        Me.RevitFloorsCheckBox.Text = "No Floors"
        Me.RevitFloorsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitWallsCheckBox
        '
        Me.RevitWallsCheckBox.AutoSize = True
        Me.RevitWallsCheckBox.Enabled = False
        Me.RevitWallsCheckBox.Location = New System.Drawing.Point(24, 48)
        Me.RevitWallsCheckBox.Name = "RevitWallsCheckBox"
        Me.RevitWallsCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.RevitWallsCheckBox.TabIndex = 31
        Me.RevitWallsCheckBox.Text = "No Walls"
        Me.RevitWallsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitFramesCheckBox
        '
        Me.RevitFramesCheckBox.AutoSize = True
        Me.RevitFramesCheckBox.Enabled = False
        Me.RevitFramesCheckBox.Location = New System.Drawing.Point(24, 24)
        Me.RevitFramesCheckBox.Name = "RevitFramesCheckBox"
        Me.RevitFramesCheckBox.Size = New System.Drawing.Size(118, 17)
        Me.RevitFramesCheckBox.TabIndex = 30
        Me.RevitFramesCheckBox.Text = "No Frame Elements"
        Me.RevitFramesCheckBox.UseVisualStyleBackColor = True
        '
        'grpBoxMain
        '
        Me.grpBoxMain.Controls.Add(Me.grpBox)
        Me.grpBoxMain.Controls.Add(Me.grpBoxSections)
        Me.grpBoxMain.Controls.Add(Me.grpBoxFile)
        Me.grpBoxMain.Controls.Add(Me.cmdCancel)
        Me.grpBoxMain.Controls.Add(Me.cmdOK)
        Me.grpBoxMain.Location = New System.Drawing.Point(8, 8)
        Me.grpBoxMain.Name = "grpBoxMain"
        Me.grpBoxMain.Size = New System.Drawing.Size(514, 402)
        Me.grpBoxMain.TabIndex = 42
        Me.grpBoxMain.TabStop = False
        '
        'grpBox
        '
        Me.grpBox.Controls.Add(Me.SectionNamesDataGridView)
        Me.grpBox.Controls.Add(Me.RevitFramesCheckBox)
        Me.grpBox.Controls.Add(Me.RevitAreaLoadsCheckBox)
        Me.grpBox.Controls.Add(Me.RevitWallsCheckBox)
        Me.grpBox.Controls.Add(Me.RevitOpeningsCheckBox)
        Me.grpBox.Controls.Add(Me.RevitFloorsCheckBox)
        Me.grpBox.Controls.Add(Me.RevitLineLoadsCheckBox)
        Me.grpBox.Controls.Add(Me.RevitPointLoadsCheckBox)
        Me.grpBox.Location = New System.Drawing.Point(16, 154)
        Me.grpBox.Name = "grpBox"
        Me.grpBox.Size = New System.Drawing.Size(484, 210)
        Me.grpBox.TabIndex = 61
        Me.grpBox.TabStop = False
        '
        'grpBoxSections
        '
        Me.grpBoxSections.Controls.Add(Me.Label1)
        Me.grpBoxSections.Controls.Add(Me.SectionsFile)
        Me.grpBoxSections.Controls.Add(Me.SectionsFileButton)
        Me.grpBoxSections.Location = New System.Drawing.Point(16, 98)
        Me.grpBoxSections.Name = "grpBoxSections"
        Me.grpBoxSections.Size = New System.Drawing.Size(484, 54)
        Me.grpBoxSections.TabIndex = 60
        Me.grpBoxSections.TabStop = False
        Me.grpBoxSections.Text = "Add Sections Database"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(193, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 50
        '
        'SectionsFile
        '
        Me.SectionsFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SectionsFile.Location = New System.Drawing.Point(24, 22)
        Me.SectionsFile.Name = "SectionsFile"
        Me.SectionsFile.Size = New System.Drawing.Size(348, 21)
        Me.SectionsFile.TabIndex = 49
        '
        'SectionsFileButton
        '
        Me.SectionsFileButton.Location = New System.Drawing.Point(392, 20)
        Me.SectionsFileButton.Name = "SectionsFileButton"
        Me.SectionsFileButton.Size = New System.Drawing.Size(77, 23)
        Me.SectionsFileButton.TabIndex = 40
        Me.SectionsFileButton.Text = "Browse ..."
        Me.SectionsFileButton.UseVisualStyleBackColor = True
        '
        'grpBoxFile
        '
        Me.grpBoxFile.Controls.Add(Me.ErrorMessageLabel)
        Me.grpBoxFile.Controls.Add(Me.ExrFileToImportPath)
        Me.grpBoxFile.Controls.Add(Me.ReadExrProgressBar)
        Me.grpBoxFile.Controls.Add(Me.SelectEXRFileButton)
        Me.grpBoxFile.Location = New System.Drawing.Point(16, 12)
        Me.grpBoxFile.Name = "grpBoxFile"
        Me.grpBoxFile.Size = New System.Drawing.Size(484, 79)
        Me.grpBoxFile.TabIndex = 59
        Me.grpBoxFile.TabStop = False
        Me.grpBoxFile.Text = "Read Revit Structure .exr File"
        '
        'ErrorMessageLabel
        '
        Me.ErrorMessageLabel.AutoSize = True
        Me.ErrorMessageLabel.Location = New System.Drawing.Point(193, 68)
        Me.ErrorMessageLabel.Name = "ErrorMessageLabel"
        Me.ErrorMessageLabel.Size = New System.Drawing.Size(0, 13)
        Me.ErrorMessageLabel.TabIndex = 50
        '
        'ExrFileToImportPath
        '
        Me.ExrFileToImportPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ExrFileToImportPath.Location = New System.Drawing.Point(24, 22)
        Me.ExrFileToImportPath.Name = "ExrFileToImportPath"
        Me.ExrFileToImportPath.Size = New System.Drawing.Size(348, 21)
        Me.ExrFileToImportPath.TabIndex = 49
        '
        'ReadExrProgressBar
        '
        Me.ReadExrProgressBar.Location = New System.Drawing.Point(24, 48)
        Me.ReadExrProgressBar.Name = "ReadExrProgressBar"
        Me.ReadExrProgressBar.Size = New System.Drawing.Size(445, 23)
        Me.ReadExrProgressBar.TabIndex = 48
        '
        'SelectEXRFileButton
        '
        Me.SelectEXRFileButton.Location = New System.Drawing.Point(392, 20)
        Me.SelectEXRFileButton.Name = "SelectEXRFileButton"
        Me.SelectEXRFileButton.Size = New System.Drawing.Size(77, 23)
        Me.SelectEXRFileButton.TabIndex = 40
        Me.SelectEXRFileButton.Text = "Browse ..."
        Me.SelectEXRFileButton.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(275, 370)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(68, 23)
        Me.cmdCancel.TabIndex = 58
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(166, 370)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(68, 23)
        Me.cmdOK.TabIndex = 57
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'RevitTypeColumn
        '
        Me.RevitTypeColumn.HeaderText = "Revit Type"
        Me.RevitTypeColumn.Name = "RevitTypeColumn"
        Me.RevitTypeColumn.ReadOnly = True
        Me.RevitTypeColumn.Width = 138
        '
        'SAP2000PropertyColumn
        '
        Me.SAP2000PropertyColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.SAP2000PropertyColumn.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.SAP2000PropertyColumn.HeaderText = "SAP2000 Profile"
        Me.SAP2000PropertyColumn.Name = "SAP2000PropertyColumn"
        Me.SAP2000PropertyColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SAP2000PropertyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(532, 416)
        Me.Controls.Add(Me.grpBoxMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportForm"
        Me.Text = "Import Revit Structure exr file"
        CType(Me.SectionNamesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxMain.ResumeLayout(False)
        Me.grpBox.ResumeLayout(False)
        Me.grpBox.PerformLayout()
        Me.grpBoxSections.ResumeLayout(False)
        Me.grpBoxSections.PerformLayout()
        Me.grpBoxFile.ResumeLayout(False)
        Me.grpBoxFile.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SectionNamesDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents RevitAreaLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitOpeningsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitLineLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitPointLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitFloorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitWallsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitFramesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents grpBoxMain As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpBoxFile As System.Windows.Forms.GroupBox
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents ExrFileToImportPath As System.Windows.Forms.Label
    Friend WithEvents ReadExrProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents SelectEXRFileButton As System.Windows.Forms.Button
    Friend WithEvents grpBoxSections As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SectionsFile As System.Windows.Forms.Label
    Friend WithEvents SectionsFileButton As System.Windows.Forms.Button
    Friend WithEvents grpBox As System.Windows.Forms.GroupBox
    Friend WithEvents RevitTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SAP2000PropertyColumn As System.Windows.Forms.DataGridViewComboBoxColumn
End Class
