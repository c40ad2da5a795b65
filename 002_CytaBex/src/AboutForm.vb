' Shows a fixed About dialog. When the form loads, it sets its icon and fills each text box from a
' private routine with hard-coded text. The OK button closes it. No state is shared beyond the
' form's own controls.
Option Strict Off
Option Explicit On


<Global.System.Runtime.InteropServices.ComVisible(False)>  _
Public Class AboutForm

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' The fill routines are independent, so their order does not matter. Selecting OK at the end
    ''' gives it focus, so a keyboard press acts on OK rather than on one of the text boxes.
    ''' </summary>
    Private Sub About_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Icon = My.Resources.Sap2k
        Call FillNameBox()
        Call FillVersionBox()
        Call FillCopyrightBox()
        Call FillProductBox()
        Call FillContactBox()
        Call FillExtremeLicenseInfoBox()
        OKButton.[Select]()
    End Sub

    Private Sub FillNameBox()
        Me.NameBox.Text = "CytaBex"
    End Sub

    Private Sub FillVersionBox()
        Me.VersionBox.Text = "1.0.0"
    End Sub

    Private Sub FillCopyrightBox()
        Me.ZenleLixCopyrightBox.Text = "Copyright (c) 2011 Example Software, Inc."
    End Sub

    Private Sub FillProductBox()
        ' Builds a header line, then three tab-indented lines. Every line except the last ends in
        ' a newline, so the box shows no trailing blank line.
        Dim sufix = String.Format("A product of:{0}", Environment.NewLine)
        sufix += String.Format("{1}Example Software, Inc.{0}", Environment.NewLine, vbTab)
        sufix += String.Format("{1}100 Main St.{0}", Environment.NewLine, vbTab)
        sufix += String.Format("{1}Springfield, ST 00000", Environment.NewLine, vbTab)
        Me.ProductBox.Text = sufix
    End Sub

    Private Sub FillContactBox()
        Dim sufix = String.Format("{1}tel: 555-010-0100  fax: 555-010-0199{0}", Environment.NewLine, vbTab)
        sufix += String.Format("{1}email: info@vendor.example", Environment.NewLine, vbTab)
        Me.ContactBox.Text = sufix
    End Sub

    Private Sub FillExtremeLicenseInfoBox()
        ' The three parts are joined with no separator or newline between them. They read as one
        ' paragraph, and the box's own wrapping decides the layout.
        Dim sufix = String.Format("CytaBex uses functionality provided by ", Environment.NewLine)
        sufix += String.Format("Extreme Optimization, Copyright (c) 2003-2010 Extreme Optimization, All rights reserved. ", Environment.NewLine)
        sufix += String.Format("Extreme Optimization is a trademark of ExoAnalytics Inc.", Environment.NewLine)
        Me.ExtremeLicenseInfoBox.Text = sufix
    End Sub


End Class
