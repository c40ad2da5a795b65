Imports System.IO
Imports System.Reflection

' One class, so the tests never run side by side on the part's shared state.
Public Class ExchangeTests

    ' ---- small builders for exchange records (coordinates in ft) ----
    Private Shared Function Pt(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Point3D
        Return New Point3D(x, y, z)
    End Function

    ''' <summary>
    ''' Records keep coordinates in 1-based arrays, so a dummy origin fills index 0 before X, Y and
    ''' Z are split into three arrays.
    ''' </summary>
    Private Shared Function Perimeter(ParamArray corners() As Point3D) As rvtPlaneArea
        Dim c As Point3D() = {Pt(0, 0, 0)}.Concat(corners).ToArray
        Return New rvtPlaneArea(c.Select(Function(p) p.X).ToArray, c.Select(Function(p) p.Y).ToArray, c.Select(Function(p) p.Z).ToArray)
    End Function

    ' A concrete beam with a moment release at both ends, a wall, a floor with one opening, a
    ' material, a load pattern, two point loads and a line load running past the beam.
    Private Shared Function SmallFile() As cEXRFile
        ' Every record array is 1-based: element 0 is an empty placeholder the Number counts leave
        ' out, so each array has one more entry than its count.
        Dim f As New cEXRFile
        Dim mat As New cRvtMaterial With {.ID = 11, .MaterialName = "C4000", .MaterialType = 1, .UnitWeight = 0.15 * 157.09,
            .YoungsModulus = {0, 519120 * 4882.449}, .PoissonModulus = {0, 0.2}, .ShearModulus = {0, 216300 * 4882.449},
            .ThermalExpCoeff = {0, 0.0000055}, .ConcreteCompression = 576 * 4882.449}
        ' matNo 1 points at RevitMaterials(1); the parameter array is sized 2 so B and H sit at
        ' indices 1 and 2.
        Dim sec As New cRvtSection With {.name = "B12x24", .Type = "CONCRETE-RECTANGULAR BEAM", .numberParameters = 2, .matNo = 1}
        sec.parameters = New cRvtParameter(2) {}
        sec.parameters(1).Initialize("B", 0, 1) : sec.parameters(2).Initialize("H", 0, 2)
        Dim beam As New cRvtLine
        ' Only the sixth freedom is released, at both ends; read back it is IR(6) = 3, while the
        ' export tests give 1 for an I-end release and 2 for a J-end one.
        Dim rel() As Boolean = {False, False, False, False, False, True}
        beam.Initialize("B1", "", 101, Pt(0, 0, 10), Pt(10, 0, 10), 0, rel, rel, sec, 1)
        Dim wall As New cRvtWall
        wall.Init("W1", "", {Pt(0, 5, 0), Pt(10, 5, 0), Pt(10, 5, 10), Pt(0, 5, 10)}, 0, False, "W8", 0.67, 1)
        wall.ID = 201
        Dim floor As New cRvtFloor
        Dim slab() As Point3D = {Pt(0, 0, 10), Pt(10, 0, 10), Pt(10, 5, 10), Pt(0, 5, 10)}
        floor.Init("F1", "", slab, False, "S6", 0.5, 1)
        floor.ID = 301
        floor.section.numberLayers = 1 : floor.section.layerThickness = {0, 0.5} : floor.section.layerMaterialID = {0, 11}
        ' Index 1 keeps the outline Init built and index 2 adds a 1 ft square opening, hence
        ' numberAreas = 2.
        floor.Areas = {New rvtPlaneArea, floor.Areas(1), Perimeter(Pt(2, 2, 10), Pt(3, 2, 10), Pt(3, 3, 10), Pt(2, 3, 10))}
        floor.numberAreas = 2
        f.NumberRevitLevels = 1 : f.RevitLevels = {New cRvtLevel, New cRvtLevel With {.Name = "Roof", .Elevation = 10}}
        f.NumberRevitLines = 1 : f.RevitLines = {New cRvtLine, beam}
        f.NumberRevitWalls = 1 : f.RevitWalls = {New cRvtWall, wall}
        f.NumberRevitFloors = 1 : f.RevitFloors = {New cRvtFloor, floor}
        f.NumberRevitMaterials = 1 : f.RevitMaterials = {New cRvtMaterial, mat}
        f.NumberRevitLoadCases = 1 : f.RevitLoadCases = {New cRvtLoadCase, New cRvtLoadCase With {.ID = 501, .Name = "LIVE", .category = -2005212}}
        f.NumberRevitPointLoads = 2
        ' Load 701 sits at x = 4 along the beam and 702 at x = 10, the beam's end joint.
        f.RevitPointLoads = {New cRvtPointLoad, New cRvtPointLoad With {.ID = 701, .LoadCaseName = "LIVE", .X = 4, .Z = 10, .Fz = -3},
                             New cRvtPointLoad With {.ID = 702, .LoadCaseName = "LIVE", .X = 10, .Z = 10, .Fx = 2}}
        f.NumberRevitLineLoads = 1
        ' The line load runs from x = 0 to 15 at z = 10 while the beam stops at x = 10, leaving 5
        ' ft beyond it.
        f.RevitLineLoads = {New cRvtLineLoad, New cRvtLineLoad With {.ID = 801, .LoadCaseName = "LIVE", .zi = 10, .xj = 15, .zj = 10, .Fzi = -1, .Fzj = -2.5}}
        f.StoryObjectNo = {0, 1} : f.LineObjectNo = {0, 1} : f.WallAreaObjectNo = {0, 1} : f.FloorAreaObjectNo = {0, 1}
        f.MaterialObjectNo = {0, 1} : f.LoadCaseObjectNo = {0, 1} : f.PointLoadObjectNo = {0, 1, 2} : f.LineLoadObjectNo = {0, 1}
        Return f
    End Function

    ' VB file numbers belong to the assembly that opens them, so the file is opened as the part's.
    Private Shared Sub OpenAsPart(ByVal path As String)
        ' Save and Read below are given file number 1, so the file must be open under that number
        ' in the part's assembly.
        GetType(FileSystem).GetMethod("vbIOOpenFile", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing,
            {GetType(cEXRFile).Assembly, 1, path, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Shared, -1})
    End Sub

    Private Shared Sub CloseAsPart()
        ' The overload taking an Assembly closes every file that assembly holds, freeing number 1
        ' for the next OpenAsPart.
        GetType(FileSystem).GetMethod("CloseAllFiles", BindingFlags.NonPublic Or BindingFlags.Static, Nothing, {GetType(Assembly)}, Nothing).Invoke(Nothing, {GetType(cEXRFile).Assembly})
    End Sub

    Private Shared Function Box() As CheckBox
        ' A fresh checked box turns an option on; the tests pass New CheckBox, unchecked, to turn
        ' one off.
        Return New CheckBox With {.Checked = True}
    End Function

    ' ---- one test a job ----

    <Fact>
    Public Sub SavedFileReadsBackTheSameRecords()
        Dim path As String = IO.Path.GetTempFileName()
        OpenAsPart(path)
        SmallFile().Save(1, True, New ProgressBar)
        ' Closing between Save and Read makes the read start from the stored bytes.
        CloseAsPart()
        Dim f As New cEXRFile
        OpenAsPart(path)
        Assert.True(f.Read(1, New ProgressBar))
        CloseAsPart()
        File.Delete(path)
        ' versionNo is only filled by Read, so 4 is what Save wrote.
        Assert.Equal(4, f.versionNo)
        Assert.Equal(Pt(10, 0, 10), f.RevitLines(1).Pt2)
        Assert.Equal({0, 0, 0, 0, 0, 0, 3}, f.RevitLines(1).IR)
        Assert.Equal(2.0, f.RevitLines(1).Section.parameters(2).DValue)
        ' Curve 3 of a wall outline is its top edge, starting at (10, 5, 10), as the export test
        ' also shows.
        Assert.Equal(Pt(10, 5, 10), f.RevitWalls(1).areas(1).GetCurveAt(3)(0))
        Assert.Equal({2.0, 3.0, 3.0, 2.0}, f.RevitFloors(1).Areas(2).FloorXCoords)
        Assert.Equal(11, f.RevitFloors(1).section.layerMaterialID(1))
        Assert.Equal("C4000", f.RevitMaterials(1).MaterialName)
        Assert.Equal(-2005212, f.RevitLoadCases(1).category)
        Assert.Equal(2.0, f.RevitPointLoads(2).Fx)
        Assert.Equal(-2.5, f.RevitLineLoads(1).Fzj)
        Assert.Equal("Roof", f.RevitLevels(1).Name)
    End Sub

    <Fact>
    Public Sub ImportBuildsPointsFramesAreasAndLoads()
        Dim model As New cSapModel
        Dim exchange As New ExrSAPExchange With {.mSapModel = model}
        ' The warnings and the point-name map are shared, so they are cleared to keep earlier
        ' tests' entries out.
        cEXRFile.warnings.Clear()
        cSxRPoint.mSAPPointNames.Clear()
        exchange.CreateModel(Path.Combine(Path.GetTempPath(), "import-test.sdb"), eUnits.kip_ft_F)
        SmallFile().ImportIntoSAP(model, Box, Box, New CheckBox, Box, Box, Box) ' openings left out

        Dim n As Integer, frames() As String = Nothing, areas() As String = Nothing
        model.FrameObj.GetNameList(n, frames)
        ' the beam, and a support frame (named by the load's ID) for the 5 ft of line load beyond it
        Assert.Equal({"101", "801"}, frames)
        Dim ii() As Boolean = Nothing, jj() As Boolean = Nothing, v1() As Double = Nothing, v2() As Double = Nothing
        model.FrameObj.GetReleases("101", ii, jj, v1, v2)
        Assert.Equal({False, False, False, False, False, True}, ii)
        Assert.Equal({False, False, False, False, False, True}, jj)
        model.AreaObj.GetNameList(n, areas)
        Assert.Equal({"201", "301"}, areas)
        Dim wallPts() As Point3D = cSxRArea.GetSAPPoints(model, "201")
        Assert.Equal({Pt(0, 5, 0), Pt(10, 5, 0), Pt(10, 5, 10), Pt(0, 5, 10)}, wallPts)
        ' the point load at the beam's end goes on its joint, the other one on the beam
        Dim pts() As String = Nothing, pats() As String = Nothing, csys() As String = Nothing, steps() As Integer = Nothing
        Dim f1() As Double = Nothing, f2() As Double = Nothing, f3() As Double = Nothing, m1() As Double = Nothing, m2() As Double = Nothing, m3() As Double = Nothing
        ' The map is keyed by coordinates, so the beam's end joint is found by its point.
        Dim endJ As String = cSxRPoint.mSAPPointNames(Pt(10, 0, 10))
        model.PointObj.GetLoadForce(endJ, n, pts, pats, steps, csys, f1, f2, f3, m1, m2, m3)
        ' Load 702 falls on that joint, so its Fx of 2 becomes a joint force.
        Assert.Equal({2.0}, f1)
        Dim types() As Integer = Nothing, dirs() As Integer = Nothing, rd() As Double = Nothing, d() As Double = Nothing, vals() As Double = Nothing
        model.FrameObj.GetLoadPoint("101", n, pts, pats, types, csys, dirs, rd, d, vals)
        ' Load 701 stays on the beam, 4 ft from its start, with value -3.
        Assert.Equal({4.0}, d)
        Assert.Equal({-3.0}, vals)
        Dim rd2() As Double = Nothing, d2() As Double = Nothing, va2() As Double = Nothing
        model.FrameObj.GetLoadDistributed("101", n, pts, pats, types, csys, dirs, rd, rd2, d, d2, vals, va2)
        ' The beam takes the load only up to x = 10: from -1 at x = 0 to -2.5 at x = 15 gives -1 +
        ' (-1.5)·10/15 = -2 at its end.
        Assert.Equal({0.0, 10.0, -1.0, -2.0}, {d(0), d2(0), vals(0), va2(0)})
        Assert.Empty(cEXRFile.warnings.Keys.Where(Function(k) Not k.Contains("support line load")))
    End Sub

    <Fact>
    Public Sub ARefusedMaterialLeavesLaterObjectsTheirOwnMaterial()
        Dim f As cEXRFile = SmallFile()
        ' a steel with no strengths, which the host refuses, ahead of the concrete
        f.NumberRevitMaterials = 2 : f.MaterialObjectNo = {0, 1, 2}
        ' The refused steel takes index 1 and pushes the concrete to index 2, which is why each
        ' object's material number changes to 2.
        f.RevitMaterials = {New cRvtMaterial, New cRvtMaterial With {.ID = 10, .MaterialName = "S0", .MaterialType = 2,
            .YoungsModulus = {0.0}, .ShearModulus = {0.0}}, f.RevitMaterials(1)}
        f.RevitLines(1).Section.matNo = 2 : f.RevitWalls(1).matNo = 2 : f.RevitFloors(1).MatNo = 2
        f.RevitLines(1).z1 = 20 : f.RevitLines(1).z2 = 20 ' off the other import's loads: imported frames stay listed
        Dim model As New cSapModel
        cEXRFile.warnings.Clear()
        cSxRPoint.mSAPPointNames.Clear()
        Dim exchange As New ExrSAPExchange With {.mSapModel = model}
        exchange.CreateModel(Path.Combine(Path.GetTempPath(), "refused-test.sdb"), eUnits.kip_ft_F)
        f.ImportIntoSAP(model, Box, Box, New CheckBox, Box, New CheckBox, New CheckBox)

        Dim n As Integer, names() As String = Nothing, sec As String = "", auto As String = ""
        Dim file As String = "", mat As String = "", t3, t2 As Double, color As Integer, notes As String = "", guid As String = ""
        model.FrameObj.GetSection("101", sec, auto)
        model.PropFrame.GetRectangle(sec, file, mat, t3, t2, color, notes, guid)
        ' The frame still gets C4000, so the refused material did not shift later objects onto
        ' another one.
        Assert.Equal("C4000", mat)
        model.AreaObj.GetNameList(n, names)
        ' Both areas are still created, named by their IDs.
        Assert.Equal({"201", "301"}, names)
    End Sub

    <Fact>
    Public Sub ExportGivesLevelsAndRecords()
        Dim model As New cSapModel
        model.InitializeNewModel(eUnits.kip_ft_F)
        model.File.NewBlank()
        model.PropMaterial.SetMaterial("C4000", eMatType.Concrete)
        model.PropFrame.SetRectangle("B12x24", "C4000", 2, 1)
        model.PropArea.SetShell_1("W8", 1, True, "C4000", 0, 0.67, 0.67)
        Dim p(3) As String
        model.PointObj.AddCartesian(0, 0, 0, p(0)) : model.PointObj.AddCartesian(0, 0, 9.996, p(1))
        model.PointObj.AddCartesian(10, 0, 10, p(2))
        Dim col As String = "", beam As String = "", wall As String = ""
        model.FrameObj.AddByPoint(p(0), p(1), col, "B12x24")
        model.FrameObj.AddByPoint(p(1), p(2), beam, "B12x24")
        model.FrameObj.SetReleases(beam, {False, False, False, False, True, True}, New Boolean(5) {}, New Double(5) {}, New Double(5) {})
        model.AreaObj.AddByCoord(4, {0.0, 10, 10, 0}, {5.0, 5, 5, 5}, {0.0, 0, 10, 10}, wall, "W8")
        model.LoadPatterns.Add("LIVE", eLoadPatternType.LTYPE_LIVE)
        model.PointObj.SetLoadForce(p(2), "LIVE", {0, 0, -4.0, 0, 0, 0})
        model.FrameObj.SetLoadDistributed(beam, "LIVE", 1, 10, 0, 1, 0.5, 0.5)

        ' the form's cutoffs for levels 0 and 10: midway, and the top elevation
        cRvtLevel.sapLevels.Clear() : cRvtLevel.sapCutoffLevels.Clear()
        ' Keys are cutoffs and values levels: elevations up to 5 belong to level 0, up to 10 to
        ' level 10.
        cRvtLevel.userLevelCutoffs = New SortedDictionary(Of Double, Double) From {{5, 0}, {10, 10}}
        cRvtLevel.userLevelNames = New SortedDictionary(Of Double, String) From {{0, "Base"}, {10, "Roof"}}
        cRvtMaterial.exportedMaterialIndices.Clear() : cRvtMaterial.processedMaterialTypes.Clear() : cRvtMaterial.exportedMaterialsList.Clear()
        ' as ExportForm.ExportToRevit
        Dim f As New cEXRFile
        ' Sized for two frames at indices 1 and 2, index 0 unused.
        f.RevitLines = New cRvtLine(2) {} : f.LineObjectNo = New Integer(2) {}
        cRvtLine.ExportSAPFrameObjects(model, f, Box)
        cSxRArea.ExportSAPAreaObjects(model, True, True, f, Box, Box)
        cRvtLevel.ExportSAPLevels(f, True)
        cRvtLoadCase.ExportSAPLoadPatterns(model, f)
        cRvtPointLoad.ExportSAPPointLoads(model, f, Box, cRvtPointLoad.CountSAPPointPointLoads(model), cRvtPointLoad.CountSAPFramePointLoads(model))
        cRvtLineLoad.ExportSAPFrameAndCableLineLoads(model, f, Box, cRvtLineLoad.CountSAPFrameLineLoads(model))
        cRvtMaterial.PutMaterialsInArray(f)

        ' The first two entries are the levels, the last two their cutoff entries, whose
        ' elevations are the cutoffs 5 and 10.
        Assert.Equal({"Base", "Roof", "Base", "Roof"}, f.RevitLevels.Skip(1).Select(Function(l) l.Name))
        Assert.Equal({0.0, 10, 5, 10}, f.RevitLevels.Skip(1).Select(Function(l) l.Elevation))
        Assert.Equal(2, f.NumberRevitLines)
        ' 9.996 lies within 0.005 of level 10 and snaps to it, as 11.995 snaps to 12 in the level
        ' test.
        Assert.Equal(10.0, f.RevitLines(1).z2) ' the column top snapped to the level
        ' The I-end release of freedoms 5 and 6 comes out as 1 at indices 5 and 6.
        Assert.Equal({0, 0, 0, 0, 0, 1, 1}, f.RevitLines(2).IR)
        Assert.Equal(1, f.NumberRevitWalls)
        ' its outline as the bottom, right, top and left curves the import reads
        Assert.Equal({Pt(0, 5, 0), Pt(10, 5, 0)}, f.RevitWalls(1).areas(1).GetCurveAt(1))
        Assert.Equal({Pt(10, 5, 10), Pt(0, 5, 10)}, f.RevitWalls(1).areas(1).GetCurveAt(3))
        ' The vertical area is exported as a wall, so no floor is made.
        Assert.Equal(0, f.NumberRevitFloors)
        Assert.Equal("C4000", f.RevitMaterials(1).MaterialName)
        Assert.Equal({"DEAD", "LIVE"}, f.RevitLoadCases.Skip(1).Select(Function(c) c.Name))
        Assert.Equal(-4.0, f.RevitPointLoads(1).Fz)
        Assert.Equal(-0.5, f.RevitLineLoads(1).Fzj, 9)
        ' a cold-formed material takes the next number, not -1
        model.PropMaterial.SetMaterial("CF50", eMatType.MATERIAL_COLDFORMED)
        ' C4000 already holds number 1, so the new material takes 2.
        Assert.Equal(2, cRvtMaterial.ProvideNo(model, "CF50", f, eMatType.NoDesign))
    End Sub

    <Fact>
    Public Sub FrameDrawnTopDownExportsItsEndDataOnTheRightEnd()
        Dim model As New cSapModel
        model.InitializeNewModel(eUnits.kip_ft_F)
        model.File.NewBlank()
        model.PropMaterial.SetMaterial("C4000", eMatType.Concrete)
        model.PropFrame.SetRectangle("C12x12", "C4000", 1, 1)
        Dim top As String = "", bottom As String = "", col As String = ""
        model.PointObj.AddCartesian(0, 0, 12, top) : model.PointObj.AddCartesian(0, 0, 0, bottom)
        model.FrameObj.AddByPoint(top, bottom, col, "C12x12") ' drawn from the top down
        model.FrameObj.SetReleases(col, {False, False, False, False, False, True}, New Boolean(5) {}, New Double(5) {}, New Double(5) {})
        model.FrameObj.SetEndLengthOffset(col, False, 1, 0, 0)
        ' its axes: 1 = (0,0,-1), 2 = (c,-s,0), 3 = (-s,-c,0) at beta 30
        model.FrameObj.SetLocalAxes(col, 30)
        ' The offsets 0.2 along axis 2 and 0.3 along axis 3 become 0.2·(c, -s, 0) + 0.3·(-s, -c,
        ' 0) in global terms, the point checked below.
        model.FrameObj.SetInsertionPoint(col, 1, False, True, {0, 0.2, 0.3}, {0, 0.2, 0.3}, "Local")
        model.LoadPatterns.Add("LIVE", eLoadPatternType.LTYPE_LIVE)
        model.FrameObj.SetLoadPoint(col, "LIVE", 1, 1, 0.25, 3)
        model.FrameObj.SetLoadDistributed(col, "LIVE", 1, 3, 0, 0.25, 1, 2)
        model.FrameObj.SetLoadDistributed(col, "LIVE", 2, 3, 0, 0.25, 1, 2, "Global", True, False) ' a moment after the force
        ' a cable drawn from the top down, its axis 1 = (0,-0.6,-0.8), with a Local Dir 1 load of 1
        Dim cTop As String = "", cBottom As String = "", cable As String = ""
        ' Axis 1 from (30, 3, 4) to (30, 0, 0) is (0, -3, -4) over length 5, that is (0, -0.6,
        ' -0.8).
        model.PointObj.AddCartesian(30, 3, 4, cTop) : model.PointObj.AddCartesian(30, 0, 0, cBottom)
        model.CableObj.AddByPoint(cTop, cBottom, cable)
        Dim file As String = Path.GetTempFileName()
        model.File.Save(file)
        ' The cable's load is appended as a record to the saved file, and reopening the file gives
        ' it to the model.
        IO.File.AppendAllText(file, String.Join(vbTab, "LineLoadRec", "Name=" & cable, "Kind=Cable", "Pat=LIVE", "Dist=True", "Dir=1", "CSys=Local", "V1=1") & vbLf)
        model.File.OpenFile(file) : IO.File.Delete(file)

        cRvtLevel.sapLevels.Clear() : cRvtLevel.sapCutoffLevels.Clear()
        cRvtLevel.userLevelCutoffs = New SortedDictionary(Of Double, Double) From {{6, 0}, {12, 12}}
        cRvtLevel.userLevelNames = New SortedDictionary(Of Double, String) From {{0, "Base"}, {12, "Roof"}}
        cRvtMaterial.exportedMaterialIndices.Clear() : cRvtMaterial.processedMaterialTypes.Clear() : cRvtMaterial.exportedMaterialsList.Clear()
        Dim f As New cEXRFile
        f.RevitLines = New cRvtLine(1) {} : f.LineObjectNo = New Integer(1) {}
        cRvtLine.ExportSAPFrameObjects(model, f, Box)
        cRvtLoadCase.ExportSAPLoadPatterns(model, f)
        cRvtPointLoad.ExportSAPPointLoads(model, f, Box, cRvtPointLoad.CountSAPPointPointLoads(model), cRvtPointLoad.CountSAPFramePointLoads(model))
        cRvtLineLoad.ExportSAPFrameAndCableLineLoads(model, f, Box, cRvtLineLoad.CountSAPFrameLineLoads(model) + cRvtLineLoad.CountSAPCableLineLoads(model))

        Dim line As cRvtLine = f.RevitLines(1)
        Assert.Equal({0.0, 12.0}, {line.z1, line.z2})
        Assert.Equal({0, 0, 0, 0, 0, 0, 2}, line.IR) ' the top end's release
        Assert.Equal({12.0, 11.0}, {line.RigidLinkJ.z1, line.RigidLinkJ.z2}) ' the top end's offset
        Assert.Equal(9.0, f.RevitPointLoads(1).Z, 9)
        ' The line load starts at the top, z 12, and ends a quarter of the length down, z 9.
        Assert.Equal({12.0, 9.0}, {f.RevitLineLoads(1).zi, f.RevitLineLoads(1).zj})
        ' loads, offsets, insertion side and axis 2 as the frame's own axes give them
        Dim c As Double = Math.Sqrt(3) / 2, s As Double = 0.5
        ' Local axis 1 points down, so a direction-1 load of 3 gives Fz = -3.
        Assert.Equal(-3.0, f.RevitPointLoads(1).Fz, 9)
        Near(Pt(-s, -c, 0), Pt(f.RevitLineLoads(1).Fxi, f.RevitLineLoads(1).Fyi, f.RevitLineLoads(1).Fzi))
        Near(Pt(-s, -c, 0), Pt(f.RevitLineLoads(2).Mxi, f.RevitLineLoads(2).Myi, f.RevitLineLoads(2).Mzi))
        Near(Pt(0, 0, 0), Pt(f.RevitLineLoads(2).Fxi, f.RevitLineLoads(2).Fyi, f.RevitLineLoads(2).Fzi))
        Near(Pt(0, -0.6, -0.8), Pt(f.RevitLineLoads(3).Fxj, f.RevitLineLoads(3).Fyj, f.RevitLineLoads(3).Fzj))
        Near(Pt(0.2 * c - 0.3 * s, -0.2 * s - 0.3 * c, 0), Pt(line.RigidLinkI.x2, line.RigidLinkI.y2, line.RigidLinkI.z2))
        ' Seen from the other end, cardinal point 1 becomes 3.
        Assert.Equal(3, line.AutoSections(0).parameters(1).LValue) ' cardinal point 1 seen from the other end
        Assert.Equal(Math.PI / 2 - Math.PI / 6, line.orientationAngle, 9) ' a column's axis 2 = (c,-s,0)
    End Sub

    ' ---- the rules the jobs rest on ----

    Private Shared Sub Near(ByVal expected As Point3D, ByVal actual As Point3D)
        Assert.True(Point3DCompare.SharedCompare(expected, actual, 0.000000001) = 0, String.Format("{0} <> {1}", expected, actual))
    End Sub

    <Fact>
    Public Sub LevelCutoffsSnapToTheLevelAboveAndRegisterTheCutoff()
        cRvtLevel.sapLevels.Clear() : cRvtLevel.sapCutoffLevels.Clear()
        cRvtLevel.userLevelCutoffs = New SortedDictionary(Of Double, Double) From {{5, 4}, {15, 12}}
        cRvtLevel.userLevelNames = New SortedDictionary(Of Double, String) From {{4, "L4"}, {12, "L12"}}
        Dim cutoff As Double
        ' Elevation 3 lies below cutoff 5, so it belongs to level 4 and reports cutoff 5.
        Assert.Equal(4.0, cRvtLevel.GetLevelElevation(3, cutoff))
        Assert.Equal(5.0, cutoff)
        ' Above every cutoff the highest level, 12, is used with its cutoff 15.
        Assert.Equal(12.0, cRvtLevel.GetLevelElevation(20, cutoff)) ' above every cutoff
        Assert.Equal(15.0, cutoff)
        ' 11.995 lies within 0.005 of level 12 and snaps to it; 10 lies 2 from 12 and is kept, so
        ' only 12 is registered.
        Assert.Equal(12.0, cRvtLevel.RegisterLevel(11.995))
        Assert.Equal(10.0, cRvtLevel.RegisterLevel(10)) ' too far from its level: kept
        Assert.Equal({12.0}, cRvtLevel.sapLevels.Keys)
        ' Registering a level also adds its cutoff entry, with ID 9999 and the cutoff as its
        ' elevation.
        Assert.Equal(9999, cRvtLevel.sapCutoffLevels(12).ID)
        Assert.Equal(15.0, cRvtLevel.sapCutoffLevels(12).Elevation)
        ' a rising segment breaks at the levels it passes
        Assert.Equal({4.0, 8, 8}, cRvtLevel.BreakIntoSegments(Pt(0, 0, 0), Pt(0, 0, 20)).Select(Function(g) Math.Round(g.mLength, 9)))
        ' and a falling one at the same levels, from its first point down
        Assert.Equal({8.0, 8, 4}, cRvtLevel.BreakIntoSegments(Pt(0, 0, 20), Pt(0, 0, 0)).Select(Function(g) Math.Round(g.mLength, 9)))
    End Sub

    <Fact>
    Public Sub SectionMappingFileKeepsMappingsAndLevels()
        Dim exr As String = Path.Combine(Path.GetTempPath(), "map-test.exr")
        cSxRSection.SectionMappings.Clear() : Form1LevelInfo.StoredLevelInfo.Clear()
        cSxRSection.MapSection("W99X999", "W10X33", "AISC14.pro")
        Dim roof As New Form1LevelInfo
        roof.Init(12, 15, "Roof") : roof.isOn = False
        Form1LevelInfo.StoredLevelInfo(12) = roof
        ' Mappings and level settings are both cleared after writing, so only the file can restore
        ' them.
        cExrMapFile.WriteExrMapFile(exr)
        cSxRSection.SectionMappings.Clear() : Form1LevelInfo.StoredLevelInfo.Clear()
        cExrMapFile.ReadExrMapFile(exr)
        ' Lookup ignores case in both names, while another profile file gives Nothing.
        Assert.Equal("W10X33", cSxRSection.IsSectionMapped("w99x999", "aisc14.pro"))
        Assert.Null(cSxRSection.IsSectionMapped("W99X999", "other.pro"))
        Assert.False(Form1LevelInfo.StoredLevelInfo(12).isOn)
        Assert.Equal({15.0, 12.0}, {Form1LevelInfo.StoredLevelInfo(12).cutoff, Form1LevelInfo.StoredLevelInfo(12).Elevation})
        Assert.Equal("Roof", Form1LevelInfo.StoredLevelInfo(12).name)
        ' a map of a later version is not read
        File.WriteAllText(Path.ChangeExtension(exr, "EXRMap"), "Version = 2.0" & vbLf & "Sections profiles:" & vbLf & "A;B;C" & vbLf)
        cExrMapFile.ReadExrMapFile(exr)
        Assert.Empty(cSxRSection.SectionMappings)
    End Sub

    <Fact>
    Public Sub PolygonsGiveAreaCenterAndAxes()
        Dim wall As New ZENLELIXPolygon({Pt(0, 5, 0), Pt(10, 5, 0), Pt(10, 5, 4), Pt(0, 5, 4)})
        ' A 10 by 4 rectangle gives area 40 and center (5, 5, 2); lying in y = 5, its normal is
        ' parallel to Y.
        Assert.Equal(40.0, wall.Area, 9)
        Near(Pt(5, 5, 2), wall.CenterOfMass.Value)
        Assert.True(Vector3DCompare.ParallelVectors(wall.mNormalAxis, Vector3DCompare.YAxis, 0.000001))
        Assert.True(New ZENLELIXPlane(Pt(0, 5, 0), Pt(10, 5, 0), Pt(10, 5, 4)).IsVertical)
        ' a floor without layers takes its outline from its own points
        Dim floor As New cRvtFloor
        floor.Init("F", "", {Pt(0, 0, 3), Pt(6, 0, 3), Pt(6, 2, 3), Pt(0, 2, 3)}, False, "S", 0.5, 1)
        Assert.True(floor.IsHorizontal)
        ' Axis 1 follows the first edge, from (0, 0, 3) to (6, 0, 3).
        Near(Pt(1, 0, 0), Pt(0, 0, 0) + floor.Axis1)
    End Sub

    <Fact>
    Public Sub SegmentsIntersectAlongAStretchOrAtAPoint()
        Dim frame As New ZENLELIXLineSeg(Pt(0, 0, 0), Pt(10, 0, 0))
        Dim meet As Boolean, p As Point3D, overlap As ZENLELIXLineSeg
        ' a load running the other way over half the frame: the stretch runs the load's way
        Assert.True(frame.IntersectWith(New ZENLELIXLineSeg(Pt(15, 0, 0), Pt(5, 0, 0)), meet, p, overlap, 0.01))
        Assert.True(meet)
        Near(Pt(10, 0, 0), overlap.Origin)
        Near(Pt(5, 0, 0), overlap.EndPoint)
        ' a crossing segment meets at one point only
        Assert.True(frame.IntersectWith(New ZENLELIXLineSeg(Pt(4, -1, 0), Pt(4, 1, 0)), meet, p, overlap, 0.01))
        Assert.False(meet)
        Near(Pt(4, 0, 0), p)
        ' Collinear but 10 apart, so there is no intersection at all.
        Assert.False(frame.IntersectWith(New ZENLELIXLineSeg(Pt(20, 0, 0), Pt(30, 0, 0)), meet, p, overlap, 0.01))
    End Sub
End Class
