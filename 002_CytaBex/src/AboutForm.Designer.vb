<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutForm))
        Me.OuterGroupBox = New System.Windows.Forms.GroupBox()
        Me.ProductBox = New System.Windows.Forms.RichTextBox()
        Me.ZenleLixCopyrightBox = New System.Windows.Forms.RichTextBox()
        Me.VersionBox = New System.Windows.Forms.RichTextBox()
        Me.NameBox = New System.Windows.Forms.RichTextBox()
        Me.ExtremeLicenseInfoBox = New System.Windows.Forms.RichTextBox()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.ContactBox = New System.Windows.Forms.RichTextBox()
        Me.OuterGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'OuterGroupBox
        '
        Me.OuterGroupBox.Controls.Add(Me.ProductBox)
        Me.OuterGroupBox.Controls.Add(Me.ZenleLixCopyrightBox)
        Me.OuterGroupBox.Controls.Add(Me.VersionBox)
        Me.OuterGroupBox.Controls.Add(Me.NameBox)
        Me.OuterGroupBox.Controls.Add(Me.ExtremeLicenseInfoBox)
        Me.OuterGroupBox.Controls.Add(Me.OKButton)
        Me.OuterGroupBox.Controls.Add(Me.ContactBox)
        Me.OuterGroupBox.Location = New System.Drawing.Point(10, 6)
        Me.OuterGroupBox.Name = "OuterGroupBox"
        Me.OuterGroupBox.Size = New System.Drawing.Size(312, 369)
        Me.OuterGroupBox.TabIndex = 0
        Me.OuterGroupBox.TabStop = False
        '
        'ProductBox
        '
        Me.ProductBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ProductBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProductBox.Location = New System.Drawing.Point(15, 67)
        Me.ProductBox.Name = "ProductBox"
        Me.ProductBox.ReadOnly = True
        Me.ProductBox.Size = New System.Drawing.Size(282, 56)
        Me.ProductBox.TabIndex = 6
        Me.ProductBox.Text = ""
        '
        'ZenleLixCopyrightBox
        '
        Me.ZenleLixCopyrightBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ZenleLixCopyrightBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZenleLixCopyrightBox.Location = New System.Drawing.Point(15, 43)
        Me.ZenleLixCopyrightBox.Name = "ZenleLixCopyrightBox"
        Me.ZenleLixCopyrightBox.ReadOnly = True
        Me.ZenleLixCopyrightBox.Size = New System.Drawing.Size(282, 27)
        Me.ZenleLixCopyrightBox.TabIndex = 5
        Me.ZenleLixCopyrightBox.Text = ""
        '
        'VersionBox
        '
        Me.VersionBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.VersionBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VersionBox.Location = New System.Drawing.Point(146, 19)
        Me.VersionBox.Name = "VersionBox"
        Me.VersionBox.ReadOnly = True
        Me.VersionBox.Size = New System.Drawing.Size(100, 27)
        Me.VersionBox.TabIndex = 4
        Me.VersionBox.Text = ""
        '
        'NameBox
        '
        Me.NameBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.NameBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameBox.Location = New System.Drawing.Point(15, 19)
        Me.NameBox.Name = "NameBox"
        Me.NameBox.ReadOnly = True
        Me.NameBox.Size = New System.Drawing.Size(131, 27)
        Me.NameBox.TabIndex = 3
        Me.NameBox.Text = ""
        '
        'ExtremeLicenseInfoBox
        '
        Me.ExtremeLicenseInfoBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ExtremeLicenseInfoBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExtremeLicenseInfoBox.Location = New System.Drawing.Point(15, 207)
        Me.ExtremeLicenseInfoBox.Name = "ExtremeLicenseInfoBox"
        Me.ExtremeLicenseInfoBox.ReadOnly = True
        Me.ExtremeLicenseInfoBox.Size = New System.Drawing.Size(282, 81)
        Me.ExtremeLicenseInfoBox.TabIndex = 2
        Me.ExtremeLicenseInfoBox.Text = ""
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButton.Location = New System.Drawing.Point(119, 319)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 22)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'ContactBox
        '
        Me.ContactBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ContactBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContactBox.Location = New System.Drawing.Point(15, 123)
        Me.ContactBox.Name = "ContactBox"
        Me.ContactBox.ReadOnly = True
        Me.ContactBox.Size = New System.Drawing.Size(282, 51)
        Me.ContactBox.TabIndex = 0
        Me.ContactBox.Text = ""
        '
        'AboutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(334, 387)
        Me.Controls.Add(Me.OuterGroupBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About CytaBex"
        Me.OuterGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OuterGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ContactBox As System.Windows.Forms.RichTextBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents ExtremeLicenseInfoBox As System.Windows.Forms.RichTextBox
    Friend WithEvents VersionBox As System.Windows.Forms.RichTextBox
    Friend WithEvents NameBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ZenleLixCopyrightBox As System.Windows.Forms.RichTextBox
    Friend WithEvents ProductBox As System.Windows.Forms.RichTextBox
End Class
