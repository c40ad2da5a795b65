Imports ZENLELIX.Common
Namespace Global.ZENLELIX
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class fNamedItem
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdOpt2 = New System.Windows.Forms.Button()
        Me.cmdOpt1 = New System.Windows.Forms.Button()
        Me.cmdOpt3 = New System.Windows.Forms.Button()
        Me.cmdOpt4 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lstNamedItems = New System.Windows.Forms.ListBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.cmdCancel)
        Me.GroupBox1.Controls.Add(Me.cmdOK)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(10, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(518, 243)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(390, 190)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(66, 22)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(284, 190)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(66, 22)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox3.Controls.Add(Me.cmdOpt2)
        Me.GroupBox3.Controls.Add(Me.cmdOpt1)
        Me.GroupBox3.Controls.Add(Me.cmdOpt3)
        Me.GroupBox3.Controls.Add(Me.cmdOpt4)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox3.Location = New System.Drawing.Point(233, 14)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox3.Size = New System.Drawing.Size(271, 142)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Click to:"
        '
        'cmdOpt2
        '
        Me.cmdOpt2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpt2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpt2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpt2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpt2.Location = New System.Drawing.Point(16, 52)
        Me.cmdOpt2.Name = "cmdOpt2"
        Me.cmdOpt2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpt2.Size = New System.Drawing.Size(237, 22)
        Me.cmdOpt2.TabIndex = 3
        Me.cmdOpt2.Text = "Overwrite Existing Named Item"
        Me.cmdOpt2.UseVisualStyleBackColor = False
        '
        'cmdOpt1
        '
        Me.cmdOpt1.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpt1.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpt1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpt1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpt1.Location = New System.Drawing.Point(16, 24)
        Me.cmdOpt1.Name = "cmdOpt1"
        Me.cmdOpt1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpt1.Size = New System.Drawing.Size(237, 22)
        Me.cmdOpt1.TabIndex = 0
        Me.cmdOpt1.Text = "Save Named Item With New Name..."
        Me.cmdOpt1.UseVisualStyleBackColor = False
        '
        'cmdOpt3
        '
        Me.cmdOpt3.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpt3.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpt3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpt3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpt3.Location = New System.Drawing.Point(16, 80)
        Me.cmdOpt3.Name = "cmdOpt3"
        Me.cmdOpt3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpt3.Size = New System.Drawing.Size(237, 22)
        Me.cmdOpt3.TabIndex = 1
        Me.cmdOpt3.Text = "Change Existing Named Item Name"
        Me.cmdOpt3.UseVisualStyleBackColor = False
        '
        'cmdOpt4
        '
        Me.cmdOpt4.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpt4.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpt4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOpt4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpt4.Location = New System.Drawing.Point(16, 108)
        Me.cmdOpt4.Name = "cmdOpt4"
        Me.cmdOpt4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpt4.Size = New System.Drawing.Size(237, 22)
        Me.cmdOpt4.TabIndex = 2
        Me.cmdOpt4.Text = "Delete Existing Named Item"
        Me.cmdOpt4.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.lstNamedItems)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(14, 14)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(209, 213)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Named Item List"
        '
        'lstNamedItems
        '
        Me.lstNamedItems.BackColor = System.Drawing.Color.White
        Me.lstNamedItems.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstNamedItems.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstNamedItems.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstNamedItems.Location = New System.Drawing.Point(14, 23)
        Me.lstNamedItems.Name = "lstNamedItems"
        Me.lstNamedItems.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstNamedItems.Size = New System.Drawing.Size(180, 173)
        Me.lstNamedItems.Sorted = True
        Me.lstNamedItems.TabIndex = 1
        '
        'NamedItemForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(537, 258)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NamedItemForm"
        Me.ShowInTaskbar = False
        Me.Text = "Named Items"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Public WithEvents cmdOpt1 As System.Windows.Forms.Button
	Public WithEvents cmdOpt3 As System.Windows.Forms.Button
	Public WithEvents cmdOpt4 As System.Windows.Forms.Button
	Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Public WithEvents lstNamedItems As System.Windows.Forms.ListBox
	Public WithEvents cmdOpt2 As System.Windows.Forms.Button
#End Region 
End Class
End Namespace
