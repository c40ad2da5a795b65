' Builds load-combination records on the exchange file from SAP2000 linear static cases or from
' response combinations, and adds such records back to SAP2000 as response combinations. Both
' export routes reset f.NumberRevitLoadCombos and fill f.RevitLoadCombos from slot 1, so whichever
' runs last replaces the other's output. Each entry names a pattern, and only patterns present in
' cRvtLoadCase.exported_loadpatterns are kept, so patterns must be exported first.
' ExportSAPLoadCombos also needs the case-to-pattern maps filled by
' cRvtLoadCase.CheckAllLoadCasesSinglePattern. Init builds each record's 1-based arrays with slot
' 0 blank.
Imports SAP2000v16

Friend Structure cRvtLoadCombo

    Public GUIDS As StrGUIDS
    Public ID As Integer
    Public Name As String
    ''' <summary>
    ''' Number of filled entries; after export the arrays hold NumberLoadCases+1 slots.
    ''' </summary>
    Public NumberLoadCases As Integer
    Public LoadCases() As String
    ''' <summary>
    ''' Export stores the pattern name here, the same string as in LoadCases.
    ''' </summary>
    Public LoadCaseNos() As String
    Public Factors() As Double

    '##  Load combinations in Revit can be filled with load cases and load patterns
    '## but in the exported XML of Revit all load cases
    'are treated as load patterns, so sums of load cases and load patterns
    'are exported as load combos with load patterns and
    'it should be determined if a Revit load case corresponds to a SAP static load case
    'or if it is a composite
    Public Shared Sub ExportSAPLoadCasesAsCombos(ByVal model As cSapModel, ByVal f As cEXRFile)
        ' ## get list of load cases and loop around
        Dim NumberNames As Integer = 0
        Dim MyName() As String = Nothing
        ' Each linear static case becomes one combination that carries the case's name.
        Dim ret As Integer = model.LoadCases.GetNameList(NumberNames, MyName)
        If ret <> 0 Or NumberNames = 0 Or MyName Is Nothing Then
            If ret <> 0 Then
                cEXRFile.AddExportWarning("Unable to get Load Cases", "", Nothing, Nothing)
            End If
            Return
        End If

        ' Sized for one combination per case plus the blank slot 0. Resetting the counter discards
        ' combinations written earlier.
        ReDim f.RevitLoadCombos(NumberNames)
        ReDim f.LoadComboObjectNo(NumberNames)
        f.NumberRevitLoadCombos = 0
        f.RevitLoadCombos(0) = Nothing
        f.LoadComboObjectNo(0) = 0

        Dim sn As String
        For Each sn In MyName
            If cRvtLoadCase.IsStaticSAPLoadCase(model, sn) Then ExportSAPLoadCaseAsCombo(model, sn, f)
        Next


        ' Shrinks the arrays to the combinations actually kept. For example, 5 cases with 2 kept
        ' give a count of 2 and a length of 3.
        If f.NumberRevitLoadCombos + 1 < f.RevitLoadCombos.Length Then
            ReDim Preserve f.RevitLoadCombos(f.NumberRevitLoadCombos)
            ReDim Preserve f.LoadComboObjectNo(f.NumberRevitLoadCombos)
        End If

    End Sub

    ''' <summary>
    ''' Exports every response combination. With none, it returns before touching f, so any
    ''' combinations written earlier stay.
    ''' </summary>
    Public Shared Sub ExportSAPLoadCombos(ByVal model As cSapModel, ByVal f As cEXRFile)
        ' ## Get list of load combos
        Dim ncom As Integer = model.RespCombo.Count()
        If ncom = 0 Then Return
        ReDim f.RevitLoadCombos(ncom)
        ReDim f.LoadComboObjectNo(ncom)
        f.NumberRevitLoadCombos = 0
        f.RevitLoadCombos(0) = Nothing
        f.LoadComboObjectNo(0) = 0


        Dim ret As Integer
        Dim NumberNames As Integer = Nothing
        Dim LoadNames() As String = Nothing

        ' ## Loop through all load combos
        ret = model.RespCombo.GetNameList(NumberNames, LoadNames)
        Dim sn As String
        ' Each combination goes through the case-to-pattern maps; see ExportSAPLoadCombo.
        For Each sn In LoadNames
            ' ## Extract name and type of load combination
            ExportSAPLoadCombo(model, sn, f)
        Next

        If f.NumberRevitLoadCombos + 1 < f.RevitLoadCombos.Length Then
            ReDim Preserve f.RevitLoadCombos(f.NumberRevitLoadCombos)
            ReDim Preserve f.LoadComboObjectNo(f.NumberRevitLoadCombos)
        End If

    End Sub

    ''' <summary>
    ''' Converts one static case into a combination whose entries are its patterns with their scale
    ''' factors.
    ''' </summary>
    Private Shared Sub ExportSAPLoadCaseAsCombo(ByVal model As cSapModel, ByVal lcname As String, ByVal f As cEXRFile)

        ' ## Get names of load types, pattern names and scale factors for the load case
        Dim NumberNames As Integer = 0
        Dim LoadPatterns() As String = Nothing
        Dim LoadNames() As String = Nothing
        Dim ScaleFactors() As Double = Nothing
        Dim ret As Integer
        ret = model.LoadCases.StaticLinear.GetLoads(lcname, NumberNames, LoadNames, LoadPatterns, ScaleFactors)

        If ret <> 0 Then
            cEXRFile.AddExportWarning("Unable to get Load Patterns of Load Case", lcname, Nothing, Nothing)
            Return
        End If

        ' ## Construct new Revit load combination with same name as load case
        Dim rlc As New cRvtLoadCombo
        rlc.Init(lcname, NumberNames)


        ' ## Add an entry to the Revit combination for each exported pattern
        For lp = 0 To NumberNames - 1
            Dim patname As String = LoadPatterns(lp)
            Dim sf As Double = ScaleFactors(lp)
            If cRvtLoadCase.exported_loadpatterns.ContainsKey(patname) Then
                rlc.NumberLoadCases += 1
                rlc.LoadCases(rlc.NumberLoadCases) = patname
                rlc.LoadCaseNos(rlc.NumberLoadCases) = patname
                rlc.Factors(rlc.NumberLoadCases) = sf
            Else
                cEXRFile.AddExportWarning("Exported load case as combo without load pattern " & patname, lcname, Nothing, Nothing)
            End If

        Next

        ' Trims unused slots. For example, 3 patterns with one dropped leave arrays of length 3.
        If rlc.NumberLoadCases + 1 < rlc.LoadCases.Length Then
            ReDim Preserve rlc.LoadCases(rlc.NumberLoadCases)
            ReDim Preserve rlc.LoadCaseNos(rlc.NumberLoadCases)
            ReDim Preserve rlc.Factors(rlc.NumberLoadCases)
        End If

        ' A case with no exportable pattern adds no combination.
        If rlc.NumberLoadCases > 0 Then
            f.NumberRevitLoadCombos += 1
            f.RevitLoadCombos(f.NumberRevitLoadCombos) = rlc
            f.LoadComboObjectNo(f.NumberRevitLoadCombos) = 0
        End If

    End Sub

    Private Shared Sub ExportSAPLoadCombo(ByVal model As cSapModel, ByVal name As String, ByVal f As cEXRFile)

        ' ## Extract properties of load combo
        Dim TypeArray() As eCType = Nothing
        Dim LoadNames() As String = Nothing
        Dim NumberCaseList As Integer
        Dim ScaleFactors() As Double = Nothing
        ' Lists the cases in the combination with their factors; the entry types in TypeArray are
        ' not consulted below.
        Dim ret As Integer = model.RespCombo.GetCaseList(name, NumberCaseList, TypeArray, LoadNames, ScaleFactors)
        If ret <> 0 Then
            cEXRFile.AddExportWarning("Unable to get Load Combination cases", name, Nothing, Nothing)
            Return
        End If

        ' ## Construct new Revit load combination with same name as load combination

        Dim rlc As New cRvtLoadCombo
        rlc.Init(name, NumberCaseList)
        For i = 0 To NumberCaseList - 1
            Dim lcname As String = LoadNames(i)
            Dim lpname As String = Nothing
            ' Skips entries whose case was not recorded as single-pattern, whether it was not
            ' linear static or it held several patterns.
            If Not cRvtLoadCase.loadcases_to_patterns.ContainsKey(lcname) Then
                cEXRFile.AddExportWarning("Exported load combo without load case " & lcname, name, Nothing, Nothing)
                Continue For
            End If
            lpname = cRvtLoadCase.loadcases_to_patterns(lcname)

            Dim sfcase As Double = 1.0
            If cRvtLoadCase.loadcases_to_pattern_factors.ContainsKey(lcname) Then sfcase = cRvtLoadCase.loadcases_to_pattern_factors(lcname)
            ' The factor is the combination factor times the pattern's factor within the case. For
            ' example, 1.5 on a case that applies its pattern at 0.9 gives 1.35; a missing case
            ' factor counts as 1.0.
            Dim sf As Double = ScaleFactors(i) * sfcase
            If cRvtLoadCase.exported_loadpatterns.ContainsKey(lpname) Then
                rlc.NumberLoadCases += 1
                rlc.LoadCases(rlc.NumberLoadCases) = lpname
                rlc.LoadCaseNos(rlc.NumberLoadCases) = lpname
                rlc.Factors(rlc.NumberLoadCases) = sf
            Else
                cEXRFile.AddExportWarning("Exported load combo without load case " & lcname, name, Nothing, Nothing)
            End If
        Next

        If rlc.NumberLoadCases + 1 < rlc.LoadCases.Length Then
            ReDim Preserve rlc.LoadCases(rlc.NumberLoadCases)
            ReDim Preserve rlc.LoadCaseNos(rlc.NumberLoadCases)
            ReDim Preserve rlc.Factors(rlc.NumberLoadCases)
        End If


        If rlc.NumberLoadCases > 0 Then
            f.NumberRevitLoadCombos += 1
            f.RevitLoadCombos(f.NumberRevitLoadCombos) = rlc
            f.LoadComboObjectNo(f.NumberRevitLoadCombos) = 0
        End If

    End Sub


    ''' <summary>
    ''' Sets up a record with room for n2 entries in slots 1 to n2, a new GUID and ID -1. It does
    ''' not touch NumberLoadCases, so callers start from a new record where it is 0.
    ''' </summary>
    Private Sub Init(ByVal n1 As String, ByVal n2 As Integer)
        Dim g3 As Guid = Guid.NewGuid()
        GUIDS.ETABSGUID = g3.ToString()
        ID = -1
        Name = n1
        ReDim LoadCases(n2)
        ReDim LoadCaseNos(n2)
        ReDim Factors(n2)
        LoadCases(0) = ""
        LoadCaseNos(0) = ""
        Factors(0) = 0
    End Sub

    ''' <summary>
    ''' Creates the response combination named Name and adds each entry from slots 1 to
    ''' NumberLoadCases as a load case reference with its factor.
    ''' </summary>
    Public Sub ImportInSAP(ByVal model As cSapModel)
        Try
            ' ## add new combo
            If LoadCases.Length <> Factors.Length Then
                cEXRFile.AddWarning("Unable to import load combination into SAP2000 due to mismatched number of load cases and factors", ID, Nothing, Nothing, Nothing)
                Return
            End If

            Dim ret As Integer
            ret = model.RespCombo.Add(Name, 0)
            For i = 1 To NumberLoadCases
                Dim n As String = LoadCases(i)
                Dim f As Double = Factors(i)
                ' Entries with an empty name or a zero factor add nothing, so they are skipped
                ' without a warning.
                If String.IsNullOrEmpty(n) Or f = 0 Then Continue For

                ret = model.RespCombo.SetCaseList(Name, eCType.LoadCase, n, f)
                If ret <> 0 Then
                    cEXRFile.AddWarning(String.Format("Unable to add load case {0} to load combination in SAP2000", n), ID, Nothing, Nothing, Nothing)
                End If

            Next

        Catch ex As Exception
            cEXRFile.AddWarning("Unable to import load combination in SAP2000 due to " & ex.Message, ID, Nothing, Nothing, Nothing)
            Return

        End Try

    End Sub

End Structure
