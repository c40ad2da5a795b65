''' <summary>
''' Describes a frame or floor section on the Revit side and converts it to and from SAP2000 frame
''' and shell properties. Initialize turns an existing SAP frame property into a Revit family type
''' name and a 1-based list of named dimensions. ImportLineSection goes the other way: it reuses a
''' property already in the model, then tries a section catalog file, then rebuilds the shape from
''' the stored dimensions through the Import*Section helpers. ImportFloorSection and
''' ImportWallSection define shell properties from layer thicknesses. Shared dictionaries cache
''' model and catalog property names, so each source is queried once and later lookups stay in
''' memory.
''' </summary>
Structure cRvtSection
    ''' <summary>
    ''' Set after the first query even when GetNameList failed, so InModel never asks SAP again; the
    ''' Import functions keep the cache current instead.
    ''' </summary>
    Shared gotModelSectionNames As Boolean
    ''' <summary>
    ''' Case-insensitive set of frame property names known in the SAP model, key equal to value,
    ''' filled by GetModelSectionNames and extended by each successful import.
    ''' </summary>
    Shared modelSectionNames As New Generic.SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Shared nullSection As New cRvtSection
    ''' <summary>
    ''' Catalog paths already read, keyed with the default case-sensitive comparer and marked even
    ''' when the read returned nothing, so each spelling of a path is read at most once.
    ''' </summary>
    Shared gotFileSectionNames As New Generic.SortedDictionary(Of String, Boolean)
    ''' <summary>
    ''' Catalogs that returned no sections; InSectionsFile answers False for these without reading
    ''' them again.
    ''' </summary>
    Shared illegibleSectionFiles As New Generic.SortedDictionary(Of String, Boolean)
    ''' <summary>
    ''' Maps a section name, ignoring case, to the catalog it was found in; a name present in a
    ''' later catalog replaces the earlier path.
    ''' </summary>
    Shared fileSectionNames As New Generic.SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' A section name listed here gets "-" plus the material name appended, e.g. "R1" with "C30"
    ''' becomes "R1-C30", giving one SAP property per material.
    ''' </summary>
    Shared sectionNamesWithSeveralMaterials As New Generic.SortedDictionary(Of String, Boolean)
    ''' <summary>
    ''' Maps a Revit section name to the catalog section name that ImportLineSection looks up and
    ''' imports.
    ''' </summary>
    Shared unknownSectionsMapping As New Generic.SortedDictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private Shared SAPWallPropertySuffix As String = "-WALL"
    ''' <summary>
    ''' Selects the "M_" family names in Initialize; only the False initializer is shown.
    ''' </summary>
    Shared writeMetric As Boolean = False
    ''' <summary>
    ''' Names to which ImportWallSection appends SAPWallPropertySuffix, so a wall shell does not
    ''' take over a floor shell of the same name.
    ''' </summary>
    Public Shared sectionNamesCommonToWallsandFloors As New Generic.SortedDictionary(Of String, Boolean)
    Public name As String
    Public Type As String
    Public ID As Integer
    Public numberParameters As Integer
    ''' <summary>
    ''' 1-based: ReDim parameters(n) leaves index 0 unused and numberParameters is set to n.
    ''' </summary>
    Public parameters() As cRvtParameter
    Public matNo As Integer
    Public numberLayers As Integer
    ''' <summary>
    ''' Layers run from 1 to numberLayers, with thickness and material ID read at the same index.
    ''' </summary>
    Public layerThickness() As Double
    Public layerMaterialID() As Integer

    ''' <summary>
    ''' Reloads the model property cache from scratch. It asks SAP for frame property names with the
    ''' filter value passed as zero.
    ''' </summary>
    Shared Sub GetModelSectionNames(ByVal model As SAP2000v16.cSapModel)
        modelSectionNames.Clear()
        Dim propNames() As String = Nothing
        Dim NumberNames As Integer
        Dim ret As Long = model.PropFrame.GetNameList(NumberNames, propNames, CType(0, SAP2000v16.eFramePropType))
        ' A failed call only adds a warning; the cache is still marked as read and filled with
        ' whatever came back.
        If ret <> 0 Then
            cEXRFile.AddWarning("Call to GetNameList failed", -1, Nothing, Nothing, Nothing)
        End If
        gotModelSectionNames = True
        ' An empty model leaves an empty cache that is nonetheless marked as read.
        If NumberNames = 0 Or propNames Is Nothing Then Exit Sub
        Dim i As Integer
        For i = 0 To NumberNames - 1
            modelSectionNames(propNames(i)) = propNames(i)
        Next
    End Sub

    ''' <summary>
    ''' Reads every section name in one catalog file and records which catalog each name came from.
    ''' </summary>
    Shared Sub GetSectionFileSectionNames(ByVal model As SAP2000v16.cSapModel, ByVal sapSectionsCatalog As String)
        Dim PropNames() As String = Nothing
        Dim Types() As SAP2000v16.eFramePropType = Nothing
        Dim NumberNames As Integer
        Dim ret As Long = model.PropFrame.GetPropFileNameList(sapSectionsCatalog, NumberNames, _
                            PropNames, Types, CType(0, SAP2000v16.eFramePropType))
        ' The catalog is flagged as illegible, but there is no early exit; the loop runs
        ' NumberNames times and the file is still marked as read.
        If NumberNames = 0 Or PropNames Is Nothing Or Types Is Nothing Then
            cEXRFile.AddWarning(String.Format("Could not retrieve sections from {0}", sapSectionsCatalog), -1, Nothing, Nothing, Nothing)
            illegibleSectionFiles(sapSectionsCatalog) = True
        End If
        Dim i As Integer
        For i = 0 To NumberNames - 1
            fileSectionNames(PropNames(i)) = sapSectionsCatalog
        Next
        gotFileSectionNames(sapSectionsCatalog) = True
    End Sub

    ''' <summary>
    ''' Loads the model cache on first use, then answers from memory only.
    ''' </summary>
    Shared Function InModel(ByVal compoundName As String, ByVal model As SAP2000v16.cSapModel) As Boolean
        If Not gotModelSectionNames Then
            GetModelSectionNames(model)
        End If
        Return modelSectionNames.ContainsKey(compoundName)
    End Function

    ''' <summary>
    ''' Each Import*Section helper follows the same pattern: build the compound name, return it if
    ''' the model already has it, otherwise define it. A nonzero SAP return gives Nothing. Success
    ''' adds the name to the cache, so a repeat call returns it without calling SAP.
    ''' </summary>
    Shared Function ImportAngleSection(ByVal model As SAP2000v16.cSapModel, ByVal matName As String, ByVal sectionName As String, _
                                       ByVal b As Double, ByVal h As Double, ByVal tf As Double, ByVal tw As Double) As String
        Dim compoundName As String = sectionName
        If sectionNamesWithSeveralMaterials.ContainsKey(sectionName) Then
            compoundName += "-" + matName
        End If
        If InModel(compoundName, model) Then Return compoundName

        ' h goes before b in the SAP call.
        Dim ret As Long = model.PropFrame.SetAngle(compoundName, matName, h, b, tf, tw, -1, "", "")
        ' Any nonzero Long converts to True here, so every SAP error code returns Nothing.
        If ret Then Return Nothing
        modelSectionNames(compoundName) = compoundName
        Return compoundName
    End Function

    Shared Function ImportCircularSection(ByVal model As SAP2000v16.cSapModel, ByVal matName As String, ByVal sectionName As String, _
                                          ByVal d As Double) As String
        Dim compoundName As String = sectionName
        If sectionNamesWithSeveralMaterials.ContainsKey(sectionName) Then
            compoundName += "-" + matName
        End If
        If InModel(compoundName, model) Then Return compoundName

        Dim ret As Long = model.PropFrame.SetCircle(compoundName, matName, d, -1, "", "")
        If ret Then Return Nothing
        modelSectionNames(compoundName) = compoundName
        Return compoundName
    End Function

    Shared Function ImportRectangleSection(ByVal model As SAP2000v16.cSapModel, ByVal matName As String, ByVal sectionName As String, _
                                           ByVal b As Double, ByVal h As Double) As String
        Dim compoundName As String = sectionName
        If sectionNamesWithSeveralMaterials.ContainsKey(sectionName) Then
            compoundName += "-" + matName
        End If
        If InModel(compoundName, model) Then Return compoundName

        ' h fills the first dimension slot, the one RetrieveRectangleSectionDimsFromSAP reads back
        ' into b (depth), so callers pass width as b and depth as h.
        Dim ret As Long = model.PropFrame.SetRectangle(compoundName, matName, h, b, -1, "", "")
        If ret Then Return Nothing
        modelSectionNames(compoundName) = compoundName
        Return compoundName
    End Function

    Shared Function ImportTeeSection(ByVal model As SAP2000v16.cSapModel, ByVal matName As String, ByVal sectionName As String, _
                                     ByVal b As Double, ByVal h As Double, ByVal tf As Double, ByVal tw As Double) As String
        Dim compoundName As String = sectionName
        If sectionNamesWithSeveralMaterials.ContainsKey(sectionName) Then
            compoundName += "-" + matName
        End If
        If InModel(compoundName, model) Then Return compoundName

        Dim ret As Long = model.PropFrame.SetTee(compoundName, matName, h, b, tf, tw, -1, "", "")
        If ret Then Return Nothing
        modelSectionNames(compoundName) = compoundName
        Return compoundName
    End Function

    ''' <summary>
    ''' Maps a SAP frame property to a Revit family by shape, material and member role, then fills
    ''' parameters with that family's named dimensions. A False result from an Init* helper is not
    ''' checked, so Type can be set while parameters keep their earlier contents.
    ''' </summary>
    Sub Initialize(ByVal propName As String, ByVal model As SAP2000v16.cSapModel, ByVal isCol As Boolean, ByVal mn As Integer, ByVal matType As SAP2000v16.eMatType)
        Dim propType As SAP2000v16.eFramePropType = Nothing
        Dim isConcrete As Boolean = matType = SAP2000v16.eMatType.Concrete
        Dim isSteel As Boolean = matType = SAP2000v16.eMatType.Steel
        ' The returned status is ignored; propType starts as Nothing, which is the enum's zero
        ' value.
        model.PropFrame.GetType(propName, propType)
        name = Trim(propName)
        ID = -1
        matNo = mn

        ' Combinations not listed, such as a concrete tee column or a steel round column, leave
        ' Type and parameters unchanged.
        Select Case propType
            Case SAP2000v16.eFramePropType.Angle
                If isConcrete And Not isCol Then
                    Type = If(writeMetric, "M_PRECAST-L SHAPED BEAM", "PRECAST-L SHAPED BEAM")
                    InitPrecastAngleParameters(propName, model)
                ElseIf isSteel Then
                    Type = If(isCol, "L-Angle-Column", "L-Angle")
                    InitAngleParameters(propName, model)
                End If
            Case SAP2000v16.eFramePropType.Circle
                If isConcrete And isCol Then
                    Type = If(writeMetric, "M_CONCRETE-ROUND-COLUMN", "CONCRETE-ROUND-COLUMN")
                    InitCircleParameters(propName, model, "B")
                ElseIf isSteel And Not isCol Then
                    Type = "Round Bar"
                    InitCircleParameters(propName, model, "D")
                End If
            Case SAP2000v16.eFramePropType.I
                If isConcrete And Not isCol Then
                    Type = If(writeMetric, "M_PRECAST-I SHAPED BEAM", "PRECAST-I SHAPED BEAM")
                    InitIParameters(propName, model)
                ElseIf isSteel Then
                    Type = If(isCol, "W-Wide Flange-Column", "W-Wide Flange")
                    InitIParameters(propName, model)
                End If
            Case SAP2000v16.eFramePropType.Rectangular
                If isConcrete Then
                    ' Squareness is tested only for concrete; a square concrete beam still takes
                    ' the rectangular family with two values.
                    Dim isSquare As Boolean = IsSquareSection(propName, model)
                    If isSquare And isCol Then
                        Type = If(writeMetric, "M_CONCRETE-SQUARE-COLUMN", "CONCRETE-SQUARE-COLUMN")
                        InitSquareParameters(propName, model, "B")
                    Else
                        If writeMetric Then
                            Type = If(isCol, "M_CONCRETE-RECTANGULAR-COLUMN", "M_CONCRETE-RECTANGULAR BEAM")
                        Else
                            Type = If(isCol, "CONCRETE-RECTANGULAR-COLUMN", "CONCRETE-RECTANGULAR BEAM")
                        End If
                        InitRectangleParameters(propName, model, "B", "H")
                    End If
                ElseIf isSteel And Not isCol Then
                    Type = "PLATE"
                    InitRectangleParameters(propName, model, "B", "D")
                End If
            Case SAP2000v16.eFramePropType.Tee
                If isConcrete And Not isCol Then
                    Type = If(writeMetric, "M_PRECAST-SINGLE TEE", "PRECAST-SINGLE TEE")
                    InitPrecastTeeParameters(propName, model)
                End If
        End Select
    End Sub

    Sub InitializeCable(ByVal propName As String, ByVal mn As Integer, ByVal area As Double)
        name = Trim(propName)
        ID = -1
        matNo = mn
        Type = "Round Bar"
        ' Diameter of a solid circle with the given area: area 0.785398 gives d = sqrt(4 ×
        ' 0.785398 / π) = 1.0.
        Dim d As Double = Math.Sqrt(4.0 * area / Math.PI)
        ReDim parameters(1)
        parameters(1).Initialize("D", 0, d)
        numberParameters = 1
    End Sub

    ''' <summary>
    ''' Replaces any shape parameters with these three, storing the cardinal point in the integer
    ''' slot and the offsets as doubles.
    ''' </summary>
    Sub InitCardinalPointAndOffsetParameters(ByVal cp As Integer, ByVal offsetI As Double, ByVal offsetJ As Double)
        ReDim parameters(3)
        parameters(1).Initialize("Cardinal Point", cp, 0.0)
        parameters(2).Initialize("Offset I", 0, offsetI)
        parameters(3).Initialize("Offset J", 0, offsetJ)
        numberParameters = 3
    End Sub

    Function InitAngleParameters(ByVal propName As String, ByVal model As SAP2000v16.cSapModel) As Boolean
        Dim h As Double = 0
        Dim t1, t2 As Double
        Dim b As Double = 0
        t1 = 0 : t2 = 0
        ' When retrieval fails, parameters and numberParameters are left as they were.
        If Not cSxRSection.RetrieveAngleSectionDimsFromSAP(model, propName, h, b, t1, t2) Then Return False
        ReDim parameters(3)
        parameters(1).Initialize("D", 0, h)
        parameters(2).Initialize("B", 0, b)
        ' Revit's single thickness is the average of the two SAP thicknesses, e.g. 0.5 and 0.375
        ' give 0.4375.
        parameters(3).Initialize("T", 0, 0.5 * (t1 + t2))
        numberParameters = 3
        Return True
    End Function

    Function InitPrecastAngleParameters(ByVal propName As String, ByVal model As SAP2000v16.cSapModel) As Boolean
        Dim h As Double = 0
        Dim t1, t2 As Double
        Dim b As Double = 0
        t1 = 0 : t2 = 0
        If Not cSxRSection.RetrieveAngleSectionDimsFromSAP(model, propName, h, b, t1, t2) Then Return False
        ' Stores the angle in precast terms, which ImportLineSection converts back. With h 20, b
        ' 10, t1 2 and t2 3, the values are H1 18, H 20, B 10 and SEAT 7.
        ReDim parameters(4)
        parameters(1).Initialize("H1", 0, h - t1)
        parameters(2).Initialize("H", 0, h)
        parameters(3).Initialize("B", 0, b)
        parameters(4).Initialize("SEAT", 0, b - t2)
        numberParameters = 4
        Return True
    End Function

    Function InitCircleParameters(ByVal propName As String, ByVal model As SAP2000v16.cSapModel, ByVal paramName As String) As Boolean
        Dim d As Double = 0
        If Not cSxRSection.RetrieveCircleSectionDiamFromSAP(model, propName, d) Then Return False
        ReDim parameters(1)
        parameters(1).Initialize(paramName, 0, d)
        numberParameters = 1
        Return True
    End Function

    Function InitIParameters(ByVal propName As String, ByVal model As SAP2000v16.cSapModel) As Boolean
        Dim d As Double = 0
        Dim bf, tf, tw As Double
        Dim t1 As Double
        bf = 0 : tf = 0 : tw = 0 : t1 = 0
        Dim b As Double = 0
        ' Six values are retrieved, and four of them are written as D, BF, TF and TW.
        If Not cSxRSection.RetrieveISectionDimsFromSAP(model, propName, d, bf, tf, t1, b, tw) Then Return False
        ReDim parameters(4)
        parameters(1).Initialize("D", 0, d)
        parameters(2).Initialize("BF", 0, bf)
        parameters(3).Initialize("TF", 0, tf)
        parameters(4).Initialize("TW", 0, tw)
        numberParameters = 4
        Return True
    End Function

    Function IsSquareSection(ByVal propName As String, ByVal model As SAP2000v16.cSapModel) As Boolean
        Dim b, h As Double
        b = 0.0 : h = 0.0
        If Not cSxRSection.RetrieveRectangleSectionDimsFromSAP(model, propName, b, h) Then Return False
        ' Width and depth that differ by less than the shared point-merge tolerance count as
        ' square.
        Return Math.Abs(b - h) < PointCoordCompare.mergeTolerance
    End Function

    Function InitRectangleParameters(ByVal propName As String, ByVal model As SAP2000v16.cSapModel, ByVal paramName1 As String, ByVal paramName2 As String) As Boolean
        Dim b, h As Double
        b = 0.0 : h = 0.0
        If Not cSxRSection.RetrieveRectangleSectionDimsFromSAP(model, propName, b, h) Then Return False
        ReDim parameters(2)
        ' b receives the depth t3 and h the width t2, so the first name receives the width and
        ' the second the depth, the order ImportLineSection reads them back in.
        parameters(1).Initialize(paramName1, 0, h)
        parameters(2).Initialize(paramName2, 0, b)
        numberParameters = 2
        Return True
    End Function

    Function InitSquareParameters(ByVal propName As String, ByVal model As SAP2000v16.cSapModel, ByVal paramName1 As String) As Boolean
        Dim b, h As Double
        b = 0.0 : h = 0.0
        If Not cSxRSection.RetrieveRectangleSectionDimsFromSAP(model, propName, b, h) Then Return False
        ReDim parameters(1)
        ' A square keeps one side length, the value in h.
        parameters(1).Initialize(paramName1, 0, h)
        numberParameters = 1
        Return True
    End Function

    Sub InitTeeParameters(ByVal propName As String, ByVal model As SAP2000v16.cSapModel, ByVal paramName1 As String, _
                          ByVal paramName2 As String, ByVal paramName3 As String)
    End Sub

    Function InitPrecastTeeParameters(ByVal propName As String, ByVal model As SAP2000v16.cSapModel) As Boolean
        Dim d As Double = 0
        Dim tFlange, wFlange As Double
        Dim wStem As Double = 0
        tFlange = 0 : wFlange = 0 : wStem = 0
        If Not cSxRSection.RetrieveTeeSectionDimsFromSAP(model, propName, d, wFlange, tFlange, wStem) Then Return False
        ReDim parameters(4)
        ' Names the tee's parts; ImportLineSection reads them back by position 1 to 4 in this
        ' order.
        parameters(1).Initialize("WIDTH", 0, wFlange)
        parameters(2).Initialize("STEM WIDTH", 0, wStem)
        parameters(3).Initialize("SLAB DEPTH", 0, tFlange)
        parameters(4).Initialize("DEPTH", 0, d)
        numberParameters = 4
        Return True
    End Function

    ''' <summary>
    ''' Returns True at once if any catalog read so far holds this name. Otherwise it skips catalogs
    ''' known to be illegible, reads the given catalog once if not yet read, and checks again.
    ''' </summary>
    Function InSectionsFile(ByVal model As SAP2000v16.cSapModel, ByVal fromFilename As String) As Boolean
        If fileSectionNames.ContainsKey(name) Then Return True
        If illegibleSectionFiles.ContainsKey(fromFilename) Then Return False
        If Not gotFileSectionNames.ContainsKey(fromFilename) Then
            GetSectionFileSectionNames(model, fromFilename)
        End If
        Return fileSectionNames.ContainsKey(name)
    End Function

    ''' <summary>
    ''' Returns the SAP property name for this section. The order is: the existing model property,
    ''' then a catalog import under the mapped name, then a parametric definition from Type and
    ''' parameters.
    ''' </summary>
    Function ImportLineSection(ByVal model As SAP2000v16.cSapModel, ByVal matName As String) As String
        'Possible rename and return sap section name
        Dim sFile As String = name
        ' The mapped name is used only to find the catalog section; the model property can still
        ' be named after it.
        If unknownSectionsMapping.ContainsKey(name) Then
            sFile = unknownSectionsMapping(name)
        End If
        Dim retName As String = sFile
        ' The material suffix depends on the unmapped name, even when sFile came from the mapping.
        If sectionNamesWithSeveralMaterials.ContainsKey(name) Then
            retName += "-" + matName
        End If
        If InModel(retName, model) Then Return retName

        'Then try to import from file
        If fileSectionNames.ContainsKey(sFile) Then
            Dim sectionsCatalog As String = fileSectionNames(sFile)
            ' ImportProp returns zero on success; any other value falls through to the parametric
            ' definition below.
            Dim ret As Long = model.PropFrame.ImportProp(retName, matName, sectionsCatalog, sFile, -1, "", "")
            If ret = 0 Then
                modelSectionNames(retName) = retName
                Return retName
            End If
        End If

        'Then define it parametrically
        Dim b, h, d As Double
        Dim b1, h1, h2, w, d1 As Double
        Dim t1, d2, w1 As Double
        ' Family names are matched in any case, metric ("M_") ones as their imperial twins.
        Select Case UCase(Type).Replace("M_", "")
            Case "CONCRETE-RECTANGULAR-COLUMN", "CONCRETE-RECTANGULAR BEAM", "PLATE"
                ' Index 1 holds the width and index 2 the depth (see InitRectangleParameters). For
                ' example, width 12 and depth 24 reach SetRectangle as depth 24, width 12. With a
                ' single value, h falls back to b and the section is square.
                b = If(numberParameters >= 1, parameters(1).DValue, -1.0)
                h = If(numberParameters >= 2, parameters(2).DValue, b)
                ' Name is the same field as name, since Visual Basic ignores case, so the helper
                ' applies its own material suffix to the unmapped name.
                Return ImportRectangleSection(model, matName, Name, b, h)
            Case "CONCRETE-SQUARE-COLUMN"
                b = If(numberParameters >= 1, parameters(1).DValue, -1.0)
                Return ImportRectangleSection(model, matName, Name, b, b)
            Case "CONCRETE-ROUND-COLUMN", "ROUND BAR"
                d = If(numberParameters >= 1, parameters(1).DValue, -1.0)
                Return ImportCircularSection(model, matName, Name, d)
            ' Select Case takes the first matching case, so CONCRETE-RECTANGULAR BEAM is handled
            ' by the branch above, not here.
            Case "PRECAST-RECTANGULAR COLUMN", "PRECAST-RECTANGULAR BEAM", "CONCRETE-RECTANGULAR BEAM"
                h1 = If(numberParameters >= 1, parameters(1).DValue, -1.0)
                h2 = If(numberParameters >= 2, parameters(2).DValue, -1.0)
                w = If(numberParameters >= 3, parameters(1).DValue, -1.0)
                Return ImportRectangleSection(model, matName, Name, h1, h2)
            Case "PRECAST-L SHAPED BEAM"
                h1 = If(numberParameters >= 1, parameters(1).DValue, -1.0)
                b = If(numberParameters >= 2, parameters(2).DValue, -1.0)
                w = If(numberParameters >= 3, parameters(3).DValue, -1.0)
                t1 = If(numberParameters >= 4, parameters(4).DValue, -1.0)
                ' The locals hold H1, H, B and SEAT, so this passes b = B, h = H, tf = H − H1 and
                ' tw = B − SEAT. The earlier example gives back 10, 20, 2 and 3.
                Return ImportAngleSection(model, matName, Name, w, b, b - h1, w - t1)
            Case "PRECAST-SINGLE TEE"
                b1 = If(numberParameters >= 1, parameters(1).DValue, -1.0)
                w = If(numberParameters >= 2, parameters(2).DValue, -1.0)
                d1 = If(numberParameters >= 3, parameters(3).DValue, -1.0)
                d2 = If(numberParameters >= 4, parameters(4).DValue, -1.0)
                ' Passes width WIDTH, depth DEPTH, flange thickness SLAB DEPTH and stem thickness
                ' STEM WIDTH, which reverses InitPrecastTeeParameters.
                Return ImportTeeSection(model, matName, Name, b1, d2, d1, w)
            Case "DIMENSION LUMBER-COLUMN", "GLULAM-SOUTHERN PINE-COLUMN", "GLULAM-WESTERN SPECIES-COLUMN", "PSL-PARALLEL STRAND LUMBER-COLUMN", "TIMBER-COLUMN", _
                 "DIMENSION LUMBER", "GLULAM-SOUTHERN PINE", "GLULAM-WESTERN SPECIES", "LVL-LAMINATED VENEER LUMBER", "TIMBER"
                h = If(numberParameters >= 1, parameters(1).DValue, -1.0)
                w = If(numberParameters >= 2, parameters(2).DValue, -1.0)
                Return ImportRectangleSection(model, matName, Name, h, w)
            Case "OPEN WEB JOIST", "PLYWOOD WEB JOIST"
                h1 = If(numberParameters >= 1, parameters(1).DValue, -1.0)
                w1 = If(numberParameters >= 2, parameters(2).DValue, -1.0)
                Return ImportRectangleSection(model, matName, Name, h1, w1)
            Case Else
                ' Returns an empty string when Type has no parametric rule; a rejected SAP
                ' definition gives Nothing instead.
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Defines the wall shell with the same membrane and bending thickness t. A SAP failure only
    ''' adds a warning, and the name is returned anyway.
    ''' </summary>
    Shared Function ImportWallSection(ByVal model As SAP2000v16.cSapModel, ByVal t As Double, ByVal name As String, _
                                      ByVal matName As String, ByVal ID As Integer) As String
        ' Example: "S200" shared with a floor becomes "S200-WALL".
        If sectionNamesCommonToWallsandFloors.ContainsKey(name) Then
            name += SAPWallPropertySuffix
        End If
        Dim sectionName As String = name
        Dim shellType As Integer = 2
        Dim ret As Long = model.PropArea.SetShell_1(sectionName, shellType, True, matName, 0.0, t, t, -1, "", "")
        If ret Then cEXRFile.AddWarning("Unable to define thickness for Shell object in SAP2000", ID, Nothing, Nothing, Nothing)
        Return sectionName
    End Function

    ''' <summary>
    ''' Defines a shell property under this section's name from the layer thicknesses. isRibbed is
    ''' returned by reference. False means the thickness was zero or SAP rejected the shell.
    ''' </summary>
    Function ImportFloorSection(ByVal model As SAP2000v16.cSapModel, ByVal matName As String, ByVal ID As Integer, ByRef isRibbed As Boolean) As Boolean
        Dim layerIndices As List(Of Integer) = SameMaterialLayerIndices(matName)
        ' No layer in the requested material: all concrete layers are used instead, else all steel
        ' layers, with the material named after the first such layer, or "None" if its ID has no
        ' name.
        If layerIndices.Count = 0 Then
            Dim defaultID As Integer = 0
            layerIndices = ConcreteLayerIndices
            If layerIndices.Count > 0 Then
                defaultID = layerMaterialID(layerIndices.First)
                matName = If(cRvtMaterial.materialIDsAndNames.ContainsKey(defaultID), cRvtMaterial.materialIDsAndNames(defaultID), "None")
            Else
                layerIndices = SteelLayerIndices
                If layerIndices.Count > 0 Then
                    defaultID = layerMaterialID(layerIndices.First)
                    matName = If(cRvtMaterial.materialIDsAndNames.ContainsKey(defaultID), cRvtMaterial.materialIDsAndNames(defaultID), "None")
                Else
                    matName = "None"
                End If
            End If
        End If

        Dim tTotal As Double = 0
        For Each i As Integer In layerIndices
            tTotal += layerThickness(i)
        Next
        ' Reached with an empty list too, when no layer matches and none is concrete or steel.
        If tTotal <= 0.0 Then
            cEXRFile.AddWarning("Zero or negative thickness for Floor", ID, Nothing, Nothing, Nothing)
            Return False
        End If

        Dim hr, wr, rr As Double
        hr = 0.0 : wr = 0.0 : rr = 0.0
        ' The rib spacing comes back through IsRibbedDeck's sr argument into rr.
        isRibbed = IsRibbedDeck(tTotal, hr, wr, rr)
        Dim tC As Double = If(isRibbed, tTotal - hr, tTotal)
        ' Equivalent thickness blends rib and slab by rib width over spacing. With tTotal 6, hr 2,
        ' wr 3 and rr 12: tC = 4, and tEq = 0.25 × 6 + 0.75 × 4 = 4.5.
        Dim tEq As Double = If(isRibbed, wr / rr * tTotal + (1.0 - wr / rr) * tC, tTotal)
        Dim t3 As Integer = 2
        Dim ret As Long = model.PropArea.SetShell_1(name, t3, True, matName, 0.0, tEq, tEq, -1, "", "")
        If ret Then
            cEXRFile.AddWarning("Unable to define thickness for Shell object in SAP2000", ID, Nothing, Nothing, Nothing)
            Return False
        End If
        If isRibbed Then
            ' With the example above: t22 = 6/4.5 ≈ 1.333, m11 = m22 = 4/4.5 ≈ 0.889, and m12 =
            ' (3×216 + 9×64)/(12×91.125) ≈ 1.119.
            Dim t22 As Double = tTotal / tEq
            Dim m11 As Double = tC / tEq
            Dim m22 As Double = m11
            Dim m12 As Double = (wr * tTotal ^ 3 + (rr - wr) * tC ^ 3) / (rr * tEq ^ 3)
            Dim i11 As Double = (tC / tEq) ^ 3
            Dim i22 As Double = m12
            Dim i12 As Double = i11
            Dim i21 As Double = i12
            Const from2Dto1DSpringConstant As Double = 1.0
            Const transverseShearArea As Double = 1.0
            ' SetModifiers receives ten values in this order; the last four are set to 1.0.
            Dim mods() As Double = {t22, m11, m22, i22, i12, i21, _
                                transverseShearArea, transverseShearArea, from2Dto1DSpringConstant, from2Dto1DSpringConstant}
            ret = model.PropArea.SetModifiers(name, mods)
            If ret Then cEXRFile.AddWarning("Unable to adjust rib thickness for Shell object in SAP2000", ID, Nothing, Nothing, Nothing)
        End If
        Return True
    End Function

    ''' <summary>
    ''' 1-based indices of layers whose material name equals matName, ignoring case. An empty name
    ''' or no layers gives an empty list, and layers with unnamed material IDs never match.
    ''' </summary>
    Function SameMaterialLayerIndices(ByVal matName As String) As List(Of Integer)
        Dim layerIndices As New List(Of Integer)
        If String.IsNullOrEmpty(matName) OrElse numberLayers = 0 Then Return layerIndices
        Dim layerMatID As Integer
        For i As Integer = 1 To numberLayers
            layerMatID = layerMaterialID(i)
            If cRvtMaterial.materialIDsAndNames.ContainsKey(layerMatID) Then
                If String.Compare(cRvtMaterial.materialIDsAndNames(layerMatID), matName, True) = 0 Then layerIndices.Add(i)
            End If
        Next
        Return layerIndices
    End Function

    ''' <summary>
    ''' Reads the rib dimensions from the named parameters, leaving an argument unchanged when its
    ''' name is absent. The deck counts as ribbed when the rib height is positive and below the
    ''' total, the rib width is positive and the spacing exceeds the width. For example, HR 2, WR 3
    ''' and SR 12 with total 6 is ribbed, while SR 3 is not.
    ''' </summary>
    Function IsRibbedDeck(ByVal totalThickness As Double, ByRef hr As Double, ByRef wr As Double, ByRef sr As Double) As Boolean
        Dim rr, thickness As Double
        For i As Integer = 1 To numberParameters
            With parameters(i)
                Select Case .Name
                    Case "HR"
                        hr = .DValue
                    Case "WR"
                        wr = .DValue
                    Case "SR"
                        sr = .DValue
                    Case "RR"
                        rr = .DValue
                    Case "THICKNESS"
                        thickness = .DValue
                End Select
            End With
        Next
        Return hr > 0 AndAlso hr < totalThickness AndAlso wr > 0 AndAlso sr > wr
    End Function

    ''' <summary>
    ''' True when the family has a parametric rule in ImportLineSection and enough values for it;
    ''' rectangular and round families need only one because a missing second value falls back.
    ''' </summary>
    ReadOnly Property IsDefinedParametrically As Boolean
        Get
            Select Case UCase(Type).Replace("M_", "")
                Case "CONCRETE-RECTANGULAR-COLUMN", "CONCRETE-RECTANGULAR BEAM", "CONCRETE-SQUARE-COLUMN", _
                     "CONCRETE-ROUND-COLUMN", "ROUND BAR", "PLATE"
                    Return numberParameters >= 1
                Case "PRECAST-RECTANGULAR COLUMN", "PRECAST-RECTANGULAR BEAM", "CONCRETE-RECTANGULAR BEAM"
                    Return numberParameters >= 2
                Case "PRECAST-L SHAPED BEAM", "PRECAST-SINGLE TEE"
                    Return numberParameters >= 4
                Case "DIMENSION LUMBER-COLUMN", "GLULAM-SOUTHERN PINE-COLUMN", "GLULAM-WESTERN SPECIES-COLUMN", "PSL-PARALLEL STRAND LUMBER-COLUMN", "TIMBER-COLUMN", _
                     "DIMENSION LUMBER", "GLULAM-SOUTHERN PINE", "GLULAM-WESTERN SPECIES", "LVL-LAMINATED VENEER LUMBER", "TIMBER", _
                     "OPEN WEB JOIST", "PLYWOOD WEB JOIST"
                    Return numberParameters >= 2
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' 1-based indices of layers whose material type, as reported by cRvtMaterial, is concrete.
    ''' </summary>
    ReadOnly Property ConcreteLayerIndices As List(Of Integer)
        Get
            Dim layerIndices As New List(Of Integer)
            If numberLayers = 0 Then Return layerIndices
            Dim matID As Integer
            Dim matType As SAP2000v16.eMatType
            For i As Integer = 1 To numberLayers
                matID = layerMaterialID(i)
                matType = cRvtMaterial.GetMaterialType(matID)
                If matType = SAP2000v16.eMatType.Concrete Then layerIndices.Add(i)
            Next
            Return layerIndices
        End Get
    End Property

    ReadOnly Property SteelLayerIndices As List(Of Integer)
        Get
            Dim layerIndices As New List(Of Integer)
            If numberLayers = 0 Then Return layerIndices
            Dim matID As Integer
            Dim matType As Integer
            For i As Integer = 1 To numberLayers
                matID = layerMaterialID(i)
                matType = cRvtMaterial.GetMaterialType(matID)
                If matType = SAP2000v16.eMatType.Steel Then layerIndices.Add(i)
            Next
            Return layerIndices
        End Get
    End Property

    ''' <summary>
    ''' 1-based indices of layers whose material ID has a known name, whatever its type.
    ''' </summary>
    ReadOnly Property DefinedMaterialLayerIndices As List(Of Integer)
        Get
            Dim layerIndices As New List(Of Integer)
            If numberLayers = 0 Then Return layerIndices
            Dim layerMatID As Integer
            For i As Integer = 1 To numberLayers
                layerMatID = layerMaterialID(i)
                If cRvtMaterial.materialIDsAndNames.ContainsKey(layerMatID) Then layerIndices.Add(i)
            Next
            Return layerIndices
        End Get
    End Property
End Structure
