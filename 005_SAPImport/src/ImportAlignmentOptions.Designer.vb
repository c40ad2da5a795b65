<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportAlignmentOptions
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
        Me.grpAlignmentProperties = New System.Windows.Forms.GroupBox
        Me.lblEastingUnit = New System.Windows.Forms.Label
        Me.lblElevationUnit = New System.Windows.Forms.Label
        Me.lblStationUnit = New System.Windows.Forms.Label
        Me.lblNorthingUnit = New System.Windows.Forms.Label
        Me.txtElevation = New System.Windows.Forms.TextBox
        Me.txtEasting = New System.Windows.Forms.TextBox
        Me.lblElevation = New System.Windows.Forms.Label
        Me.txtStation = New System.Windows.Forms.TextBox
        Me.lblStation = New System.Windows.Forms.Label
        Me.lblEasting = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.txtNorthing = New System.Windows.Forms.TextBox
        Me.lblNorthing = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpImportParameters = New System.Windows.Forms.GroupBox
        Me.lblMaxAngleUnit = New System.Windows.Forms.Label
        Me.lblMaxSegmentUnit = New System.Windows.Forms.Label
        Me.txtMaxAngle = New System.Windows.Forms.TextBox
        Me.txtMaxSegment = New System.Windows.Forms.TextBox
        Me.lblMaxAngle = New System.Windows.Forms.Label
        Me.lblMaxSegment = New System.Windows.Forms.Label
        Me.txtInputName = New System.Windows.Forms.TextBox
        Me.lblInputName = New System.Windows.Forms.Label
        Me.lblStartEastingUnit = New System.Windows.Forms.Label
        Me.lblStartNorthingUnit = New System.Windows.Forms.Label
        Me.lblStartElevationUnit = New System.Windows.Forms.Label
        Me.lblStartStationUnit = New System.Windows.Forms.Label
        Me.chkConvertToLayoutLine = New System.Windows.Forms.CheckBox
        Me.txtStartElevation = New System.Windows.Forms.TextBox
        Me.txtStartEasting = New System.Windows.Forms.TextBox
        Me.lblStartElevation = New System.Windows.Forms.Label
        Me.lblStartEasting = New System.Windows.Forms.Label
        Me.txtStartNorthing = New System.Windows.Forms.TextBox
        Me.lblStartNorthing = New System.Windows.Forms.Label
        Me.txtStartStation = New System.Windows.Forms.TextBox
        Me.lblStartStation = New System.Windows.Forms.Label
        Me.rdbNorthY = New System.Windows.Forms.RadioButton
        Me.rdbNorthX = New System.Windows.Forms.RadioButton
        Me.lblNorthDirection = New System.Windows.Forms.Label
        Me.lblCoordinateSystem = New System.Windows.Forms.Label
        Me.cboCoordinateSystem = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.grpAlignmentProperties.SuspendLayout()
        Me.grpImportParameters.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpAlignmentProperties
        '
        Me.grpAlignmentProperties.Controls.Add(Me.lblEastingUnit)
        Me.grpAlignmentProperties.Controls.Add(Me.lblElevationUnit)
        Me.grpAlignmentProperties.Controls.Add(Me.lblStationUnit)
        Me.grpAlignmentProperties.Controls.Add(Me.lblNorthingUnit)
        Me.grpAlignmentProperties.Controls.Add(Me.txtElevation)
        Me.grpAlignmentProperties.Controls.Add(Me.txtEasting)
        Me.grpAlignmentProperties.Controls.Add(Me.lblElevation)
        Me.grpAlignmentProperties.Controls.Add(Me.txtStation)
        Me.grpAlignmentProperties.Controls.Add(Me.lblStation)
        Me.grpAlignmentProperties.Controls.Add(Me.lblEasting)
        Me.grpAlignmentProperties.Controls.Add(Me.txtName)
        Me.grpAlignmentProperties.Controls.Add(Me.lblName)
        Me.grpAlignmentProperties.Controls.Add(Me.txtNorthing)
        Me.grpAlignmentProperties.Controls.Add(Me.lblNorthing)
        Me.grpAlignmentProperties.Location = New System.Drawing.Point(11, 14)
        Me.grpAlignmentProperties.Name = "grpAlignmentProperties"
        Me.grpAlignmentProperties.Size = New System.Drawing.Size(493, 107)
        Me.grpAlignmentProperties.TabIndex = 0
        Me.grpAlignmentProperties.TabStop = False
        Me.grpAlignmentProperties.Text = "Alignment Properties"
        '
        'lblEastingUnit
        '
        Me.lblEastingUnit.AutoSize = True
        Me.lblEastingUnit.Location = New System.Drawing.Point(457, 53)
        Me.lblEastingUnit.Name = "lblEastingUnit"
        Me.lblEastingUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblEastingUnit.TabIndex = 13
        '
        'lblElevationUnit
        '
        Me.lblElevationUnit.AutoSize = True
        Me.lblElevationUnit.Location = New System.Drawing.Point(457, 81)
        Me.lblElevationUnit.Name = "lblElevationUnit"
        Me.lblElevationUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblElevationUnit.TabIndex = 12
        '
        'lblStationUnit
        '
        Me.lblStationUnit.AutoSize = True
        Me.lblStationUnit.Location = New System.Drawing.Point(241, 81)
        Me.lblStationUnit.Name = "lblStationUnit"
        Me.lblStationUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblStationUnit.TabIndex = 11
        '
        'lblNorthingUnit
        '
        Me.lblNorthingUnit.AutoSize = True
        Me.lblNorthingUnit.Location = New System.Drawing.Point(241, 53)
        Me.lblNorthingUnit.Name = "lblNorthingUnit"
        Me.lblNorthingUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblNorthingUnit.TabIndex = 10
        '
        'txtElevation
        '
        Me.txtElevation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtElevation.Location = New System.Drawing.Point(351, 81)
        Me.txtElevation.Name = "txtElevation"
        Me.txtElevation.ReadOnly = True
        Me.txtElevation.Size = New System.Drawing.Size(100, 13)
        Me.txtElevation.TabIndex = 9
        Me.txtElevation.TabStop = False
        Me.txtElevation.Text = "Not Specified"
        '
        'txtEasting
        '
        Me.txtEasting.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtEasting.Location = New System.Drawing.Point(351, 53)
        Me.txtEasting.Name = "txtEasting"
        Me.txtEasting.ReadOnly = True
        Me.txtEasting.Size = New System.Drawing.Size(100, 13)
        Me.txtEasting.TabIndex = 7
        Me.txtEasting.TabStop = False
        '
        'lblElevation
        '
        Me.lblElevation.AutoSize = True
        Me.lblElevation.Location = New System.Drawing.Point(284, 81)
        Me.lblElevation.Name = "lblElevation"
        Me.lblElevation.Size = New System.Drawing.Size(51, 13)
        Me.lblElevation.TabIndex = 8
        Me.lblElevation.Text = "Elevation"
        '
        'txtStation
        '
        Me.txtStation.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtStation.Location = New System.Drawing.Point(135, 81)
        Me.txtStation.Name = "txtStation"
        Me.txtStation.ReadOnly = True
        Me.txtStation.Size = New System.Drawing.Size(100, 13)
        Me.txtStation.TabIndex = 3
        Me.txtStation.TabStop = False
        '
        'lblStation
        '
        Me.lblStation.AutoSize = True
        Me.lblStation.Location = New System.Drawing.Point(16, 81)
        Me.lblStation.Name = "lblStation"
        Me.lblStation.Size = New System.Drawing.Size(65, 13)
        Me.lblStation.TabIndex = 2
        Me.lblStation.Text = "Start Station"
        '
        'lblEasting
        '
        Me.lblEasting.AutoSize = True
        Me.lblEasting.Location = New System.Drawing.Point(284, 53)
        Me.lblEasting.Name = "lblEasting"
        Me.lblEasting.Size = New System.Drawing.Size(42, 13)
        Me.lblEasting.TabIndex = 6
        Me.lblEasting.Text = "Easting"
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtName.Location = New System.Drawing.Point(135, 25)
        Me.txtName.Name = "txtName"
        Me.txtName.ReadOnly = True
        Me.txtName.Size = New System.Drawing.Size(325, 13)
        Me.txtName.TabIndex = 1
        Me.txtName.TabStop = False
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(16, 25)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(35, 13)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name"
        '
        'txtNorthing
        '
        Me.txtNorthing.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtNorthing.Location = New System.Drawing.Point(135, 53)
        Me.txtNorthing.Name = "txtNorthing"
        Me.txtNorthing.ReadOnly = True
        Me.txtNorthing.Size = New System.Drawing.Size(100, 13)
        Me.txtNorthing.TabIndex = 5
        Me.txtNorthing.TabStop = False
        '
        'lblNorthing
        '
        Me.lblNorthing.AutoSize = True
        Me.lblNorthing.Location = New System.Drawing.Point(16, 53)
        Me.lblNorthing.Name = "lblNorthing"
        Me.lblNorthing.Size = New System.Drawing.Size(47, 13)
        Me.lblNorthing.TabIndex = 4
        Me.lblNorthing.Text = "Northing"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(171, 350)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(288, 350)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'grpImportParameters
        '
        Me.grpImportParameters.Controls.Add(Me.lblMaxAngleUnit)
        Me.grpImportParameters.Controls.Add(Me.lblMaxSegmentUnit)
        Me.grpImportParameters.Controls.Add(Me.txtMaxAngle)
        Me.grpImportParameters.Controls.Add(Me.txtMaxSegment)
        Me.grpImportParameters.Controls.Add(Me.lblMaxAngle)
        Me.grpImportParameters.Controls.Add(Me.lblMaxSegment)
        Me.grpImportParameters.Controls.Add(Me.txtInputName)
        Me.grpImportParameters.Controls.Add(Me.lblInputName)
        Me.grpImportParameters.Controls.Add(Me.lblStartEastingUnit)
        Me.grpImportParameters.Controls.Add(Me.lblStartNorthingUnit)
        Me.grpImportParameters.Controls.Add(Me.lblStartElevationUnit)
        Me.grpImportParameters.Controls.Add(Me.lblStartStationUnit)
        Me.grpImportParameters.Controls.Add(Me.chkConvertToLayoutLine)
        Me.grpImportParameters.Controls.Add(Me.txtStartElevation)
        Me.grpImportParameters.Controls.Add(Me.txtStartEasting)
        Me.grpImportParameters.Controls.Add(Me.lblStartElevation)
        Me.grpImportParameters.Controls.Add(Me.lblStartEasting)
        Me.grpImportParameters.Controls.Add(Me.txtStartNorthing)
        Me.grpImportParameters.Controls.Add(Me.lblStartNorthing)
        Me.grpImportParameters.Controls.Add(Me.txtStartStation)
        Me.grpImportParameters.Controls.Add(Me.lblStartStation)
        Me.grpImportParameters.Controls.Add(Me.rdbNorthY)
        Me.grpImportParameters.Controls.Add(Me.rdbNorthX)
        Me.grpImportParameters.Controls.Add(Me.lblNorthDirection)
        Me.grpImportParameters.Controls.Add(Me.lblCoordinateSystem)
        Me.grpImportParameters.Controls.Add(Me.cboCoordinateSystem)
        Me.grpImportParameters.Location = New System.Drawing.Point(11, 127)
        Me.grpImportParameters.Name = "grpImportParameters"
        Me.grpImportParameters.Size = New System.Drawing.Size(493, 205)
        Me.grpImportParameters.TabIndex = 6
        Me.grpImportParameters.TabStop = False
        Me.grpImportParameters.Text = "Import Parameters"
        '
        'lblMaxAngleUnit
        '
        Me.lblMaxAngleUnit.AutoSize = True
        Me.lblMaxAngleUnit.Location = New System.Drawing.Point(241, 173)
        Me.lblMaxAngleUnit.Name = "lblMaxAngleUnit"
        Me.lblMaxAngleUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblMaxAngleUnit.TabIndex = 7
        '
        'lblMaxSegmentUnit
        '
        Me.lblMaxSegmentUnit.AutoSize = True
        Me.lblMaxSegmentUnit.Location = New System.Drawing.Point(241, 144)
        Me.lblMaxSegmentUnit.Name = "lblMaxSegmentUnit"
        Me.lblMaxSegmentUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblMaxSegmentUnit.TabIndex = 7
        '
        'txtMaxAngle
        '
        Me.txtMaxAngle.Location = New System.Drawing.Point(135, 170)
        Me.txtMaxAngle.Name = "txtMaxAngle"
        Me.txtMaxAngle.Size = New System.Drawing.Size(100, 20)
        Me.txtMaxAngle.TabIndex = 9
        '
        'txtMaxSegment
        '
        Me.txtMaxSegment.Location = New System.Drawing.Point(135, 141)
        Me.txtMaxSegment.Name = "txtMaxSegment"
        Me.txtMaxSegment.Size = New System.Drawing.Size(100, 20)
        Me.txtMaxSegment.TabIndex = 8
        '
        'lblMaxAngle
        '
        Me.lblMaxAngle.AutoSize = True
        Me.lblMaxAngle.Location = New System.Drawing.Point(16, 173)
        Me.lblMaxAngle.Name = "lblMaxAngle"
        Me.lblMaxAngle.Size = New System.Drawing.Size(112, 13)
        Me.lblMaxAngle.TabIndex = 27
        Me.lblMaxAngle.Text = "Max Subtended Angle"
        '
        'lblMaxSegment
        '
        Me.lblMaxSegment.AutoSize = True
        Me.lblMaxSegment.Location = New System.Drawing.Point(16, 144)
        Me.lblMaxSegment.Name = "lblMaxSegment"
        Me.lblMaxSegment.Size = New System.Drawing.Size(108, 13)
        Me.lblMaxSegment.TabIndex = 26
        Me.lblMaxSegment.Text = "Max Segment Length"
        '
        'txtInputName
        '
        Me.txtInputName.Location = New System.Drawing.Point(135, 23)
        Me.txtInputName.Name = "txtInputName"
        Me.txtInputName.Size = New System.Drawing.Size(325, 20)
        Me.txtInputName.TabIndex = 0
        '
        'lblInputName
        '
        Me.lblInputName.AutoSize = True
        Me.lblInputName.Location = New System.Drawing.Point(16, 26)
        Me.lblInputName.Name = "lblInputName"
        Me.lblInputName.Size = New System.Drawing.Size(35, 13)
        Me.lblInputName.TabIndex = 24
        Me.lblInputName.Text = "Name"
        '
        'lblStartEastingUnit
        '
        Me.lblStartEastingUnit.AutoSize = True
        Me.lblStartEastingUnit.Location = New System.Drawing.Point(457, 85)
        Me.lblStartEastingUnit.Name = "lblStartEastingUnit"
        Me.lblStartEastingUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblStartEastingUnit.TabIndex = 23
        '
        'lblStartNorthingUnit
        '
        Me.lblStartNorthingUnit.AutoSize = True
        Me.lblStartNorthingUnit.Location = New System.Drawing.Point(241, 85)
        Me.lblStartNorthingUnit.Name = "lblStartNorthingUnit"
        Me.lblStartNorthingUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblStartNorthingUnit.TabIndex = 22
        '
        'lblStartElevationUnit
        '
        Me.lblStartElevationUnit.AutoSize = True
        Me.lblStartElevationUnit.Location = New System.Drawing.Point(241, 115)
        Me.lblStartElevationUnit.Name = "lblStartElevationUnit"
        Me.lblStartElevationUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblStartElevationUnit.TabIndex = 21
        '
        'lblStartStationUnit
        '
        Me.lblStartStationUnit.AutoSize = True
        Me.lblStartStationUnit.Location = New System.Drawing.Point(457, 115)
        Me.lblStartStationUnit.Name = "lblStartStationUnit"
        Me.lblStartStationUnit.Size = New System.Drawing.Size(0, 13)
        Me.lblStartStationUnit.TabIndex = 7
        '
        'chkConvertToLayoutLine
        '
        Me.chkConvertToLayoutLine.AutoSize = True
        Me.chkConvertToLayoutLine.Location = New System.Drawing.Point(277, 172)
        Me.chkConvertToLayoutLine.Name = "chkConvertToLayoutLine"
        Me.chkConvertToLayoutLine.Size = New System.Drawing.Size(166, 17)
        Me.chkConvertToLayoutLine.TabIndex = 10
        Me.chkConvertToLayoutLine.Text = "Convert to Bridge Layout Line"
        Me.chkConvertToLayoutLine.UseVisualStyleBackColor = True
        '
        'txtStartElevation
        '
        Me.txtStartElevation.Location = New System.Drawing.Point(135, 112)
        Me.txtStartElevation.Name = "txtStartElevation"
        Me.txtStartElevation.Size = New System.Drawing.Size(100, 20)
        Me.txtStartElevation.TabIndex = 6
        Me.txtStartElevation.Text = "0"
        '
        'txtStartEasting
        '
        Me.txtStartEasting.Location = New System.Drawing.Point(351, 82)
        Me.txtStartEasting.Name = "txtStartEasting"
        Me.txtStartEasting.Size = New System.Drawing.Size(100, 20)
        Me.txtStartEasting.TabIndex = 5
        '
        'lblStartElevation
        '
        Me.lblStartElevation.AutoSize = True
        Me.lblStartElevation.Location = New System.Drawing.Point(16, 115)
        Me.lblStartElevation.Name = "lblStartElevation"
        Me.lblStartElevation.Size = New System.Drawing.Size(76, 13)
        Me.lblStartElevation.TabIndex = 19
        Me.lblStartElevation.Text = "Start Elevation"
        '
        'lblStartEasting
        '
        Me.lblStartEasting.AutoSize = True
        Me.lblStartEasting.Location = New System.Drawing.Point(274, 85)
        Me.lblStartEasting.Name = "lblStartEasting"
        Me.lblStartEasting.Size = New System.Drawing.Size(67, 13)
        Me.lblStartEasting.TabIndex = 17
        Me.lblStartEasting.Text = "Start Easting"
        '
        'txtStartNorthing
        '
        Me.txtStartNorthing.Location = New System.Drawing.Point(135, 82)
        Me.txtStartNorthing.Name = "txtStartNorthing"
        Me.txtStartNorthing.Size = New System.Drawing.Size(100, 20)
        Me.txtStartNorthing.TabIndex = 4
        '
        'lblStartNorthing
        '
        Me.lblStartNorthing.AutoSize = True
        Me.lblStartNorthing.Location = New System.Drawing.Point(16, 85)
        Me.lblStartNorthing.Name = "lblStartNorthing"
        Me.lblStartNorthing.Size = New System.Drawing.Size(72, 13)
        Me.lblStartNorthing.TabIndex = 15
        Me.lblStartNorthing.Text = "Start Northing"
        '
        'txtStartStation
        '
        Me.txtStartStation.Location = New System.Drawing.Point(351, 112)
        Me.txtStartStation.Name = "txtStartStation"
        Me.txtStartStation.ReadOnly = True
        Me.txtStartStation.Size = New System.Drawing.Size(100, 20)
        Me.txtStartStation.TabIndex = 7
        '
        'lblStartStation
        '
        Me.lblStartStation.AutoSize = True
        Me.lblStartStation.Location = New System.Drawing.Point(274, 115)
        Me.lblStartStation.Name = "lblStartStation"
        Me.lblStartStation.Size = New System.Drawing.Size(65, 13)
        Me.lblStartStation.TabIndex = 13
        Me.lblStartStation.Text = "Start Station"
        '
        'rdbNorthY
        '
        Me.rdbNorthY.AutoSize = True
        Me.rdbNorthY.Checked = True
        Me.rdbNorthY.Location = New System.Drawing.Point(438, 53)
        Me.rdbNorthY.Name = "rdbNorthY"
        Me.rdbNorthY.Size = New System.Drawing.Size(32, 17)
        Me.rdbNorthY.TabIndex = 3
        Me.rdbNorthY.TabStop = True
        Me.rdbNorthY.Text = "Y"
        Me.rdbNorthY.UseVisualStyleBackColor = True
        '
        'rdbNorthX
        '
        Me.rdbNorthX.AutoSize = True
        Me.rdbNorthX.Location = New System.Drawing.Point(385, 53)
        Me.rdbNorthX.Name = "rdbNorthX"
        Me.rdbNorthX.Size = New System.Drawing.Size(32, 17)
        Me.rdbNorthX.TabIndex = 2
        Me.rdbNorthX.Text = "X"
        Me.rdbNorthX.UseVisualStyleBackColor = True
        '
        'lblNorthDirection
        '
        Me.lblNorthDirection.AutoSize = True
        Me.lblNorthDirection.Location = New System.Drawing.Point(274, 55)
        Me.lblNorthDirection.Name = "lblNorthDirection"
        Me.lblNorthDirection.Size = New System.Drawing.Size(78, 13)
        Me.lblNorthDirection.TabIndex = 10
        Me.lblNorthDirection.Text = "North Direction"
        '
        'lblCoordinateSystem
        '
        Me.lblCoordinateSystem.AutoSize = True
        Me.lblCoordinateSystem.Location = New System.Drawing.Point(16, 55)
        Me.lblCoordinateSystem.Name = "lblCoordinateSystem"
        Me.lblCoordinateSystem.Size = New System.Drawing.Size(95, 13)
        Me.lblCoordinateSystem.TabIndex = 8
        Me.lblCoordinateSystem.Text = "Coordinate System"
        '
        'cboCoordinateSystem
        '
        Me.cboCoordinateSystem.FormattingEnabled = True
        Me.cboCoordinateSystem.Location = New System.Drawing.Point(135, 52)
        Me.cboCoordinateSystem.Name = "cboCoordinateSystem"
        Me.cboCoordinateSystem.Size = New System.Drawing.Size(100, 21)
        Me.cboCoordinateSystem.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Controls.Add(Me.btnOK)
        Me.GroupBox1.Controls.Add(Me.grpImportParameters)
        Me.GroupBox1.Controls.Add(Me.grpAlignmentProperties)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(516, 392)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'ImportAlignmentOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(530, 404)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportAlignmentOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LandXML Alignment Import Parameters"
        Me.TopMost = True
        Me.grpAlignmentProperties.ResumeLayout(False)
        Me.grpAlignmentProperties.PerformLayout()
        Me.grpImportParameters.ResumeLayout(False)
        Me.grpImportParameters.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpAlignmentProperties As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtStation As System.Windows.Forms.TextBox
    Friend WithEvents lblStation As System.Windows.Forms.Label
    Friend WithEvents txtNorthing As System.Windows.Forms.TextBox
    Friend WithEvents lblNorthing As System.Windows.Forms.Label
    Friend WithEvents txtEasting As System.Windows.Forms.TextBox
    Friend WithEvents lblEasting As System.Windows.Forms.Label
    Friend WithEvents txtElevation As System.Windows.Forms.TextBox
    Friend WithEvents lblElevation As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpImportParameters As System.Windows.Forms.GroupBox
    Friend WithEvents lblCoordinateSystem As System.Windows.Forms.Label
    Friend WithEvents cboCoordinateSystem As System.Windows.Forms.ComboBox
    Friend WithEvents rdbNorthY As System.Windows.Forms.RadioButton
    Friend WithEvents rdbNorthX As System.Windows.Forms.RadioButton
    Friend WithEvents lblNorthDirection As System.Windows.Forms.Label
    Friend WithEvents txtStartElevation As System.Windows.Forms.TextBox
    Friend WithEvents txtStartEasting As System.Windows.Forms.TextBox
    Friend WithEvents lblStartElevation As System.Windows.Forms.Label
    Friend WithEvents lblStartEasting As System.Windows.Forms.Label
    Friend WithEvents txtStartNorthing As System.Windows.Forms.TextBox
    Friend WithEvents lblStartNorthing As System.Windows.Forms.Label
    Friend WithEvents txtStartStation As System.Windows.Forms.TextBox
    Friend WithEvents lblStartStation As System.Windows.Forms.Label
    Friend WithEvents chkConvertToLayoutLine As System.Windows.Forms.CheckBox
    Friend WithEvents lblStartStationUnit As System.Windows.Forms.Label
    Friend WithEvents lblStartEastingUnit As System.Windows.Forms.Label
    Friend WithEvents lblStartNorthingUnit As System.Windows.Forms.Label
    Friend WithEvents lblStartElevationUnit As System.Windows.Forms.Label
    Friend WithEvents txtInputName As System.Windows.Forms.TextBox
    Friend WithEvents lblInputName As System.Windows.Forms.Label
    Friend WithEvents lblMaxAngle As System.Windows.Forms.Label
    Friend WithEvents lblMaxSegment As System.Windows.Forms.Label
    Friend WithEvents txtMaxAngle As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxSegment As System.Windows.Forms.TextBox
    Friend WithEvents lblMaxAngleUnit As System.Windows.Forms.Label
    Friend WithEvents lblMaxSegmentUnit As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblEastingUnit As System.Windows.Forms.Label
    Friend WithEvents lblElevationUnit As System.Windows.Forms.Label
    Friend WithEvents lblStationUnit As System.Windows.Forms.Label
    Friend WithEvents lblNorthingUnit As System.Windows.Forms.Label
End Class
