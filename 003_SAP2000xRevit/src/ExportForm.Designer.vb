<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportForm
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
        Me.LevelCutoffsCheckBox = New System.Windows.Forms.CheckBox
        Me.SaveAsButton = New System.Windows.Forms.Button
        Me.grpBox = New System.Windows.Forms.GroupBox
        Me.MetricCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPFloorsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPWallsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPCablesCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPAreaLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPSolidsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPLineLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPPointLoadsCheckBox = New System.Windows.Forms.CheckBox
        Me.SAPLineObjectsCheckBox = New System.Windows.Forms.CheckBox
        Me.LevelsDataGridView = New System.Windows.Forms.DataGridView
        Me.grpBoxMain = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.grpBoxFile = New System.Windows.Forms.GroupBox
        Me.ErrorMessageLabel = New System.Windows.Forms.Label
        Me.ExrFilename = New System.Windows.Forms.Label
        Me.SaveProgressBar = New System.Windows.Forms.ProgressBar
        Me.cmdOK = New System.Windows.Forms.Button
        Me.CreateLevelColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.BelowZColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LevelNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LevelElevationColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.grpBox.SuspendLayout()
        CType(Me.LevelsDataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxMain.SuspendLayout()
        Me.grpBoxFile.SuspendLayout()
        Me.SuspendLayout()
        '
        'LevelCutoffsCheckBox
        '
        Me.LevelCutoffsCheckBox.AutoSize = True
        Me.LevelCutoffsCheckBox.Enabled = False
        Me.LevelCutoffsCheckBox.Location = New System.Drawing.Point(175, 219)
        Me.LevelCutoffsCheckBox.Name = "LevelCutoffsCheckBox"
        Me.LevelCutoffsCheckBox.Size = New System.Drawing.Size(88, 17)
        Me.LevelCutoffsCheckBox.TabIndex = 47
        Me.LevelCutoffsCheckBox.Text = "Level Cutoffs"
        Me.LevelCutoffsCheckBox.UseVisualStyleBackColor = True
        Me.LevelCutoffsCheckBox.Visible = False
        '
        'SaveAsButton
        '
        Me.SaveAsButton.Location = New System.Drawing.Point(392, 20)
        Me.SaveAsButton.Name = "SaveAsButton"
        Me.SaveAsButton.Size = New System.Drawing.Size(77, 23)
        Me.SaveAsButton.TabIndex = 40
        Me.SaveAsButton.Text = "Browse ..."
        Me.SaveAsButton.UseVisualStyleBackColor = True
        '
        'grpBox
        '
        Me.grpBox.Controls.Add(Me.MetricCheckBox)
        Me.grpBox.Controls.Add(Me.LevelCutoffsCheckBox)
        Me.grpBox.Controls.Add(Me.SAPFloorsCheckBox)
        Me.grpBox.Controls.Add(Me.SAPWallsCheckBox)
        Me.grpBox.Controls.Add(Me.SAPCablesCheckBox)
        Me.grpBox.Controls.Add(Me.SAPAreaLoadsCheckBox)
        Me.grpBox.Controls.Add(Me.SAPSolidsCheckBox)
        Me.grpBox.Controls.Add(Me.SAPLineLoadsCheckBox)
        Me.grpBox.Controls.Add(Me.SAPPointLoadsCheckBox)
        Me.grpBox.Controls.Add(Me.SAPLineObjectsCheckBox)
        Me.grpBox.Controls.Add(Me.LevelsDataGridView)
        Me.grpBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpBox.Location = New System.Drawing.Point(15, 12)
        Me.grpBox.Name = "grpBox"
        Me.grpBox.Size = New System.Drawing.Size(486, 256)
        Me.grpBox.TabIndex = 55
        Me.grpBox.TabStop = False
        Me.grpBox.Text = "Export"
        '
        'MetricCheckBox
        '
        Me.MetricCheckBox.AutoSize = True
        Me.MetricCheckBox.Enabled = False
        Me.MetricCheckBox.Location = New System.Drawing.Point(16, 216)
        Me.MetricCheckBox.Name = "MetricCheckBox"
        Me.MetricCheckBox.Size = New System.Drawing.Size(55, 17)
        Me.MetricCheckBox.TabIndex = 64
        Me.MetricCheckBox.Text = "Metric"
        Me.MetricCheckBox.UseVisualStyleBackColor = True
        '
        'SAPFloorsCheckBox
        '
        Me.SAPFloorsCheckBox.AutoSize = True
        Me.SAPFloorsCheckBox.Location = New System.Drawing.Point(16, 96)
        Me.SAPFloorsCheckBox.Name = "SAPFloorsCheckBox"
        Me.SAPFloorsCheckBox.Size = New System.Drawing.Size(54, 17)
        Me.SAPFloorsCheckBox.TabIndex = 63
        Me.SAPFloorsCheckBox.Text = "Floors"
        Me.SAPFloorsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPWallsCheckBox
        '
        Me.SAPWallsCheckBox.AutoSize = True
        Me.SAPWallsCheckBox.Location = New System.Drawing.Point(16, 72)
        Me.SAPWallsCheckBox.Name = "SAPWallsCheckBox"
        Me.SAPWallsCheckBox.Size = New System.Drawing.Size(52, 17)
        Me.SAPWallsCheckBox.TabIndex = 62
        Me.SAPWallsCheckBox.Text = "Walls"
        Me.SAPWallsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPCablesCheckBox
        '
        Me.SAPCablesCheckBox.AutoSize = True
        Me.SAPCablesCheckBox.Enabled = False
        Me.SAPCablesCheckBox.Location = New System.Drawing.Point(16, 48)
        Me.SAPCablesCheckBox.Name = "SAPCablesCheckBox"
        Me.SAPCablesCheckBox.Size = New System.Drawing.Size(99, 17)
        Me.SAPCablesCheckBox.TabIndex = 61
        Me.SAPCablesCheckBox.Text = "Cable Elements"
        Me.SAPCablesCheckBox.UseVisualStyleBackColor = True
        '
        'SAPAreaLoadsCheckBox
        '
        Me.SAPAreaLoadsCheckBox.AutoSize = True
        Me.SAPAreaLoadsCheckBox.Enabled = False
        Me.SAPAreaLoadsCheckBox.Location = New System.Drawing.Point(16, 168)
        Me.SAPAreaLoadsCheckBox.Name = "SAPAreaLoadsCheckBox"
        Me.SAPAreaLoadsCheckBox.Size = New System.Drawing.Size(80, 17)
        Me.SAPAreaLoadsCheckBox.TabIndex = 60
        Me.SAPAreaLoadsCheckBox.Text = "Area Loads"
        Me.SAPAreaLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPSolidsCheckBox
        '
        Me.SAPSolidsCheckBox.AutoSize = True
        Me.SAPSolidsCheckBox.Enabled = False
        Me.SAPSolidsCheckBox.Location = New System.Drawing.Point(16, 192)
        Me.SAPSolidsCheckBox.Name = "SAPSolidsCheckBox"
        Me.SAPSolidsCheckBox.Size = New System.Drawing.Size(95, 17)
        Me.SAPSolidsCheckBox.TabIndex = 59
        Me.SAPSolidsCheckBox.Text = "Solid Elements"
        Me.SAPSolidsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPLineLoadsCheckBox
        '
        Me.SAPLineLoadsCheckBox.AutoSize = True
        Me.SAPLineLoadsCheckBox.Location = New System.Drawing.Point(16, 144)
        Me.SAPLineLoadsCheckBox.Name = "SAPLineLoadsCheckBox"
        Me.SAPLineLoadsCheckBox.Size = New System.Drawing.Size(78, 17)
        Me.SAPLineLoadsCheckBox.TabIndex = 58
        Me.SAPLineLoadsCheckBox.Text = "Line Loads"
        Me.SAPLineLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPPointLoadsCheckBox
        '
        Me.SAPPointLoadsCheckBox.AutoSize = True
        Me.SAPPointLoadsCheckBox.Location = New System.Drawing.Point(16, 120)
        Me.SAPPointLoadsCheckBox.Name = "SAPPointLoadsCheckBox"
        Me.SAPPointLoadsCheckBox.Size = New System.Drawing.Size(82, 17)
        Me.SAPPointLoadsCheckBox.TabIndex = 57
        Me.SAPPointLoadsCheckBox.Text = "Point Loads"
        Me.SAPPointLoadsCheckBox.UseVisualStyleBackColor = True
        '
        'SAPLineObjectsCheckBox
        '
        Me.SAPLineObjectsCheckBox.AutoSize = True
        Me.SAPLineObjectsCheckBox.Location = New System.Drawing.Point(16, 24)
        Me.SAPLineObjectsCheckBox.Name = "SAPLineObjectsCheckBox"
        Me.SAPLineObjectsCheckBox.Size = New System.Drawing.Size(101, 17)
        Me.SAPLineObjectsCheckBox.TabIndex = 56
        Me.SAPLineObjectsCheckBox.Text = "Frame Elements"
        Me.SAPLineObjectsCheckBox.UseVisualStyleBackColor = True
        '
        'LevelsDataGridView
        '
        Me.LevelsDataGridView.AllowUserToAddRows = False
        Me.LevelsDataGridView.AllowUserToDeleteRows = False
        Me.LevelsDataGridView.AllowUserToResizeRows = False
        Me.LevelsDataGridView.BackgroundColor = System.Drawing.Color.White
        Me.LevelsDataGridView.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LevelsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LevelsDataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CreateLevelColumn, Me.BelowZColumn, Me.LevelNameColumn, Me.LevelElevationColumn})
        Me.LevelsDataGridView.Location = New System.Drawing.Point(165, 24)
        Me.LevelsDataGridView.Name = "LevelsDataGridView"
        Me.LevelsDataGridView.RowHeadersVisible = False
        Me.LevelsDataGridView.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LevelsDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.LevelsDataGridView.Size = New System.Drawing.Size(304, 215)
        Me.LevelsDataGridView.TabIndex = 55
        '
        'grpBoxMain
        '
        Me.grpBoxMain.Controls.Add(Me.cmdCancel)
        Me.grpBoxMain.Controls.Add(Me.grpBoxFile)
        Me.grpBoxMain.Controls.Add(Me.cmdOK)
        Me.grpBoxMain.Controls.Add(Me.grpBox)
        Me.grpBoxMain.Location = New System.Drawing.Point(8, 8)
        Me.grpBoxMain.Name = "grpBoxMain"
        Me.grpBoxMain.Size = New System.Drawing.Size(516, 390)
        Me.grpBoxMain.TabIndex = 56
        Me.grpBoxMain.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(281, 359)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(68, 23)
        Me.cmdCancel.TabIndex = 59
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'grpBoxFile
        '
        Me.grpBoxFile.Controls.Add(Me.ErrorMessageLabel)
        Me.grpBoxFile.Controls.Add(Me.ExrFilename)
        Me.grpBoxFile.Controls.Add(Me.SaveProgressBar)
        Me.grpBoxFile.Controls.Add(Me.SaveAsButton)
        Me.grpBoxFile.Location = New System.Drawing.Point(15, 274)
        Me.grpBoxFile.Name = "grpBoxFile"
        Me.grpBoxFile.Size = New System.Drawing.Size(486, 79)
        Me.grpBoxFile.TabIndex = 57
        Me.grpBoxFile.TabStop = False
        Me.grpBoxFile.Text = "Save Revit Structure .exr File"
        '
        'ErrorMessageLabel
        '
        Me.ErrorMessageLabel.AutoSize = True
        Me.ErrorMessageLabel.Location = New System.Drawing.Point(193, 68)
        Me.ErrorMessageLabel.Name = "ErrorMessageLabel"
        Me.ErrorMessageLabel.Size = New System.Drawing.Size(0, 13)
        Me.ErrorMessageLabel.TabIndex = 50
        '
        'ExrFilename
        '
        Me.ExrFilename.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ExrFilename.Location = New System.Drawing.Point(16, 22)
        Me.ExrFilename.Name = "ExrFilename"
        Me.ExrFilename.Size = New System.Drawing.Size(356, 21)
        Me.ExrFilename.TabIndex = 49
        '
        'SaveProgressBar
        '
        Me.SaveProgressBar.Location = New System.Drawing.Point(16, 46)
        Me.SaveProgressBar.Name = "SaveProgressBar"
        Me.SaveProgressBar.Size = New System.Drawing.Size(453, 23)
        Me.SaveProgressBar.TabIndex = 48
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(167, 359)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(68, 23)
        Me.cmdOK.TabIndex = 56
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'CreateLevelColumn
        '
        Me.CreateLevelColumn.HeaderText = ""
        Me.CreateLevelColumn.Name = "CreateLevelColumn"
        Me.CreateLevelColumn.ToolTipText = "All data will be exported to the selected Levels"
        Me.CreateLevelColumn.Width = 20
        '
        'BelowZColumn
        '
        Me.BelowZColumn.HeaderText = "Cutoff"
        Me.BelowZColumn.Name = "BelowZColumn"
        Me.BelowZColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.BelowZColumn.ToolTipText = "Maximum Z coordinate exported for each Level"
        Me.BelowZColumn.Width = 80
        '
        'LevelNameColumn
        '
        Me.LevelNameColumn.HeaderText = "Level Name"
        Me.LevelNameColumn.Name = "LevelNameColumn"
        Me.LevelNameColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LevelNameColumn.ToolTipText = "Name for each Level"
        '
        'LevelElevationColumn
        '
        Me.LevelElevationColumn.HeaderText = "Elevation"
        Me.LevelElevationColumn.Name = "LevelElevationColumn"
        Me.LevelElevationColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.LevelElevationColumn.ToolTipText = "Reference (not minimum) Z coordinate for each Level"
        Me.LevelElevationColumn.Width = 80
        '
        'ExportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(533, 405)
        Me.Controls.Add(Me.grpBoxMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportForm"
        Me.Text = "Export Revit Structrue .exr File"
        Me.grpBox.ResumeLayout(False)
        Me.grpBox.PerformLayout()
        CType(Me.LevelsDataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxMain.ResumeLayout(False)
        Me.grpBoxFile.ResumeLayout(False)
        Me.grpBoxFile.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LevelCutoffsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SaveAsButton As System.Windows.Forms.Button
    Friend WithEvents grpBox As System.Windows.Forms.GroupBox
    Friend WithEvents MetricCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPFloorsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPWallsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPCablesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPAreaLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPSolidsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPLineLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPPointLoadsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SAPLineObjectsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LevelsDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents grpBoxMain As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpBoxFile As System.Windows.Forms.GroupBox
    Friend WithEvents ExrFilename As System.Windows.Forms.Label
    Friend WithEvents SaveProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ErrorMessageLabel As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents CreateLevelColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents BelowZColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LevelElevationColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
