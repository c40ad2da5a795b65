<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.SelectEXRFileButton = New System.Windows.Forms.Button
        Me.SelectSAPModelButton = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.SectionNamesDataGridView = New System.Windows.Forms.DataGridView
        Me.RevitTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SAP2000PropertyColumn = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.ReadExrProgressBar = New System.Windows.Forms.ProgressBar
        Me.ImportErrorMessageLabel = New System.Windows.Forms.Label
        Me.RevitAreaLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.SectionsFileTextBox = New System.Windows.Forms.TextBox
        Me.SectionsFileButton = New System.Windows.Forms.Button
        Me.RevitOpeningsCheckBox = New System.Windows.Forms.CheckBox
        Me.RevitLineLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.RevitPointLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.RevitFloorsCheckBox = New System.Windows.Forms.CheckBox
        Me.RevitWallsCheckBox = New System.Windows.Forms.CheckBox
        Me.RevitFramesCheckBox = New System.Windows.Forms.CheckBox
        Me.DoImportInSAPButton = New System.Windows.Forms.Button
        Me.ExrFileToImportPathTextBox = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.SAPCablesCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPAreaLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPSolidsCheckBox = New System.Windows.Forms.CheckBox
        Me.SaveProgressBar = New System.Windows.Forms.ProgressBar
        Me.LevelCutoffsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPLineLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPPointLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPFloorsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPWallsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPLineObjectsCheckBox = New System.Windows.Forms.CheckBox
        Me.ErrorMessageLabel = New System.Windows.Forms.Label
        Me.ImportIntoRevitFilenameTextBox = New System.Windows.Forms.TextBox
        Me.CreateEXRFileButton = New System.Windows.Forms.Button
        Me.LevelsDataGridView = New System.Windows.Forms.DataGridView
        Me.CreateLevelColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.BelowZColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LevelNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LevelElevationColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.SectionNamesDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.LevelsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SelectEXRFileButton
        '
        Me.SelectEXRFileButton.Location = New System.Drawing.Point(21, 23)
        Me.SelectEXRFileButton.Name = "SelectEXRFileButton"
        Me.SelectEXRFileButton.Size = New System.Drawing.Size(141, 23)
        Me.SelectEXRFileButton.TabIndex = 0
        Me.SelectEXRFileButton.Text = "Select EXR File"
        Me.SelectEXRFileButton.UseVisualStyleBackColor = True
        '
        'SelectSAPModelButton
        '
        Me.SelectSAPModelButton.Location = New System.Drawing.Point(19, 25)
        Me.SelectSAPModelButton.Name = "SelectSAPModelButton"
        Me.SelectSAPModelButton.Size = New System.Drawing.Size(141, 23)
        Me.SelectSAPModelButton.TabIndex = 1
        Me.SelectSAPModelButton.Text = " Select SAP2000 Model"
        Me.SelectSAPModelButton.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(2, 1)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(495, 366)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SectionNamesDataGridView)
        Me.TabPage1.Controls.Add(Me.ReadExrProgressBar)
        Me.TabPage1.Controls.Add(Me.ImportErrorMessageLabel)
        Me.TabPage1.Controls.Add(Me.RevitAreaLoadsCheckBox)
        Me.TabPage1.Controls.Add(Me.SectionsFileTextBox)
        Me.TabPage1.Controls.Add(Me.SectionsFileButton)
        Me.TabPage1.Controls.Add(Me.RevitOpeningsCheckBox)
        Me.TabPage1.Controls.Add(Me.RevitLineLoadsCheckBox)
        Me.TabPage1.Controls.Add(Me.RevitPointLoadsCheckBox)
        Me.TabPage1.Controls.Add(Me.RevitFloorsCheckBox)
        Me.TabPage1.Controls.Add(Me.RevitWallsCheckBox)
        Me.TabPage1.Controls.Add(Me.RevitFramesCheckBox)
        Me.TabPage1.Controls.Add(Me.DoImportInSAPButton)
        Me.TabPage1.Controls.Add(Me.ExrFileToImportPathTextBox)
        Me.TabPage1.Controls.Add(Me.SelectEXRFileButton)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(487, 340)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Into SAP2000"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SectionNamesDataGridView
        '
        Me.SectionNamesDataGridView.AllowUserToAddRows = False
        Me.SectionNamesDataGridView.AllowUserToDeleteRows = False
        Me.SectionNamesDataGridView.AllowUserToResizeRows = False
        Me.SectionNamesDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SectionNamesDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.RevitTypeColumn, Me.SAP2000PropertyColumn})
        Me.SectionNamesDataGridView.Location = New System.Drawing.Point(180, 98)
        Me.SectionNamesDataGridView.MultiSelect = False
        Me.SectionNamesDataGridView.Name = "SectionNamesDataGridView"
        Me.SectionNamesDataGridView.RowHeadersVisible = False
        Me.SectionNamesDataGridView.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SectionNamesDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.SectionNamesDataGridView.Size = New System.Drawing.Size(284, 198)
        Me.SectionNamesDataGridView.TabIndex = 26
        '
        'RevitTypeColumn
        '
        Me.RevitTypeColumn.HeaderText = "Revit Type"
        Me.RevitTypeColumn.Name = "RevitTypeColumn"
        Me.RevitTypeColumn.ReadOnly = True
        Me.RevitTypeColumn.Width = 130
        '
        'SAP2000PropertyColumn
        '
        Me.SAP2000PropertyColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.SAP2000PropertyColumn.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.SAP2000PropertyColumn.HeaderText = "SAP2000 Property"
        Me.SAP2000PropertyColumn.Name = "SAP2000PropertyColumn"
        Me.SAP2000PropertyColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SAP2000PropertyColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'ReadExrProgressBar
        '
        Me.ReadExrProgressBar.Location = New System.Drawing.Point(22, 306)
        Me.ReadExrProgressBar.Name = "ReadExrProgressBar"
        Me.ReadExrProgressBar.Size = New System.Drawing.Size(141, 23)
        Me.ReadExrProgressBar.TabIndex = 25
        '
        'ImportErrorMessageLabel
        '
        Me.ImportErrorMessageLabel.AutoSize = True
        Me.ImportErrorMessageLabel.ForeColor = System.Drawing.Color.Red
        Me.ImportErrorMessageLabel.Location = New System.Drawing.Point(22, 311)
        Me.ImportErrorMessageLabel.Name = "ImportErrorMessageLabel"
        Me.ImportErrorMessageLabel.Size = New System.Drawing.Size(29, 13)
        Me.ImportErrorMessageLabel.TabIndex = 24
        Me.ImportErrorMessageLabel.Text = "Error"
        '
        'RevitAreaLoadsCheckBox
        '
        Me.RevitAreaLoadsCheckBox.AutoSize = True
        Me.RevitAreaLoadsCheckBox.Enabled = False
        Me.RevitAreaLoadsCheckBox.Location = New System.Drawing.Point(23, 233)
        Me.RevitAreaLoadsCheckBox.Name = "RevitAreaLoadsCheckBox"
        Me.RevitAreaLoadsCheckBox.Size = New System.Drawing.Size(97, 17)
        Me.RevitAreaLoadsCheckBox.TabIndex = 23
        Me.RevitAreaLoadsCheckBox.Text = "No Area Loads"
        Me.RevitAreaLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'SectionsFileTextBox
        '
        Me.SectionsFileTextBox.Location = New System.Drawing.Point(180, 59)
        Me.SectionsFileTextBox.Name = "SectionsFileTextBox"
        Me.SectionsFileTextBox.Size = New System.Drawing.Size(284, 20)
        Me.SectionsFileTextBox.TabIndex = 20
        '
        'SectionsFileButton
        '
        Me.SectionsFileButton.Location = New System.Drawing.Point(20, 57)
        Me.SectionsFileButton.Name = "SectionsFileButton"
        Me.SectionsFileButton.Size = New System.Drawing.Size(141, 23)
        Me.SectionsFileButton.TabIndex = 19
        Me.SectionsFileButton.Text = "Add Sections File"
        Me.SectionsFileButton.UseVisualStyleBackColor = True
        '
        'RevitOpeningsCheckBox
        '
        Me.RevitOpeningsCheckBox.AutoSize = True
        Me.RevitOpeningsCheckBox.Enabled = False
        Me.RevitOpeningsCheckBox.Location = New System.Drawing.Point(23, 164)
        Me.RevitOpeningsCheckBox.Name = "RevitOpeningsCheckBox"
        Me.RevitOpeningsCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.RevitOpeningsCheckBox.TabIndex = 18
        Me.RevitOpeningsCheckBox.Text = "No Openings"
        Me.RevitOpeningsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitLineLoadsCheckBox
        '
        Me.RevitLineLoadsCheckBox.AutoSize = True
        Me.RevitLineLoadsCheckBox.Enabled = False
        Me.RevitLineLoadsCheckBox.Location = New System.Drawing.Point(23, 210)
        Me.RevitLineLoadsCheckBox.Name = "RevitLineLoadsCheckBox"
        Me.RevitLineLoadsCheckBox.Size = New System.Drawing.Size(95, 17)
        Me.RevitLineLoadsCheckBox.TabIndex = 17
        Me.RevitLineLoadsCheckBox.Text = "No Line Loads"
        Me.RevitLineLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitPointLoadsCheckBox
        '
        Me.RevitPointLoadsCheckBox.AutoSize = True
        Me.RevitPointLoadsCheckBox.Enabled = False
        Me.RevitPointLoadsCheckBox.Location = New System.Drawing.Point(23, 187)
        Me.RevitPointLoadsCheckBox.Name = "RevitPointLoadsCheckBox"
        Me.RevitPointLoadsCheckBox.Size = New System.Drawing.Size(99, 17)
        Me.RevitPointLoadsCheckBox.TabIndex = 16
        Me.RevitPointLoadsCheckBox.Text = "No Point Loads"
        Me.RevitPointLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitFloorsCheckBox
        '
        Me.RevitFloorsCheckBox.AutoSize = True
        Me.RevitFloorsCheckBox.Enabled = False
        Me.RevitFloorsCheckBox.Location = New System.Drawing.Point(23, 141)
        Me.RevitFloorsCheckBox.Name = "RevitFloorsCheckBox"
        Me.RevitFloorsCheckBox.Size = New System.Drawing.Size(71, 17)
        Me.RevitFloorsCheckBox.TabIndex = 15
        Me.RevitFloorsCheckBox.Text = "No Floors"
        Me.RevitFloorsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitWallsCheckBox
        '
        Me.RevitWallsCheckBox.AutoSize = True
        Me.RevitWallsCheckBox.Enabled = False
        Me.RevitWallsCheckBox.Location = New System.Drawing.Point(23, 118)
        Me.RevitWallsCheckBox.Name = "RevitWallsCheckBox"
        Me.RevitWallsCheckBox.Size = New System.Drawing.Size(69, 17)
        Me.RevitWallsCheckBox.TabIndex = 14
        Me.RevitWallsCheckBox.Text = "No Walls"
        Me.RevitWallsCheckBox.UseVisualStyleBackColor = True
        '
        'RevitFramesCheckBox
        '
        Me.RevitFramesCheckBox.AutoSize = True
        Me.RevitFramesCheckBox.Enabled = False
        Me.RevitFramesCheckBox.Location = New System.Drawing.Point(23, 95)
        Me.RevitFramesCheckBox.Name = "RevitFramesCheckBox"
        Me.RevitFramesCheckBox.Size = New System.Drawing.Size(118, 17)
        Me.RevitFramesCheckBox.TabIndex = 13
        Me.RevitFramesCheckBox.Text = "No Frame Elements"
        Me.RevitFramesCheckBox.UseVisualStyleBackColor = True
        '
        'DoImportInSAPButton
        '
        Me.DoImportInSAPButton.Enabled = False
        Me.DoImportInSAPButton.Location = New System.Drawing.Point(22, 271)
        Me.DoImportInSAPButton.Name = "DoImportInSAPButton"
        Me.DoImportInSAPButton.Size = New System.Drawing.Size(141, 25)
        Me.DoImportInSAPButton.TabIndex = 4
        Me.DoImportInSAPButton.Text = "Import In SAP2000"
        Me.DoImportInSAPButton.UseVisualStyleBackColor = True
        '
        'ExrFileToImportPathTextBox
        '
        Me.ExrFileToImportPathTextBox.Location = New System.Drawing.Point(181, 25)
        Me.ExrFileToImportPathTextBox.Name = "ExrFileToImportPathTextBox"
        Me.ExrFileToImportPathTextBox.Size = New System.Drawing.Size(284, 20)
        Me.ExrFileToImportPathTextBox.TabIndex = 3
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SAPCablesCheckBox)
        Me.TabPage2.Controls.Add(Me.SAPAreaLoadsCheckBox)
        Me.TabPage2.Controls.Add(Me.SAPSolidsCheckBox)
        Me.TabPage2.Controls.Add(Me.SaveProgressBar)
        Me.TabPage2.Controls.Add(Me.LevelCutoffsCheckBox)
        Me.TabPage2.Controls.Add(Me.SAPLineLoadsCheckBox)
        Me.TabPage2.Controls.Add(Me.SAPPointLoadsCheckBox)
        Me.TabPage2.Controls.Add(Me.SAPFloorsCheckBox)
        Me.TabPage2.Controls.Add(Me.SAPWallsCheckBox)
        Me.TabPage2.Controls.Add(Me.SAPLineObjectsCheckBox)
        Me.TabPage2.Controls.Add(Me.ErrorMessageLabel)
        Me.TabPage2.Controls.Add(Me.ImportIntoRevitFilenameTextBox)
        Me.TabPage2.Controls.Add(Me.CreateEXRFileButton)
        Me.TabPage2.Controls.Add(Me.LevelsDataGridView)
        Me.TabPage2.Controls.Add(Me.SelectSAPModelButton)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(487, 340)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Into Revit"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SAPCablesCheckBox
        '
        Me.SAPCablesCheckBox.AutoSize = True
        Me.SAPCablesCheckBox.Enabled = False
        Me.SAPCablesCheckBox.Location = New System.Drawing.Point(22, 87)
        Me.SAPCablesCheckBox.Name = "SAPCablesCheckBox"
        Me.SAPCablesCheckBox.Size = New System.Drawing.Size(99, 17)
        Me.SAPCablesCheckBox.TabIndex = 25
        Me.SAPCablesCheckBox.Text = "Cable Elements"
        Me.SAPCablesCheckBox.UseVisualStyleBackColor = True
        '
        'SAPAreaLoadsCheckBox
        '
        Me.SAPAreaLoadsCheckBox.AutoSize = True
        Me.SAPAreaLoadsCheckBox.Enabled = False
        Me.SAPAreaLoadsCheckBox.Location = New System.Drawing.Point(23, 202)
        Me.SAPAreaLoadsCheckBox.Name = "SAPAreaLoadsCheckBox"
        Me.SAPAreaLoadsCheckBox.Size = New System.Drawing.Size(80, 17)
        Me.SAPAreaLoadsCheckBox.TabIndex = 24
        Me.SAPAreaLoadsCheckBox.Text = "Area Loads"
        Me.SAPAreaLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPSolidsCheckBox
        '
        Me.SAPSolidsCheckBox.AutoSize = True
        Me.SAPSolidsCheckBox.Enabled = False
        Me.SAPSolidsCheckBox.Location = New System.Drawing.Point(22, 224)
        Me.SAPSolidsCheckBox.Name = "SAPSolidsCheckBox"
        Me.SAPSolidsCheckBox.Size = New System.Drawing.Size(95, 17)
        Me.SAPSolidsCheckBox.TabIndex = 18
        Me.SAPSolidsCheckBox.Text = "Solid Elements"
        Me.SAPSolidsCheckBox.UseVisualStyleBackColor = True
        '
        'SaveProgressBar
        '
        Me.SaveProgressBar.Location = New System.Drawing.Point(20, 307)
        Me.SaveProgressBar.Name = "SaveProgressBar"
        Me.SaveProgressBar.Size = New System.Drawing.Size(141, 23)
        Me.SaveProgressBar.TabIndex = 14
        '
        'LevelCutoffsCheckBox
        '
        Me.LevelCutoffsCheckBox.AutoSize = True
        Me.LevelCutoffsCheckBox.Enabled = False
        Me.LevelCutoffsCheckBox.Location = New System.Drawing.Point(23, 247)
        Me.LevelCutoffsCheckBox.Name = "LevelCutoffsCheckBox"
        Me.LevelCutoffsCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.LevelCutoffsCheckBox.TabIndex = 13
        Me.LevelCutoffsCheckBox.Text = "Level Cutoffs"
        Me.LevelCutoffsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPLineLoadsCheckBox
        '
        Me.SAPLineLoadsCheckBox.AutoSize = True
        Me.SAPLineLoadsCheckBox.Location = New System.Drawing.Point(23, 179)
        Me.SAPLineLoadsCheckBox.Name = "SAPLineLoadsCheckBox"
        Me.SAPLineLoadsCheckBox.Size = New System.Drawing.Size(78, 17)
        Me.SAPLineLoadsCheckBox.TabIndex = 12
        Me.SAPLineLoadsCheckBox.Text = "Line Loads"
        Me.SAPLineLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPPointLoadsCheckBox
        '
        Me.SAPPointLoadsCheckBox.AutoSize = True
        Me.SAPPointLoadsCheckBox.Location = New System.Drawing.Point(23, 156)
        Me.SAPPointLoadsCheckBox.Name = "SAPPointLoadsCheckBox"
        Me.SAPPointLoadsCheckBox.Size = New System.Drawing.Size(82, 17)
        Me.SAPPointLoadsCheckBox.TabIndex = 11
        Me.SAPPointLoadsCheckBox.Text = "Point Loads"
        Me.SAPPointLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPFloorsCheckBox
        '
        Me.SAPFloorsCheckBox.AutoSize = True
        Me.SAPFloorsCheckBox.Location = New System.Drawing.Point(23, 133)
        Me.SAPFloorsCheckBox.Name = "SAPFloorsCheckBox"
        Me.SAPFloorsCheckBox.Size = New System.Drawing.Size(54, 17)
        Me.SAPFloorsCheckBox.TabIndex = 10
        Me.SAPFloorsCheckBox.Text = "Floors"
        Me.SAPFloorsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPWallsCheckBox
        '
        Me.SAPWallsCheckBox.AutoSize = True
        Me.SAPWallsCheckBox.Location = New System.Drawing.Point(23, 110)
        Me.SAPWallsCheckBox.Name = "SAPWallsCheckBox"
        Me.SAPWallsCheckBox.Size = New System.Drawing.Size(52, 17)
        Me.SAPWallsCheckBox.TabIndex = 9
        Me.SAPWallsCheckBox.Text = "Walls"
        Me.SAPWallsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPLineObjectsCheckBox
        '
        Me.SAPLineObjectsCheckBox.AutoSize = True
        Me.SAPLineObjectsCheckBox.Location = New System.Drawing.Point(23, 64)
        Me.SAPLineObjectsCheckBox.Name = "SAPLineObjectsCheckBox"
        Me.SAPLineObjectsCheckBox.Size = New System.Drawing.Size(101, 17)
        Me.SAPLineObjectsCheckBox.TabIndex = 8
        Me.SAPLineObjectsCheckBox.Text = "Frame Elements"
        Me.SAPLineObjectsCheckBox.UseVisualStyleBackColor = True
        '
        'ErrorMessageLabel
        '
        Me.ErrorMessageLabel.AutoSize = True
        Me.ErrorMessageLabel.ForeColor = System.Drawing.Color.Red
        Me.ErrorMessageLabel.Location = New System.Drawing.Point(26, 311)
        Me.ErrorMessageLabel.Name = "ErrorMessageLabel"
        Me.ErrorMessageLabel.Size = New System.Drawing.Size(29, 13)
        Me.ErrorMessageLabel.TabIndex = 7
        Me.ErrorMessageLabel.Text = "Error"
        '
        'ImportIntoRevitFilenameTextBox
        '
        Me.ImportIntoRevitFilenameTextBox.Location = New System.Drawing.Point(188, 27)
        Me.ImportIntoRevitFilenameTextBox.Name = "ImportIntoRevitFilenameTextBox"
        Me.ImportIntoRevitFilenameTextBox.Size = New System.Drawing.Size(268, 20)
        Me.ImportIntoRevitFilenameTextBox.TabIndex = 6
        '
        'CreateEXRFileButton
        '
        Me.CreateEXRFileButton.Enabled = False
        Me.CreateEXRFileButton.Location = New System.Drawing.Point(20, 275)
        Me.CreateEXRFileButton.Name = "CreateEXRFileButton"
        Me.CreateEXRFileButton.Size = New System.Drawing.Size(141, 23)
        Me.CreateEXRFileButton.TabIndex = 5
        Me.CreateEXRFileButton.Text = "Create EXR File"
        Me.CreateEXRFileButton.UseVisualStyleBackColor = True
        '
        'LevelsDataGridView
        '
        Me.LevelsDataGridView.AllowUserToAddRows = False
        Me.LevelsDataGridView.AllowUserToDeleteRows = False
        Me.LevelsDataGridView.AllowUserToResizeRows = False
        Me.LevelsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LevelsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CreateLevelColumn, Me.BelowZColumn, Me.LevelNameColumn, Me.LevelElevationColumn})
        Me.LevelsDataGridView.Location = New System.Drawing.Point(188, 61)
        Me.LevelsDataGridView.Name = "LevelsDataGridView"
        Me.LevelsDataGridView.RowHeadersVisible = False
        Me.LevelsDataGridView.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LevelsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.LevelsDataGridView.Size = New System.Drawing.Size(268, 237)
        Me.LevelsDataGridView.TabIndex = 3
        '
        'CreateLevelColumn
        '
        Me.CreateLevelColumn.HeaderText = ""
        Me.CreateLevelColumn.Name = "CreateLevelColumn"
        Me.CreateLevelColumn.Width = 20
        '
        'BelowZColumn
        '
        Me.BelowZColumn.HeaderText = "Cutoff"
        Me.BelowZColumn.Name = "BelowZColumn"
        Me.BelowZColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.BelowZColumn.Width = 80
        '
        'LevelNameColumn
        '
        Me.LevelNameColumn.HeaderText = "Level Name"
        Me.LevelNameColumn.Name = "LevelNameColumn"
        Me.LevelNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'LevelElevationColumn
        '
        Me.LevelElevationColumn.HeaderText = "Elevation"
        Me.LevelElevationColumn.Name = "LevelElevationColumn"
        Me.LevelElevationColumn.Width = 80
        Me.LevelElevationColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 367)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Form1"
        Me.Text = "SAP2000xRevit"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.SectionNamesDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.LevelsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SelectEXRFileButton As System.Windows.Forms.Button
    Friend WithEvents SelectSAPModelButton As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DoImportInSAPButton As System.Windows.Forms.Button
    Friend WithEvents ExrFileToImportPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ImportIntoRevitFilenameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CreateEXRFileButton As System.Windows.Forms.Button
    Friend WithEvents LevelsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents CreateLevelColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents BelowZColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelElevationColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents SAPLineLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPPointLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPFloorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPWallsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPLineObjectsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitLineLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitPointLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitFloorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitWallsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitFramesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LevelCutoffsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitOpeningsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SectionsFileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SectionsFileButton As System.Windows.Forms.Button
    Friend WithEvents SaveProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents SAPSolidsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RevitAreaLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPAreaLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ImportErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents SAPCablesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ReadExrProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents SectionNamesDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents RevitTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SAP2000PropertyColumn As System.Windows.Forms.DataGridViewComboBoxColumn

End Class
