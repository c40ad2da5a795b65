''' <summary>
''' Persists level settings and section-profile mappings in a side file next to the model, and
''' exports SAP2000 shell (area) loads into the area-load arrays of a cEXRFile. The map file shares
''' its path with the model but uses the extension EXRMap; the writer emits a version line, a
''' "Levels:" block and a "Sections profiles:" block, and the reader dispatches on those headers.
''' Each block ends at a blank line, which is how the readers hand control back to the header loop.
''' On the export side, CountSAPAreaLoads sizes the arrays before ExportSAPAreaLoads fills them.
''' ExportSAPAreaLoads gathers the uniform, uniform-to-frame and surface-pressure loads of each
''' shell, and ExportSAPAreaGenericLoad appends each accepted load.
''' </summary>
Friend Class cExrMapFile
    Public Shared Sub ReadExrMapFile(ByVal modelPath As String)
        ' Section mappings are cleared before the file check, so a missing or rejected file leaves
        ' no mappings from an earlier model, while StoredLevelInfo is not cleared here.
        cSxRSection.SectionMappings.Clear()
        Dim mapFileName As String = System.IO.Path.ChangeExtension(modelPath, "EXRMap")
        If Not System.IO.File.Exists(mapFileName) Then
            Return
        End If

        Dim linePos As Integer
        Dim line As String
        Using sr As System.IO.StreamReader = New System.IO.StreamReader(mapFileName)
        'Read in version number
        line = SearchForKeyWordInFile(sr, "Version = ")
        If line Is Nothing Then
            Return
        End If
        Dim dVersion As Double = 0
        ' The value starts 10 characters after the match, the length of "Version = ", so "Version
        ' = 1.0" yields "1.0", which is parsed with the invariant culture.
        linePos = line.IndexOf("Version = ")
        Try
            Dim sVersion As String = line.Substring(linePos + 10)
            dVersion = Double.Parse(sVersion, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception

        End Try
        ' A parse failure leaves dVersion at 0, so an unreadable version stops reading just like
        ' version 0 or anything above 1.0.
        If dVersion = 0 Or dVersion > 1 Then Return
        line = LookForNonBlankLine(sr)
        ' Header loop: each block reader consumes its lines up to and including the terminating
        ' blank line, then the next non-blank line is tested as a header; unrecognised lines are
        ' skipped.
        While line IsNot Nothing
            Dim startLine As String
            startLine = line.Trim
            Select Case startLine
                Case "Levels:"
                    ReadLevelInfo(sr)
                    line = LookForNonBlankLine(sr)
                Case "Sections profiles:"
                    ReadSectionsMappingsFromFile(sr)
                    line = LookForNonBlankLine(sr)
                Case Else
                    line = LookForNonBlankLine(sr)
            End Select
        End While
        sr.Close()
        End Using
        Return
    End Sub

    ''' <summary>
    ''' Consumes lines until one contains the keyword anywhere in it, returning that line, or
    ''' Nothing at end of stream; the matching line is consumed too.
    ''' </summary>
    Public Shared Function SearchForKeyWordInFile(ByVal sr As System.IO.StreamReader, ByVal what As String) As String
        Dim line As String = sr.ReadLine
        While line IsNot Nothing
            Dim linePos As Integer = line.IndexOf(what)
            If linePos <> -1 Then
                Return line
            End If
            line = sr.ReadLine
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Skips empty and whitespace-only lines; returns the first other line untrimmed, or Nothing at
    ''' end of stream.
    ''' </summary>
    Public Shared Function LookForNonBlankLine(ByVal sr As System.IO.StreamReader) As String
        Dim line As String = sr.ReadLine
        While line IsNot Nothing
            If Not (String.IsNullOrEmpty(line) OrElse String.IsNullOrEmpty(line.Trim)) Then
                Return line
            End If
            line = sr.ReadLine
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads "key;value1;value2" lines until a blank line or end of stream; the blank line is
    ''' consumed, which leaves the header loop positioned for the next header.
    ''' </summary>
    Public Shared Sub ReadSectionsMappingsFromFile(ByVal sr As System.IO.StreamReader)
        Dim line As String = sr.ReadLine
        While line IsNot Nothing
            If String.IsNullOrEmpty(line) OrElse String.IsNullOrEmpty(line.Trim) Then Exit Sub
            Dim ary() As String = line.Split(";"c)
            ' Lines without exactly three fields are ignored, and a repeated key overwrites the
            ' earlier mapping through the indexer.
            If ary IsNot Nothing AndAlso ary.Count = 3 Then
                cSxRSection.SectionMappings(ary(0)) = New PairStrings(ary(1), ary(2))
            End If
            line = sr.ReadLine
        End While
    End Sub

    ''' <summary>
    ''' Reads level lines in the writer's field order: elevation; on flag; cutoff; user-elevation
    ''' flag; user elevation; named-by-user flag; name.
    ''' </summary>
    Public Shared Sub ReadLevelInfo(ByVal sr As System.IO.StreamReader)
        Dim line As String = sr.ReadLine
        While line IsNot Nothing
            If String.IsNullOrEmpty(line) OrElse String.IsNullOrEmpty(line.Trim) Then Exit Sub
            Dim ary() As String = line.Split(";"c)
            ' Name is the last field, so a name containing ';' gives more than seven fields and
            ' the line is ignored.
            If ary IsNot Nothing AndAlso ary.Count = 7 Then
                Try
                    ' These parses use the current culture, like the "F3" formatting in the
                    ' writer; any parse failure drops only this line through the empty Catch.
                    Dim elevation As Double = Double.Parse(ary(0))
                    Dim ison As Integer = Integer.Parse(ary(1))
                    Dim cutOff As Double = Double.Parse(ary(2))
                    Dim hasUserElev As Integer = Integer.Parse(ary(3))
                    Dim userElev As Double = Double.Parse(ary(4))
                    Dim namedByUser As Integer = Integer.Parse(ary(5))
                    Dim name As String = ary(6)
                    Dim linfo As New Form1LevelInfo
                    linfo.Init(elevation, cutOff, name)
                    linfo.isOn = If(ison = 0, False, True)
                    ' The integer flag is used as a Boolean, so any nonzero value sets userElev;
                    ' otherwise userElev keeps whatever Init left.
                    If hasUserElev Then
                        linfo.userElev = userElev
                    End If
                    linfo.nameByUser = If(namedByUser = 0, False, True)
                    ' Levels are keyed by elevation, so a later line with the same elevation
                    ' replaces the earlier one.
                    Form1LevelInfo.StoredLevelInfo.Item(elevation) = linfo
                Catch ex As Exception

                End Try
            End If
            line = sr.ReadLine
        End While
    End Sub

    ''' <summary>
    ''' Writes the file read by ReadExrMapFile; the blank lines after each block are what end
    ''' ReadLevelInfo and ReadSectionsMappingsFromFile.
    ''' </summary>
    Public Shared Sub WriteExrMapFile(ByVal modelPath As String)
        Dim mapFileName As String = System.IO.Path.ChangeExtension(modelPath, "EXRMap")
        ' With nothing to store, an existing map file is deleted rather than left behind, so the
        ' next read finds no stale data.
        If Form1LevelInfo.StoredLevelInfo.Count = 0 AndAlso cSxRSection.SectionMappings.Count = 0 Then
            If System.IO.File.Exists(mapFileName) Then
                System.IO.File.Delete(mapFileName)
            End If
            Exit Sub
        End If
        Dim sw As New System.IO.StreamWriter(mapFileName)
        sw.Write("Version = 1.0")
        sw.WriteLine()
        sw.Write("Levels:")
        sw.WriteLine()
        For Each kvp As KeyValuePair(Of Double, Form1LevelInfo) In Form1LevelInfo.StoredLevelInfo
            Dim storedElevation As Double = kvp.Key
            Dim info As Form1LevelInfo = kvp.Value
            ' Three-decimal formatting, e.g. 3.5 becomes "3.500"; the reader keys levels by this
            ' rounded value, not the in-memory key.
            sw.Write(storedElevation.ToString("F3"))
            sw.Write(";"c)
            sw.Write(If(info.isOn, "1", "0"))
            sw.Write(";"c)
            sw.Write(info.cutoff.ToString("F3"))
            sw.Write(";"c)
            sw.Write(If(info.userElev.HasValue, "1", "0"))
            sw.Write(";"c)
            ' The fifth field, read back as the user elevation, is taken from info.Elevation.
            sw.Write(info.Elevation.ToString("F3"))
            sw.Write(";"c)
            sw.Write(If(info.nameByUser, "1", "0"))
            sw.Write(";"c)
            sw.Write(info.name)
            sw.WriteLine()
        Next
        sw.WriteLine()
        sw.Write("Sections profiles:")
        sw.WriteLine()
        ' Fields are joined with ';' as written, so values containing ';' will not read back as
        ' three fields.
        For Each kvp As KeyValuePair(Of String, PairStrings) In cSxRSection.SectionMappings
            sw.Write(kvp.Key)
            sw.Write(";"c)
            sw.Write(kvp.Value.string1)
            sw.Write(";"c)
            sw.Write(kvp.Value.string2)
            sw.WriteLine()
        Next
        sw.WriteLine()
        sw.Close()
    End Sub


End Class

''' <summary>
''' One area load in the EXR file layout: a polygon outline with a per-vertex force vector, filled
''' by Init with 1-based arrays whose index 0 is unused.
''' </summary>
Structure cRvtAreaLoad
    Dim GUIDS As StrGUIDS
    Dim ID As Integer
    Dim LoadCaseName As String
    Dim LoadCaseNo As Integer
    'Reference points On the plane of the loaded area, RefPoints(0) is the point of the center of gravity (MOVED to CurvePoints array, see below)
    Dim NumberRefPoints As Integer

    Dim NumberCurvePoints As Integer
    Dim RefPointX() As Double
    Dim RefPointY() As Double
    Dim RefPointZ() As Double
    Dim CurvePointX() As Double
    Dim CurvePointY() As Double
    Dim CurvePointz() As Double

    Dim ForceX() As Double
    Dim ForceY() As Double
    Dim ForceZ() As Double

    Dim Force1x As Double 'obsolete
    Dim Force2x As Double 'obsolete
    Dim Force3x As Double 'obsolete
    Dim Force1y As Double 'obsolete
    Dim Force2y As Double 'obsolete
    Dim Force3y As Double 'obsolete
    Dim Force1z As Double 'obsolete
    Dim Force2z As Double 'obsolete
    Dim Force3z As Double 'obsolete
    Dim area As Double
    ''' <summary>
    ''' Init sets LoadX/Y/Z to the same projected vector it writes into every ForceX/Y/Z entry.
    ''' </summary>
    Dim LoadX As Double 'area load, kN/sq.m
    Dim LoadY As Double 'area load, kN/sq.m
    Dim LoadZ As Double 'area load, kN/sq.m

    ''' <summary>
    ''' Estimates how many area loads ExportSAPAreaLoads will produce, so it can size the export
    ''' arrays; it returns 0 for a null model or when the name list call fails or is empty.
    ''' </summary>
    Public Shared Function CountSAPAreaLoads(ByVal model As SAP2000v16.cSapModel) As Integer
        If model Is Nothing Then Return 0
        Dim count As Integer = 0
        Dim areaNames() As String = Nothing
        Dim numAreas As Integer = 0
        Dim ret As Integer = model.AreaObj.GetNameList(numAreas, areaNames)
        If Not ret = 0 OrElse numAreas = 0 OrElse areaNames Is Nothing Then Return 0

        For Each areaName As String In areaNames
            Dim pt1 As System.Nullable(Of System.Windows.Media.Media3D.Point3D)
            Dim isPlanar As Boolean
            Dim isVertical As Boolean
            Dim coplanar As Boolean
            Dim numberOffendingPts As Integer

            ' Shells that IsCoplanar rejects contribute no loads to the count.
            If Not cSxRArea.IsCoplanar(model, areaName, isPlanar, isVertical, coplanar, numberOffendingPts, pt1) Then
                Continue For
            End If
            Dim numberPatLoads As Integer = 0
            Dim itemNames() As String = Nothing
            Dim patNames() As String = Nothing
            Dim coordSys() As String = Nothing
            Dim loadDirs() As Integer = Nothing
            Dim values() As Double = Nothing
            ' The same out arrays are reused by each of the three load queries; each call
            ' overwrites them and numberPatLoads.
            ret = model.AreaObj().GetLoadUniform(areaName, numberPatLoads, itemNames, patNames, coordSys, loadDirs _
                                                , values)
            If ret = 0 Then
                For i As Integer = 0 To numberPatLoads - 1
                    ' Same direction filter as the uniform and uniform-to-frame exporters:
                    ' directions 1 and 2 are not counted.
                    If Not loadDirs(i) = 1 And Not loadDirs(i) = 2 Then
                        count += 1
                    End If
                Next
            End If

            Dim frameNames() As Integer = Nothing
            ret = model.AreaObj().GetLoadUniformToFrame(areaName, numberPatLoads, itemNames, patNames, coordSys _
                                                        , loadDirs, values, frameNames)
            If ret = 0 Then
                For i As Integer = 0 To numberPatLoads - 1
                    If Not loadDirs(i) = 1 And Not loadDirs(i) = 2 Then
                        count += 1
                    End If
                Next
            End If

            Dim loadFaces() As Integer = Nothing
            Dim patterns() As String = Nothing
            ret = model.AreaObj().GetLoadSurfacePressure(areaName, numberPatLoads, itemNames, patNames, loadFaces _
                                                         , values, patterns)
            If ret = 0 Then
                For i As Integer = 0 To numberPatLoads - 1
                    'Either a load case, or a global direction for the pressure. If it is a global direction, then the LoadCase should be blank
                    If String.IsNullOrEmpty(patterns(i)) AndAlso (loadFaces(i) = -1 Or loadFaces(i) = -2) Then
                        count += 1
                    End If
                Next
            End If

        Next
        Return count
    End Function

    ''' <summary>
    ''' Fills f.RevitAreaLoads and f.AreaLoadObjectNo starting at index 1 and updates countBox as
    ''' progress. Entries are appended after f.NumberRevitAreaLoads's current value, so it must be
    ''' zero on entry to line up with the freshly sized arrays.
    ''' </summary>
    Public Shared Sub ExportSAPAreaLoads(ByVal model As SAP2000v16.cSapModel, ByVal f As cEXRFile, ByVal countBox As CheckBox, ByVal numberSAPAreaLoads As Integer)
        If numberSAPAreaLoads = 0 Then Exit Sub
        countBox.Enabled = True
        countBox.Text = "Counting Area Loads"
        ' ReDim takes the upper bound, so for a count of 5 the arrays hold indices 0 to 5 and
        ' index 0 is a placeholder.
        ReDim f.RevitAreaLoads(numberSAPAreaLoads)
        ReDim f.AreaLoadObjectNo(numberSAPAreaLoads)
        f.RevitAreaLoads(0) = New cRvtAreaLoad
        f.AreaLoadObjectNo(0) = 0
        Dim areaNames() As String = Nothing
        Dim numAreas As Integer = 0
        model.AreaObj.GetNameList(numAreas, areaNames)
        Dim counter As Integer = 0
        Dim areaName As String
        If numAreas > 0 AndAlso Not areaNames Is Nothing Then
            For Each areaName In areaNames
                Dim points() As System.Windows.Media.Media3D.Point3D = cSxRArea.GetSAPPoints(model, areaName)
                ' Shells whose coordinates cannot be read are skipped with a warning; the centre
                ' of mass used to locate later warnings is computed only once points exist.
                If points Is Nothing Then
                    cEXRFile.AddExportWarning("Unable to retrieve Shell object coordinates and omitting its area loads", areaName, Nothing, Nothing)
                Else
                    Dim gCol As New ZENLELIXPolygon(points)
                    Dim pc1 As System.Nullable(Of System.Windows.Media.Media3D.Point3D) = gCol.CenterOfMass
                    Dim isNotPlanar As Boolean = False
                    Dim isVertical As Boolean = False

                    ' Non-planar shells and nearly vertical ones are warned about and their loads
                    ' skipped; only shells passing both checks are exported.
                    If Not cSxRArea.CoplanarPoints(points, Nothing, isNotPlanar, isVertical) Then
                        cEXRFile.AddExportWarning("Omitted area loads because the underlying Shell object is not planar", areaName, pc1, Nothing)
                    ElseIf isVertical Then
                        cEXRFile.AddExportWarning("Omitted area loads because the underlying Shell object is almost vertical, but not quite", areaName, pc1, Nothing)
                    Else
                        ' Each exporter returns how many loads it appended, so counter tracks the
                        ' total exported so far.
                        counter += ExportSAPAreaUniformLoads(model, areaName, f, points, pc1) 'Load name, load value, load direction
                        counter += ExportSAPAreaUniformToFrameLoads(model, areaName, f, points, pc1) 'Load name, load value, load direction
                        counter += ExportSAPAreaSurfacePressureLoads(model, areaName, f, points, pc1) 'Load name, load value, load direction
                        WarnWindPressureLoads(model, areaName, pc1)

                        ' The label refreshes on the first load, on multiples of counterFrequency
                        ' and at the counted total; since counter can advance by several per
                        ' shell, some multiples are passed over.
                        If counter = 1 Or counter Mod ImportForm.counterFrequency = 0 Or counter = numberSAPAreaLoads Then
                            countBox.Text = counter.ToString & " Area Loads"
                            countBox.Refresh()
                        End If
                    End If
                End If
            Next
        End If
        ' Shrinks the arrays when fewer loads were exported than counted: counted 5, exported 3
        ' gives length 6, and 3 + 1 < 6 trims them to indices 0 to 3.
        If f.NumberRevitAreaLoads + 1 < f.RevitAreaLoads.Length Then
            ReDim Preserve f.RevitAreaLoads(f.NumberRevitAreaLoads)
            ReDim Preserve f.AreaLoadObjectNo(f.NumberRevitAreaLoads)
        End If
    End Sub

    ''' <summary>
    ''' Exports surface-pressure loads on faces -1 and -2 only; entries on other faces are skipped
    ''' without a warning.
    ''' </summary>
    Private Shared Function ExportSAPAreaSurfacePressureLoads(ByVal model As SAP2000v16.cSapModel, ByVal areaName As String, ByVal f As cEXRFile, ByVal points() As System.Windows.Media.Media3D.Point3D, ByVal pt1 As System.Nullable(Of System.Windows.Media.Media3D.Point3D)) As Integer
        Dim count As Integer = 0
        Dim numberPatLoads As Integer = 0
        Dim itemNames() As String = Nothing
        Dim patNames() As String = Nothing
        Dim loadDirs() As Integer = Nothing
        Dim values() As Double = Nothing
        Dim jointPats() As String = Nothing
        Dim ret As Integer = model.AreaObj().GetLoadSurfacePressure(areaName, numberPatLoads, itemNames, patNames, loadDirs _
                                                                    , values, jointPats)
        ' A failed call warns and returns 0, while a successful call with no loads returns 0
        ' silently.
        If Not (ret = 0) Or numberPatLoads = 0 Then
            If Not (ret = 0) Then
                cEXRFile.AddExportWarning("Unable to get Shell object uniform loads", areaName, pt1, Nothing)
            End If
            Return count
        End If
        count = 0
        For i As Integer = 0 To numberPatLoads - 1
            If Not (loadDirs(i) = -1) And Not (loadDirs(i) = -2) Then Continue For
            'Either a load case, or a global direction for the pressure. If it is a global direction, then the LoadCase should be blank
            If Not String.IsNullOrEmpty(jointPats(i)) Then
                cEXRFile.AddExportWarning("Omitted Shell object surface pressure load with a joint pattern", areaName, pt1, Nothing)
                Continue For
            End If
            'SAP value is in pressure units (like KN/m2)
            Dim loadPatName As String = patNames(i)
            Dim v As Double = values(i)
            Dim dir As Integer = loadDirs(i)
            If ExportSAPAreaGenericLoad(loadPatName, v, dir, points, f, areaName, pt1) Then count += 1
        Next
        Return count
    End Function

    ''' <summary>
    ''' Exports uniform-to-frame loads in global or local coordinates whose direction is neither 1
    ''' nor 2; distribution to frames is not kept, only pattern, value and direction.
    ''' </summary>
    Private Shared Function ExportSAPAreaUniformToFrameLoads(ByVal model As SAP2000v16.cSapModel, ByVal areaName As String, ByVal f As cEXRFile, ByVal points() As System.Windows.Media.Media3D.Point3D, ByVal pt1 As System.Nullable(Of System.Windows.Media.Media3D.Point3D)) As Integer
        Dim count As Integer = 0
        Dim numberPatLoads As Integer = 0
        Dim itemNames() As String = Nothing
        Dim patNames() As String = Nothing
        Dim coordSys() As String = Nothing
        Dim loadDirs() As Integer = Nothing
        Dim values() As Double = Nothing
        Dim frameNames() As Integer = Nothing
        Dim ret As Integer = model.AreaObj.GetLoadUniformToFrame(areaName, numberPatLoads, itemNames, patNames, coordSys _
                                                                 , loadDirs, values, frameNames)
        If Not (ret = 0) Or numberPatLoads = 0 Then
            If Not (ret = 0) Then
                cEXRFile.AddExportWarning("Unable to get Shell object uniform-to-frame loads", areaName, pt1, Nothing)
            End If
            Return count
        End If
        count = 0
        For j As Integer = 0 To numberPatLoads - 1
            Dim loadPatName As String = patNames(j)
            Dim loadCoord As String = "Global"
            ' Without a coordinate-system array the load is treated as global; names are trimmed
            ' and compared case-insensitively, so "LOCAL " counts as local.
            If coordSys IsNot Nothing Then loadCoord = Trim(coordSys(j))
            Dim isLocal As Boolean = (String.Compare(loadCoord, "Local", True) = 0)
            Dim isGlobal As Boolean = (String.Compare(loadCoord, "Global", True) = 0)
            If Not (isLocal) AndAlso Not (isGlobal) Then
                cEXRFile.AddExportWarning("Omitted Shell object uniform-to-frame load because it is neither global nor local", areaName, pt1, Nothing)
                Continue For
            End If
            Dim v As Double = values(j)
            Dim dir As Integer = loadDirs(j)
            ' Directions 1 and 2 are skipped without a warning, matching the filter in
            ' CountSAPAreaLoads.
            If Not (loadDirs(j) = 1) And Not (loadDirs(j) = 2) Then
                If ExportSAPAreaGenericLoad(loadPatName, v, dir, points, f, areaName, pt1) Then count += 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Same flow as ExportSAPAreaUniformToFrameLoads, applied to the uniform loads of the shell.
    ''' </summary>
    Private Shared Function ExportSAPAreaUniformLoads(ByVal model As SAP2000v16.cSapModel, ByVal areaName As String, ByVal f As cEXRFile, ByVal points() As System.Windows.Media.Media3D.Point3D, ByVal pt1 As System.Nullable(Of System.Windows.Media.Media3D.Point3D)) As Integer
        Dim count As Integer = 0
        Dim numberPatLoads As Integer = 0
        Dim itemNames() As String = Nothing
        Dim patNames() As String = Nothing
        Dim coordSys() As String = Nothing
        Dim loadDirs() As Integer = Nothing
        Dim values() As Double = Nothing
        Dim ret As Integer = model.AreaObj.GetLoadUniform(areaName, numberPatLoads, itemNames, patNames, coordSys _
                                                          , loadDirs, values)
        If Not (ret = 0) Or numberPatLoads = 0 Then
            If Not (ret = 0) Then
                cEXRFile.AddExportWarning("Unable to get Shell object uniform-to-frame loads", areaName, pt1, Nothing)
            End If
            Return count
        End If
        count = 0
        For j As Integer = 0 To numberPatLoads - 1
            Dim loadPatName As String = patNames(j)
            Dim loadCoord As String = "Global"
            If coordSys IsNot Nothing Then loadCoord = Trim(coordSys(j))
            Dim isLocal As Boolean = (String.Compare(loadCoord, "Local", True) = 0)
            Dim isGlobal As Boolean = (String.Compare(loadCoord, "Global", True) = 0)
            If Not (isLocal) AndAlso Not (isGlobal) Then
                cEXRFile.AddExportWarning("Omitted Shell object uniform load because it is neither global nor local", areaName, pt1, Nothing)
                Continue For
            End If
            Dim v As Double = values(j)
            Dim dir As Integer = loadDirs(j)
            If Not (loadDirs(j) = 1) And Not (loadDirs(j) = 2) Then
                If ExportSAPAreaGenericLoad(loadPatName, v, dir, points, f, areaName, pt1) Then count += 1
            End If
        Next
        Return count
    End Function

    ''' <summary>
    ''' Resolves the load case, converts value and direction into a vector through
    ''' cSxRArea.SetLoadMagnitude, and appends a new cRvtAreaLoad; returns True only when a load was
    ''' appended.
    ''' </summary>
    Private Shared Function ExportSAPAreaGenericLoad(ByVal loadPatName As String, ByVal v As Double, ByVal dir As Integer, ByVal points() As System.Windows.Media.Media3D.Point3D _
    , ByVal f As cEXRFile, ByVal areaName As String, ByVal pt1 As System.Nullable(Of System.Windows.Media.Media3D.Point3D)) As Boolean
        Dim lcNo As Integer = cRvtLoadCase.ProvideLcNoForLoadPat(loadPatName, f)
        ' A result of -1 means no load case could be provided for the pattern, so the load is
        ' dropped.
        If lcNo = -1 Then
            cEXRFile.AddExportWarning("Omitted Shell object distributed load because load pattern " & loadPatName & " is undefined", areaName, pt1, Nothing)
            Return False
        End If
        Dim projectedLoad As System.Windows.Media.Media3D.Vector3D
        If Not cSxRArea.SetLoadMagnitude(v, dir, points, projectedLoad) Then
            cEXRFile.AddExportWarning("Unable to retrieve Shell object uniform load direction ", areaName, pt1, Nothing)
            Return False
        End If
        ' A near-zero projected vector drops the load; the warning is given only when the input
        ' value itself exceeds the tolerance, so zero-valued loads vanish silently.
        If Vector3DCompare.ZeroLengthVector(projectedLoad, cRvtLineLoad.mergeTolerance) Then
            If Not (System.Math.Abs(v) <= cRvtLineLoad.mergeTolerance) Then
                cEXRFile.AddExportWarning("Omitted Shell object load because projected load direction is parallel to member", areaName, pt1, Nothing)
            End If
            Return False
        End If
        'Success
        Dim rvtLoad As cRvtAreaLoad = New cRvtAreaLoad
        Dim isPoint As Boolean = False
        rvtLoad.Init(loadPatName, lcNo, points, projectedLoad)
        ' The counter is incremented before the store, so the first load lands at index 1 and
        ' index 0 stays the placeholder.
        f.NumberRevitAreaLoads += 1
        f.RevitAreaLoads(f.NumberRevitAreaLoads) = rvtLoad
        f.AreaLoadObjectNo(f.NumberRevitAreaLoads) = f.NumberRevitAreaLoads
        Return True
    End Function

    ''' <summary>
    ''' Wind pressure loads are never exported; a shell that has any only gets a warning.
    ''' </summary>
    Private Shared Sub WarnWindPressureLoads(ByVal model As SAP2000v16.cSapModel, ByVal areaName As String, ByVal pt1 As System.Nullable(Of System.Windows.Media.Media3D.Point3D))
        Dim numberPatLoads As Integer = 0
        Dim patNames() As String = Nothing
        Dim coordSys() As String = Nothing
        Dim loadDirs() As Integer = Nothing
        Dim values() As Double = Nothing
        Dim ret As Integer = model.AreaObj().GetLoadWindPressure(areaName, numberPatLoads, patNames, coordSys, loadDirs _
                                                         , values)
        If ret = 0 AndAlso numberPatLoads > 0 Then
            cEXRFile.AddExportWarning("Omitted Shell object wind pressure load", areaName, pt1, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds the load record with a fresh GUID and ID -1; every vertex gets the same force vector
    ''' because the load is uniform.
    ''' </summary>
    Private Sub Init(ByVal lcName As String, ByVal lcNo As Integer, ByVal points() As System.Windows.Media.Media3D.Point3D _
    , ByVal p As System.Windows.Media.Media3D.Vector3D)
        Dim g As Guid = Guid.NewGuid
        GUIDS.ETABSGUID = g.ToString
        ID = -1
        LoadCaseName = lcName
        LoadCaseNo = lcNo
        NumberCurvePoints = points.Length
        ' Arrays are sized Length + 1 so vertices sit at indices 1 to Length; a four-corner shell
        ' gives arrays of five with entries 1 to 4.
        ReDim CurvePointX(NumberCurvePoints)
        ReDim CurvePointY(NumberCurvePoints)
        ReDim CurvePointz(NumberCurvePoints)
        ReDim ForceX(NumberCurvePoints)
        ReDim ForceY(NumberCurvePoints)
        ReDim ForceZ(NumberCurvePoints)
        ReDim RefPointX(1)
        ReDim RefPointY(1)
        ReDim RefPointZ(1)
        'Copy in the curve points
        For i As Integer = 0 To points.Length - 1
            CurvePointX(i + 1) = points(i).X
            CurvePointY(i + 1) = points(i).Y
            CurvePointz(i + 1) = points(i).Z
            ForceX(i + 1) = p.X
            ForceY(i + 1) = p.Y
            ForceZ(i + 1) = p.Z
        Next
        LoadX = p.X
        LoadY = p.Y
        LoadZ = p.Z
    End Sub

    ''' <summary>
    ''' Importing area loads into SAP2000 only records a warning for this load's ID; nothing is
    ''' created in the model.
    ''' </summary>
    Public Sub ImportInSAP(ByVal model As SAP2000v16.cSapModel)
        cEXRFile.AddWarning("Area load not imported into SAP2000", Me.ID, Nothing, Nothing, Nothing)
    End Sub
End Structure
