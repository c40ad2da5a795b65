' Stand-in for the analysis host program (not the host): opens a model in the SAP2000v16
' stand-in, creates a plug-in class by its ProgId or full name with the VB runtime's CreateObject
' (the plug-in DLLs sit beside SapHost.exe, as registered servers), calls it
' as the host does, runs the message loop while a plug-in form is open and Finish has not
' been called, then saves the model and prints a short summary.
'   mono SapHost.exe <model file | new> <ProgId> <Method>
' Method "Main" calls Info(text) then Main(SapModel, ISapPlugin); any other method is called
' with the model alone (e.g. ImportEXRFile, ExportEXRFile, ImportFile, ImportAlignment).
Imports SAP2000v16

Module SapHost

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        If args.Length < 3 Then
            Console.WriteLine("usage: SapHost <model file | new> <ProgId> <Method>")
            Return 2
        End If
        ' Like the host, run in the program's folder, where the section catalogs are.
        Dim modelFile As String = If(args(0).ToLowerInvariant() = "new", "", Path.GetFullPath(args(0)))
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        Dim model As cSapModel = New SapObject().SapModel
        If modelFile = "" Then
            model.InitializeNewModel(eUnits.kN_m_C)
            model.File.NewBlank()
        ElseIf model.File.OpenFile(modelFile) <> 0 Then
            Console.WriteLine("Cannot open model " & args(0))
            Return 1
        End If
        Application.EnableVisualStyles()
        Dim plugin As Object = CreateObject(args(1))
        Dim sapPlugin As New cSapPlugin
        If args(2) = "Main" Then
            Dim text As String = ""
            plugin.Info(text)
            Console.WriteLine("Info: " & text)
            plugin.Main(model, sapPlugin)
        Else
            Console.WriteLine(args(2) & " returned " & CStr(CallByName(plugin, args(2), CallType.Method, model)))
        End If
        While Not sapPlugin.Finished AndAlso Application.OpenForms.Count > 0
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Dim saved As Integer = model.File.Save()
        If saved <> 0 Then saved = model.File.Save("Untitled.sdb")
        Dim n As Integer, names() As String = Nothing
        Console.WriteLine("Finish: " & If(sapPlugin.Finished, CStr(sapPlugin.FinishCode), "not called"))
        model.LoadPatterns.GetNameList(n, names)
        Dim patterns As Integer = n
        model.LoadCases.GetNameList(n, names)
        Console.WriteLine("Points: {0}, frames: {1}, areas: {2}, load patterns: {3}, load cases: {4}",
                          model.PointObj.Count(), model.FrameObj.Count(), model.AreaObj.Count(), patterns, n)
        Console.WriteLine(If(saved = 0, "Saved: " & model.GetModelFilename(True), "Model not saved"))
        Return 0
    End Function

End Module
