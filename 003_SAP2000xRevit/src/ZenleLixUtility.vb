Public Module ZenleLixUtility

    ' Centers a form in the primary screen's working area,
    ' and sets the background color of the form, its labels and its group boxes

    Public Sub CenterForm(ByVal x As Form)

        ' Only the form's direct children are visited, so labels or group boxes placed inside a
        ' group box or panel keep their own colors.
        Dim cntrl As Control

        With x

            ' A form should be centered on the first monitor (primary screen)

            .Left = (Screen.PrimaryScreen.WorkingArea.Width - x.Width) / 2
            ' Either offset is negative when the form is larger than the working area, leaving
            ' part of it off screen.
            .Top = (Screen.PrimaryScreen.WorkingArea.Height - x.Height) / 2

            ' Give the form a color
            .BackColor = System.Drawing.SystemColors.Control

            ' Give its labels and group boxes a matching background

            For Each cntrl In x.Controls

                If TypeOf cntrl Is Label Then
                    cntrl.BackColor = Color.Transparent 'setting the backcolor of a label creates a white rectangle behind the text in some cases
                End If

                If TypeOf cntrl Is GroupBox Then
                    cntrl.BackColor = System.Drawing.SystemColors.Control 'appears that the background color of a group box should always match the rest of the form
                End If

            Next

        End With

    End Sub

End Module
