' Example: a late-bound client of the two dialog helpers, as a script or an
' Excel macro would use them. Prints the result code (1 OK, 2 Cancel) and FileName.
Module VelvaDexExample

    <STAThread()>
    Sub Main()
        Dim dlgOpen As Object = CreateObject("VelvaDex.cCommonDialogHelperOpen")
        dlgOpen.Title = "Open a model file"
        dlgOpen.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        dlgOpen.DefaultExt = "txt"
        Dim result As Integer = dlgOpen.ShowDialog()
        Console.WriteLine("Open: " & result & " " & dlgOpen.FileName)

        Dim dlgSave As Object = CreateObject("VelvaDex.cCommonDialogHelperSave")
        dlgSave.Title = "Save the model file"
        dlgSave.Filter = "Text files (*.txt)|*.txt|All files (*.*)|*.*"
        dlgSave.DefaultExt = "txt"
        result = dlgSave.ShowDialog()
        Console.WriteLine("Save: " & result & " " & dlgSave.FileName)
    End Sub

End Module
