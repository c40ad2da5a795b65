''' <summary>
''' Shows a property grid with an optional picture box, OK and Cancel buttons, and up to six
''' optional extra command buttons, and lays them out again whenever the form resizes or cmdButton1
''' is shown or hidden. Load fixes widths, turns layout on, centres the form through xForm, runs the
''' resize handler once, then applies any first-column width set earlier. The resize handler
''' collects the visible extra buttons, enforces minimum form sizes scaled by the xForm DPI factors,
''' and sizes everything from the form size.
''' </summary>
Friend Class fPropGrid

    ''' <summary>
    ''' Stays False until Load runs, so resize events raised while the form is still being built
    ''' leave the layout alone.
    ''' </summary>
    Private m_ResizeOK As Boolean
    Private m_SetIntialRelativeColumnWidth As Boolean
    Private m_IntialRelativeFirstColumnWidth As Double

    Public ButtonSpacing As Integer = 20
    Public ButtonHeight As Integer = 22
    Private Sub Me_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Without the picture, the outer group box shrinks to fit the inner one and the form
        ' shrinks to fit the outer one before the first layout pass.
        If picBox.Visible = False Then
            GroupBox1.Width = GroupBox2.Width + 28
            Me.Width = GroupBox1.Width + 28
        End If

        m_ResizeOK = True

        xForm.CenterForm(Me, False, True, True)
        ' Layout is forced here because earlier resize events were skipped.
        PropGridForm_Resize(Me, New System.EventArgs())
        ' Runs after layout, so the percentage is applied to the grid at its laid-out width.
        InitializePropertyGridColumnWidth()
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        xForm.DoFormOK(Me)
    End Sub
    Public Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        xForm.DoFormCancelled(Me)
    End Sub

    ''' <summary>
    ''' Only cmdButton1 is wired here; toggling it re-runs layout so the form height and the button
    ''' row follow it.
    ''' </summary>
    Private Sub cmdDoSomething_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdButton1.VisibleChanged
        PropGridForm_Resize(sender, New System.EventArgs())
    End Sub

    Private Sub PropGridForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If m_ResizeOK = False Then Exit Sub

        Dim ButtonWid, ButtonTop, FormHeight, FormWidthNeeded, GroupHeight As Integer
        Dim NumCmdButtons As Integer = 0
        ' Slots 1 to 6 are used and slot 0 stays empty, so the loops run from 1 to NumCmdButtons
        ' in cmdButton1 to cmdButton6 order.
        Dim arCmdButton(6) As Button
        Dim TotalButtonsWidth As Integer = 0

        'NumCmdButtons=0 if no command buttons were added at the bottom this form
        'if one or more command buttons were added, take them into account and adjust the base form height
        If Me.cmdButton1.Visible = True Then
            NumCmdButtons = NumCmdButtons + 1
            arCmdButton(NumCmdButtons) = cmdButton1
            TotalButtonsWidth = TotalButtonsWidth + cmdButton1.Width
        End If

        If Me.cmdButton2.Visible = True Then
            NumCmdButtons = NumCmdButtons + 1
            arCmdButton(NumCmdButtons) = cmdButton2
            TotalButtonsWidth = TotalButtonsWidth + cmdButton2.Width
        End If

        If Me.cmdButton3.Visible = True Then
            NumCmdButtons = NumCmdButtons + 1
            arCmdButton(NumCmdButtons) = cmdButton3
            TotalButtonsWidth = TotalButtonsWidth + cmdButton3.Width
        End If
        If Me.cmdButton4.Visible = True Then
            NumCmdButtons = NumCmdButtons + 1
            arCmdButton(NumCmdButtons) = cmdButton4
            TotalButtonsWidth = TotalButtonsWidth + cmdButton4.Width
        End If
        If Me.cmdButton5.Visible = True Then
            NumCmdButtons = NumCmdButtons + 1
            arCmdButton(NumCmdButtons) = cmdButton5
            TotalButtonsWidth = TotalButtonsWidth + cmdButton5.Width
        End If
        If Me.cmdButton6.Visible = True Then
            NumCmdButtons = NumCmdButtons + 1
            arCmdButton(NumCmdButtons) = cmdButton6
            TotalButtonsWidth = TotalButtonsWidth + cmdButton6.Width
        End If

        'for the number of buttons, increment the overall width of the command buttons by a spacing factor
        For i As Integer = 1 To NumCmdButtons - 1
            ' Adds one gap between each pair of neighbours: two 75-wide buttons at scale 1 give 75
            ' + 75 + 20 = 170.
            TotalButtonsWidth = TotalButtonsWidth + CInt(ButtonSpacing * xForm.dpi_ScaleX)
        Next

        'make all buttons the same height
        For i As Integer = 1 To NumCmdButtons
            arCmdButton(i).Height = ButtonHeight
        Next

        'calculate the height of the form based on the number and buttons added and on the
        'vertical space chosen for them.
        GroupHeight = ButtonHeight + 8
        FormHeight = 300
        FormWidthNeeded = 143
        ButtonTop = 85

        ' A visible extra button raises the minimum height by one row (ButtonHeight + 8 = 30) and
        ' lowers the inner group box by the same amount.
        If NumCmdButtons > 0 Then
            FormHeight = FormHeight + GroupHeight
            FormWidthNeeded = FormWidthNeeded + GroupHeight
            ButtonTop = ButtonTop + GroupHeight
        End If

        If picBox.Visible Then
            ' With the picture shown, the form must be 320 scaled units wider than the picture and
            ' 143 (173 with a button row) taller, and it must still meet the plain minimum height.
            If Me.Width < picBox.Width + CInt(320 * xForm.dpi_ScaleX) Then Me.Width = picBox.Width + CInt(320 * xForm.dpi_ScaleX)
            If Me.Height < picBox.Height + CInt(FormWidthNeeded * xForm.dpi_ScaleY) Then Me.Height = picBox.Height + CInt(FormWidthNeeded * xForm.dpi_ScaleY)
            If Me.Height < CInt(FormHeight * xForm.dpi_ScaleY) Then Me.Height = CInt(FormHeight * xForm.dpi_ScaleY)
        Else
            If Me.Width < CInt(300 * xForm.dpi_ScaleX) Then Me.Width = CInt(300 * xForm.dpi_ScaleX)
            If Me.Height < CInt(FormHeight * xForm.dpi_ScaleY) Then Me.Height = CInt(FormHeight * xForm.dpi_ScaleY)
        End If

        GroupBox1.Width = Me.Width - CInt(28 * xForm.dpi_ScaleX)
        If picBox.Visible Then
            GroupBox2.Width = GroupBox1.Width - picBox.Width - CInt(38 * xForm.dpi_ScaleX)
        Else
            GroupBox2.Width = GroupBox1.Width - CInt(28 * xForm.dpi_ScaleX)
        End If

        PropertyGrid1.Width = GroupBox2.Width - CInt(28 * xForm.dpi_ScaleX)
        picBox.Left = GroupBox2.Left + GroupBox2.Width + CInt(10 * xForm.dpi_ScaleX)

        GroupBox1.Height = Me.Height - CInt(48 * xForm.dpi_ScaleY)
        ' ButtonTop (85, or 115 with extra buttons) keeps room below the inner box for the button
        ' rows.
        GroupBox2.Height = GroupBox1.Height - CInt(ButtonTop * xForm.dpi_ScaleY)
        PropertyGrid1.Height = GroupBox2.Height - CInt(30 * xForm.dpi_ScaleY)

        'align buttons with lower right corner of frame and OK and Cancel align with bottom of frame
        Me.cmdOK.Top = GroupBox1.Height - CInt(47 * xForm.dpi_ScaleY)
        Me.cmdCancel.Top = cmdOK.Top

        For i As Integer = 1 To NumCmdButtons
            arCmdButton(i).Top = (cmdOK.Top) - (ButtonHeight + 8)
        Next

        ' OK ends 20 scaled units left of centre and Cancel starts 20 right of it.
        cmdOK.Left = CInt(GroupBox1.Width / 2 - 20 * xForm.dpi_ScaleX - cmdOK.Width)
        cmdCancel.Left = CInt(GroupBox1.Width / 2 + 20 * xForm.dpi_ScaleX)

        ' Centres the row: with GroupBox1 400 wide and a total of 170, the first Left is 115 and
        ' the second is 115 + 75 + 20 = 210.
        ButtonWid = CInt((GroupBox1.Width - TotalButtonsWidth) / 2)
        For i As Integer = 1 To NumCmdButtons
            arCmdButton(i).Left = ButtonWid
            ButtonWid = ButtonWid + arCmdButton(i).Width + CInt(ButtonSpacing * xForm.dpi_ScaleX)
        Next

    End Sub


    ''' <summary>
    ''' Only Load reads this value, so the call must come before the form loads; 2 becomes 5 and 120
    ''' becomes 95.
    ''' </summary>
    Public Sub SetInitialRelativeFirstColumnWidth(ByVal RelWidth As Double)
        m_SetIntialRelativeColumnWidth = True
        m_IntialRelativeFirstColumnWidth = RelWidth
        If m_IntialRelativeFirstColumnWidth < 5 Then m_IntialRelativeFirstColumnWidth = 5
        If m_IntialRelativeFirstColumnWidth > 95 Then m_IntialRelativeFirstColumnWidth = 95
    End Sub

    Private Sub InitializePropertyGridColumnWidth()
        If m_SetIntialRelativeColumnWidth = False Then Exit Sub

        ' CInt rounds the stored percentage, so 40.6 is passed as 41.
        xForm.SetPropertyGridFirstColumnWidthAsPercentageOfFullWidth(PropertyGrid1, CInt(m_IntialRelativeFirstColumnWidth))
    End Sub

End Class
