' Converts SAP2000 load patterns into 1-based load-case records on the exchange file, and turns
' those records back into SAP2000 load patterns. On export, ExportSAPLoadPatterns fills
' f.RevitLoadCases through ExportSAPLoadPattern and records each pattern's slot in the shared
' exported_loadpatterns map. Lookups and combination export later rely on that map, so patterns
' must be exported before anything that references them. CheckAllLoadCasesSinglePattern fills the
' other two shared maps, linking each linear static case to its single pattern and factor. On
' import, ImportInSAP turns the category code back into a pattern type, and the shared
' containsCaseNamedDead flag decides whether the model's DEAD pattern is renamed or a new pattern
' is added.
Imports SAP2000v16

Friend Structure cRvtLoadCase

    Public GUIDS As StrGUIDS
    Public ID As Integer
    Public Name As String
    Public category As Integer

    ''' <summary>
    ''' Case-insensitive map from pattern name to its slot in f.RevitLoadCases. It is cleared at the
    ''' start of each pattern export, filled by ExportSAPLoadPattern, and read by
    ''' ProvideLcNoForLoadPat and by combination export to decide which patterns may be referenced.
    ''' </summary>
    Public Shared exported_loadpatterns As New SortedDictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Maps each linear static case name to its one pattern name, filled by
    ''' CheckAllLoadCasesSinglePattern. Nothing in this structure clears it, so entries stay until
    ''' the same case name is written again.
    ''' </summary>
    Public Shared loadcases_to_patterns As New SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' The scale factor that pattern carries inside the case, keyed like loadcases_to_patterns.
    ''' Combination export multiplies it into each combination factor.
    ''' </summary>
    Public Shared loadcases_to_pattern_factors As New SortedDictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Once True, ImportInSAP adds every further dead-type record as a new pattern instead of
    ''' renaming the model's DEAD pattern.
    ''' </summary>
    Public Shared containsCaseNamedDead As Boolean = False

    Public Shared Sub ExportSAPLoadPatterns(ByVal model As cSapModel, ByVal f As cEXRFile)
        exported_loadpatterns.Clear()
        Dim ret As Integer

        ' ## Loop through load patterns, convert each one to a revit load case and write properties
        Dim NumberNames As Integer = 0
        Dim MyName() As String = Nothing
        ret = model.LoadPatterns.GetNameList(NumberNames, MyName)
        ' A failed call warns. An empty model returns silently, leaving f's arrays and counter
        ' exactly as they were.
        If ret <> 0 Or NumberNames = 0 Or MyName Is Nothing Then
            If ret <> 0 Then
                cEXRFile.AddExportWarning("Unable to get Load Patterns", "", Nothing, Nothing)
            End If
            Return
        End If

        Dim sn As String
        ' VB ReDim sets an inclusive upper bound, so each array gets NumberNames+1 slots with slot
        ' 0 left blank and entries stored from 1. For example, 3 patterns give length 4, using
        ' slots 1 to 3.
        ReDim f.RevitLoadCases(NumberNames)
        ReDim f.LoadCaseObjectNo(NumberNames)
        f.RevitLoadCases(0) = Nothing
        f.LoadCaseObjectNo(0) = 0

        For Each sn In MyName
            ' Because the map ignores case, a second name differing only in case is skipped.
            If Not exported_loadpatterns.ContainsKey(sn) Then
                ExportSAPLoadPattern(sn, model, f)
            End If
        Next

        ' Trims the arrays when some patterns were omitted. For example, 3 patterns with one
        ' omitted leave the count at 2, and since 3 < 4 the arrays shrink to length 3 (slot 0 plus
        ' 2 entries).
        If f.NumberRevitLoadCases + 1 < f.RevitLoadCases.Length Then
            ReDim Preserve f.RevitLoadCases(f.NumberRevitLoadCases)
            ReDim Preserve f.LoadCaseObjectNo(f.NumberRevitLoadCases)
        End If
    End Sub

    ''' <summary>
    ''' Appends one pattern to f when its type has a category code. Each export creates a new GUID
    ''' and sets ID to -1.
    ''' </summary>
    Private Shared Sub ExportSAPLoadPattern(ByVal n As String, ByVal model As cSapModel, ByVal f As cEXRFile)

        ' ## Extract properties of load pattern
        Dim ret As Integer
        Dim etype As eLoadPatternType = eLoadPatternType.LTYPE_OTHER
        ret = model.LoadPatterns.GetLoadType(n, etype)
        ' On failure etype keeps LTYPE_OTHER, which GetRevitCategory maps to -1, so the pattern is
        ' then omitted with a second warning.
        If ret <> 0 Then
            cEXRFile.AddExportWarning("Unable to get type of Load Case", n, Nothing, Nothing)
        End If

        Dim c As Integer = GetRevitCategory(etype)
        If c = -1 Then
            cEXRFile.AddExportWarning("Load Pattern omitted because it is not a predefined Revit category", n, Nothing, Nothing)
            Return
        End If

        ' ## Write properties of load pattern
        Dim l As New cRvtLoadCase
        l.Name = n
        Dim b As Guid = Guid.NewGuid()
        l.GUIDS.ETABSGUID = b.ToString()
        l.ID = -1
        l.category = c
        ' The counter is increased before writing, so the first stored pattern lands in slot 1.
        ' Its slot number is stored both as its object number and in exported_loadpatterns.
        f.NumberRevitLoadCases += 1
        f.RevitLoadCases(f.NumberRevitLoadCases) = l
        f.LoadCaseObjectNo(f.NumberRevitLoadCases) = f.NumberRevitLoadCases
        exported_loadpatterns(n) = f.NumberRevitLoadCases

    End Sub

    ''' <summary>
    ''' Returns the slot number stored at export, or -1 for a null, empty or unexported name. The
    ''' match ignores case.
    ''' </summary>
    Public Shared Function ProvideLcNoForLoadPat(patName As String, f As cEXRFile) As Integer
        If String.IsNullOrEmpty(patName) Then Return -1
        If Not exported_loadpatterns.ContainsKey(patName) Then Return -1
        Return exported_loadpatterns(patName)
    End Function


    ''' <summary>
    ''' Several SAP2000 types share one code; for example, dead and superdead both map to the first
    ''' code. Types with no counterpart return -1, which ExportSAPLoadPattern treats as "omit".
    ''' </summary>
    Public Shared Function GetRevitCategory(ByVal c As eLoadPatternType) As Integer
        Select Case c
            Case eLoadPatternType.LTYPE_DEAD, eLoadPatternType.LTYPE_SUPERDEAD
                Return -2005211
            Case eLoadPatternType.LTYPE_LIVE, eLoadPatternType.LTYPE_REDUCELIVE, eLoadPatternType.LTYPE_PATTERNLIVE
                Return -2005212
            Case eLoadPatternType.LTYPE_WIND
                Return -2005213
            Case eLoadPatternType.LTYPE_SNOW
                Return -2005214
            Case eLoadPatternType.LTYPE_ROOFLIVE, eLoadPatternType.LTYPE_ICE
                Return -2005215
            Case eLoadPatternType.LTYPE_IMPACT
                Return -2005216
            Case eLoadPatternType.LTYPE_TEMPERATURE, eLoadPatternType.LTYPE_TEMPERATUREGRADIENT
                Return -2005217
            Case eLoadPatternType.LTYPE_QUAKE
                Return -2005218
            Case eLoadPatternType.LTYPE_MOVE, eLoadPatternType.LTYPE_SETTLEMENT, eLoadPatternType.LTYPE_PRESTRESS
                Return -1
            Case eLoadPatternType.LTYPE_SHRINKAGE, eLoadPatternType.LTYPE_LOCKEDINFORCES, eLoadPatternType.LTYPE_CONSTRUCTION
                Return -1
            Case eLoadPatternType.LTYPE_CREEP, eLoadPatternType.LTYPE_BOUYANCY
                Return -1
            Case eLoadPatternType.LTYPE_WAVE, eLoadPatternType.LTYPE_STREAMFLOW
                Return -1
            Case eLoadPatternType.LTYPE_OTHER, eLoadPatternType.LTYPE_BRAKING
                Return -1
            Case Else
                Return -1
        End Select
    End Function

    Public Shared Function CheckAllLoadCasesSinglePattern(ByVal model As cSapModel, ByVal f As cEXRFile) As Boolean
        ' Returns true if every static SAP2000 load case is mapped to a single load pattern
        ' ## get list of load cases
        Dim NumberNames As Integer = 0
        Dim MyName() As String = Nothing
        Dim ret As Integer = model.LoadCases.GetNameList(NumberNames, MyName)
        If ret <> 0 Or NumberNames = 0 Or MyName Is Nothing Then
            If ret <> 0 Then
                cEXRFile.AddExportWarning("Unable to get Load Cases", "", Nothing, Nothing)
            End If
            ' An empty or unreadable case list counts as failure.
            Return False
        End If

        ' ## check all are mapped to a single static load pattern
        Dim sn As String
        Dim lp As String
        Dim lf As Double
        For Each sn In MyName
            ' Cases that are not linear static are skipped and cannot make the result False.
            If IsStaticSAPLoadCase(model, sn) Then
                lp = Nothing
                lf = 1.0

                ' Returns at the first multi-pattern case. Map entries already written for earlier
                ' cases remain.
                If Not IsSAPLoadCaseSingleLoadPattern(model, sn, lp, lf) Then
                    Return False
                End If
                loadcases_to_patterns(sn) = lp
                loadcases_to_pattern_factors(sn) = lf
            End If
        Next

        Return True
    End Function

    Public Shared Function IsStaticSAPLoadCase(ByVal model As cSapModel, ByVal n As String) As Boolean
        ' Returns true if the Load Case is static
        Dim etype As eLoadCaseType = eLoadCaseType.CASE_LINEAR_STATIC
        Dim SubType As eLoadPatternType = eLoadPatternType.LTYPE_OTHER
        Dim z, z1 As Integer
        z1 = 0
        z = 0
        ' If the call fails, etype keeps its starting value CASE_LINEAR_STATIC, so the case is
        ' still treated as static after the warning.
        If model.LoadCases.GetType_1(n, etype, 0, SubType, z, z1) <> 0 Then
            cEXRFile.AddExportWarning("Unable to get type of Load Case", n, Nothing, Nothing)
        End If
        Return (etype = eLoadCaseType.CASE_LINEAR_STATIC)
    End Function


    ''' <summary>
    ''' Succeeds only when the case has exactly one load entry and its kind is "Load"
    ''' (case-insensitive); only then are patName and sf written. For example, a case holding
    ''' DEAD×1.2 and LIVE×1.6 reports two entries and returns False with both outputs unchanged.
    ''' </summary>
    Private Shared Function IsSAPLoadCaseSingleLoadPattern(ByVal model As cSapModel, ByVal lcname As String, ByRef patName As String, ByRef sf As Double) As Boolean

        ' ## Get names of load types, pattern names and scale factors for the load case
        Dim NumberNames As Integer = 0
        Dim PatterNames() As String = Nothing
        Dim LoadNames() As String = Nothing
        Dim ScaleFactors() As Double = Nothing
        Dim ret As Integer = 0
        ret = model.LoadCases.StaticLinear.GetLoads(lcname, NumberNames, LoadNames, PatterNames, ScaleFactors)

        If ret <> 0 Then
            cEXRFile.AddExportWarning("Unable to get Load Patterns of Load Case", lcname, Nothing, Nothing)
            Return False
        End If

        If NumberNames <> 1 Then
            Return False
        End If

        If Not String.Compare(LoadNames(0), "Load", True) = 0 Then
            Return False
        End If

        patName = PatterNames(0)
        sf = ScaleFactors(0)

        Return True
    End Function


    ''' <summary>
    ''' Creates the SAP2000 load pattern for this record; every failure becomes a warning tagged
    ''' with ID rather than an exception.
    ''' </summary>
    Public Sub ImportInSAP(ByVal model As cSapModel)

        ' Only import load pattern if it is not a predefined SAP Dead load pattern
        Try
            Dim ret As Integer
            Dim sf As Double = SelfWeightCoeff
            Dim t As eLoadPatternType = SAPLoadPatternType
            ' The name test ignores case, so "Dead" or "dead" are skipped as well.
            If String.Compare(Name, "DEAD", True) = 0 Then Return


            ' The first dead-type record takes over the model's existing DEAD pattern and case by
            ' renaming both. If either rename fails, the flag stays False, so the next dead record
            ' tries the rename again.
            If t = eLoadPatternType.LTYPE_DEAD And Not containsCaseNamedDead Then
                ' ## If we have a Dead load pattern in Revit but there is not a Static Load Case named DEAD in SAP,
                ' rename the SAP DEAD load pattern and load case to the Revit load pattern name
                ret = model.LoadPatterns.ChangeName("DEAD", Name)
                Dim rc As Integer = model.LoadCases.ChangeName("DEAD", Name)
                If ret <> 0 Or rc <> 0 Then
                    cEXRFile.AddWarning("Unable to rename DEAD load pattern in SAP2000 to " & Name, ID, Nothing, Nothing, Nothing)
                    Return
                End If
                ' The DEAD pattern has now been used, so later dead patterns are added as new ones.
                containsCaseNamedDead = True

            Else
                ' Any category code that SAPLoadPatternType does not list ends up here.
                If t = eLoadPatternType.LTYPE_OTHER Then
                    cEXRFile.AddWarning(String.Format("Revit load category {0} mapped to Other in SAP2000 for load pattern", category), ID, Nothing, Nothing, Nothing)
                End If
                ' ## Add new static load pattern
                ret = model.LoadPatterns.Add(Name, t, sf, True)
                If ret <> 0 Then
                    cEXRFile.AddWarning("Unable to create load pattern in SAP2000", ID, Nothing, Nothing, Nothing)
                End If

            End If

        Catch ex As Exception
            cEXRFile.AddWarning("Unable to import load pattern into SAP2000 due to " & ex.Message, ID, Nothing, Nothing, Nothing)
            Return
        End Try

    End Sub

    ''' <summary>
    ''' Self-weight multiplier for a new pattern: 1.0 only for the dead type, so self weight is
    ''' counted in dead patterns and nowhere else.
    ''' </summary>
    Private ReadOnly Property SelfWeightCoeff() As Double
        Get
            If Not SAPLoadPatternType = eLoadPatternType.LTYPE_DEAD Then Return 0
            Return 1.0
        End Get
    End Property

    ''' <summary>
    ''' Reverses GetRevitCategory, but one type is returned per code, so the round trip loses
    ''' detail: a superdead pattern comes back as dead, and ice comes back as roof live.
    ''' </summary>
    Public ReadOnly Property SAPLoadPatternType() As eLoadPatternType
        Get
            Select Case category
                Case -2005211
                    Return eLoadPatternType.LTYPE_DEAD
                Case -2005212
                    Return eLoadPatternType.LTYPE_LIVE
                Case -2005213
                    Return eLoadPatternType.LTYPE_WIND
                Case -2005214
                    Return eLoadPatternType.LTYPE_SNOW
                Case -2005215
                    Return eLoadPatternType.LTYPE_ROOFLIVE
                Case -2005216
                    Return eLoadPatternType.LTYPE_IMPACT
                Case -2005217
                    Return eLoadPatternType.LTYPE_TEMPERATURE
                Case -2005218
                    Return eLoadPatternType.LTYPE_QUAKE
                Case Else
                    Return eLoadPatternType.LTYPE_OTHER
            End Select
        End Get
    End Property

End Structure
