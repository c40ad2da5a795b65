<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fPropGrid
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdButton6 = New System.Windows.Forms.Button()
        Me.cmdButton5 = New System.Windows.Forms.Button()
        Me.cmdButton4 = New System.Windows.Forms.Button()
        Me.cmdButton3 = New System.Windows.Forms.Button()
        Me.cmdButton2 = New System.Windows.Forms.Button()
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.cmdButton1 = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdButton6)
        Me.GroupBox1.Controls.Add(Me.cmdButton5)
        Me.GroupBox1.Controls.Add(Me.cmdButton4)
        Me.GroupBox1.Controls.Add(Me.cmdButton3)
        Me.GroupBox1.Controls.Add(Me.cmdButton2)
        Me.GroupBox1.Controls.Add(Me.picBox)
        Me.GroupBox1.Controls.Add(Me.cmdButton1)
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdOK)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(642, 415)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'cmdButton6
        '
        Me.cmdButton6.BackColor = System.Drawing.SystemColors.Control
        Me.cmdButton6.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdButton6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdButton6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdButton6.Location = New System.Drawing.Point(503, 338)
        Me.cmdButton6.Name = "cmdButton6"
        Me.cmdButton6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdButton6.Size = New System.Drawing.Size(66, 22)
        Me.cmdButton6.TabIndex = 22
        Me.cmdButton6.Text = "Button6"
        Me.cmdButton6.UseVisualStyleBackColor = False
        Me.cmdButton6.Visible = False
        '
        'cmdButton5
        '
        Me.cmdButton5.BackColor = System.Drawing.SystemColors.Control
        Me.cmdButton5.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdButton5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdButton5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdButton5.Location = New System.Drawing.Point(417, 338)
        Me.cmdButton5.Name = "cmdButton5"
        Me.cmdButton5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdButton5.Size = New System.Drawing.Size(66, 22)
        Me.cmdButton5.TabIndex = 21
        Me.cmdButton5.Text = "Button5"
        Me.cmdButton5.UseVisualStyleBackColor = False
        Me.cmdButton5.Visible = False
        '
        'cmdButton4
        '
        Me.cmdButton4.BackColor = System.Drawing.SystemColors.Control
        Me.cmdButton4.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdButton4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdButton4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdButton4.Location = New System.Drawing.Point(331, 338)
        Me.cmdButton4.Name = "cmdButton4"
        Me.cmdButton4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdButton4.Size = New System.Drawing.Size(66, 22)
        Me.cmdButton4.TabIndex = 20
        Me.cmdButton4.Text = "Button4"
        Me.cmdButton4.UseVisualStyleBackColor = False
        Me.cmdButton4.Visible = False
        '
        'cmdButton3
        '
        Me.cmdButton3.BackColor = System.Drawing.SystemColors.Control
        Me.cmdButton3.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdButton3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdButton3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdButton3.Location = New System.Drawing.Point(245, 338)
        Me.cmdButton3.Name = "cmdButton3"
        Me.cmdButton3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdButton3.Size = New System.Drawing.Size(66, 22)
        Me.cmdButton3.TabIndex = 19
        Me.cmdButton3.Text = "Button3"
        Me.cmdButton3.UseVisualStyleBackColor = False
        Me.cmdButton3.Visible = False
        '
        'cmdButton2
        '
        Me.cmdButton2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdButton2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdButton2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdButton2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdButton2.Location = New System.Drawing.Point(159, 338)
        Me.cmdButton2.Name = "cmdButton2"
        Me.cmdButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdButton2.Size = New System.Drawing.Size(66, 22)
        Me.cmdButton2.TabIndex = 18
        Me.cmdButton2.Text = "Button2"
        Me.cmdButton2.UseVisualStyleBackColor = False
        Me.cmdButton2.Visible = False
        '
        'picBox
        '
        Me.picBox.Location = New System.Drawing.Point(338, 22)
        Me.picBox.Name = "picBox"
        Me.picBox.Size = New System.Drawing.Size(290, 290)
        Me.picBox.TabIndex = 17
        Me.picBox.TabStop = False
        Me.picBox.Visible = False
        '
        'cmdButton1
        '
        Me.cmdButton1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdButton1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdButton1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdButton1.Location = New System.Drawing.Point(73, 338)
        Me.cmdButton1.Name = "cmdButton1"
        Me.cmdButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdButton1.Size = New System.Drawing.Size(66, 22)
        Me.cmdButton1.TabIndex = 16
        Me.cmdButton1.Text = "Button1"
        Me.cmdButton1.UseVisualStyleBackColor = False
        Me.cmdButton1.Visible = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(341, 368)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(66, 22)
        Me.cmdCancel.TabIndex = 14
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(235, 368)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(66, 22)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PropertyGrid1)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(314, 300)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Location = New System.Drawing.Point(14, 14)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(286, 270)
        Me.PropertyGrid1.TabIndex = 1
        Me.PropertyGrid1.ToolbarVisible = False
        '
        'PropGridForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(662, 429)
        Me.Controls.Add(Me.GroupBox1)
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropGridForm"
        Me.ShowInTaskbar = False
        Me.Text = "PropGrid"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

	End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Public WithEvents cmdCancel As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents cmdButton1 As System.Windows.Forms.Button
    Friend WithEvents picBox As System.Windows.Forms.PictureBox
    Public WithEvents cmdButton2 As System.Windows.Forms.Button
    Public WithEvents cmdButton6 As System.Windows.Forms.Button
    Public WithEvents cmdButton5 As System.Windows.Forms.Button
    Public WithEvents cmdButton4 As System.Windows.Forms.Button
    Public WithEvents cmdButton3 As System.Windows.Forms.Button
#End Region 
End Class
