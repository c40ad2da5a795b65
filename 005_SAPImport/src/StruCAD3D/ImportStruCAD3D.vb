Imports SAP2000v16

Namespace StruCAD3D
''' <summary>
''' Puts a model read by ReadStruCAD3D into the host model: joints with restraints, springs and
''' settlements, materials and frame sections from GRUP/CGRP/SECT, members as frames with releases
''' and offsets, plates as shells from PGRUP, load cases and weight cases as load patterns with self
''' weight, member and joint loads, and load combinations. Every value goes from its UNITI unit to
''' the model's database units. An object that cannot be made is logged and skipped; False is
''' returned only when an exception escapes.
''' </summary>
Friend Module ImportStruCAD3D
    ''' <summary>
    ''' Set on each call of ImportStruCAD3DToSAP2000 and read by every helper below, so the helpers
    ''' only work after that method has assigned them.
    ''' </summary>
    Private model As Model
    Private log As ImportLog
    Private sap As cSapModel
    ' joint id -> host point name, and its coordinates in database units
    Private points As Dictionary(Of String, String)
    ''' <summary>
    ''' ImportJoints fills this alongside points, and ImportMembers reads it to get each member's
    ''' length and axis direction for its offsets.
    ''' </summary>
    Private coords As Dictionary(Of String, Double())
    ' material values -> host material name, so equal materials are made once
    Private materials As Dictionary(Of String, String)
    ' group id -> host frame section name, plate group id -> host shell property name
    Private sections, shells As Dictionary(Of String, String)
    ''' <summary>
    ''' Set once per import before any Import step runs; AddMaterial, AddSection and AddShell
    ''' multiply file values by them.
    ''' </summary>
    Private fProp, fModulus, fDensity, fTemperature As Double

    ''' <summary>
    ''' Runs the steps in an order they depend on: joints fill points and coords for members, plates
    ''' and loads; sections fill sections and shells for members and plates; load patterns exist
    ''' before loads go on them; combinations come last. It returns True even when single objects
    ''' were logged and skipped.
    ''' </summary>
    Public Function ImportStruCAD3DToSAP2000(ByVal inModel As Model, ByVal SAP2000Model As cSapModel, ByVal inLog As ImportLog) As Boolean
        model = inModel
        log = inLog
        sap = SAP2000Model
        ' The maps are made new on each call so nothing carries over between imports; host names
        ' left by an earlier import are still avoided through FreeName and the material name
        ' search.
        points = New Dictionary(Of String, String)
        coords = New Dictionary(Of String, Double())
        materials = New Dictionary(Of String, String)
        sections = New Dictionary(Of String, String)
        shells = New Dictionary(Of String, String)
        Try
            log.AppendLog("")
            log.AppendLog("Importing StruCAD*3D model...")
            log.SetStatusText("Importing StruCAD*3D model")
            ' Called before the factors below are computed, as they convert into dbLengthUnits,
            ' dbForceUnits and dbTemperatureUnits.
            General.ExtractSAP2000DBUnits(sap)
            With model.Uniti
                fProp = GetLengthFactor(.MemberProperty, dbLengthUnits)
                ' A modulus is force per area, so the force factor is divided by the length factor
                ' squared; with a length factor of 0.001 and a force factor of 1 this gives 1 /
                ' 0.000001 = 1000000.
                fModulus = GetForceFactor(.ModulusForce, dbForceUnits) / GetLengthFactor(.ModulusArea, dbLengthUnits) ^ 2
                ' A density is force per volume, so the length factor is cubed.
                fDensity = GetForceFactor(.DensityForce, dbForceUnits) / GetLengthFactor(.DensityVolume, dbLengthUnits) ^ 3
                ' A thermal coefficient is per degree, and one degree Celsius is 1.8 degrees Fahrenheit.
                fTemperature = If(.Temperature = dbTemperatureUnits, 1, If(.Temperature = TemperatureUnit.Fahrenheit, 1.8, 1 / 1.8))
            End With
            ImportJoints()
            ImportSections()
            ImportMembers()
            ImportPlates()
            ImportLoads()
            ImportCombinations()
            log.AppendLog(model.NumberOfJoints & " joints, " & model.NumberOfMembers & " members, " & model.NumberOfPlates & " plates, " &
                          model.NumberOfLoadcns & " load cases and " & model.NumberOfLdcombs & " combinations read.")
            log.SetStatusText("Importing complete")
            log.AppendLog("Import Complete")
            ' Reached when no exception escaped, whatever errors and warnings were logged above.
            Return True
        Catch ex As Exception
            ' Steps after the one that threw do not run, and nothing here removes objects already
            ' added to the host model.
            log.AppendLog("ERROR: importing StruCAD*3D model: " & ex.Message, LogMessageType.ErrorMsg)
            Return False
        End Try
    End Function

    Private Sub LogError(ByVal text As String)
        log.AppendLog("ERROR: " & text, LogMessageType.ErrorMsg)
    End Sub

    Private Sub LogWarning(ByVal text As String)
        log.AppendLog("WARNING: " & text, LogMessageType.WarningMsg)
    End Sub

    ''' <summary>name, or name_2, name_3... when held finds a property of that name in the model.</summary>
    Private Function FreeName(ByVal name As String, ByVal held As Func(Of String, Boolean)) As String
        ' The suffix starts at 2: if "G1" and "G1_2" are held, the loop tries "G1_3" next and
        ' returns it if it is free.
        Dim n As Integer = 1
        Dim result As String = name
        While held(result)
            n += 1
            result = name & "_" & n
        End While
        Return result
    End Function

    ''' <summary>Host point of a joint id, or "" (which the host rejects) when there is none.</summary>
    Private Function HostPoint(ByVal jointId As String) As String
        ' A missing or unimported joint gives "", so the host call that takes it fails and its
        ' caller logs the object.
        If jointId Is Nothing OrElse Not points.ContainsKey(jointId) Then Return ""
        Return points(jointId)
    End Function

    Private Sub ImportJoints()
        Dim i, k As Integer
        ' Each coordinate is a large part plus a small part, each in its own unit; with factors
        ' 1000 and 1, a large 10 and a small 5 give 10005.
        Dim f As Double = GetLengthFactor(model.Uniti.JointCoordinate, dbLengthUnits)
        Dim fSmall As Double = GetLengthFactor(model.Uniti.JointTranslation, dbLengthUnits)
        log.SetStatusText("Importing joints")
        For i = 0 To model.NumberOfJoints - 1
            Dim jt As Joint = model.Joints(i)
            Dim c(2) As Double
            Dim fixity(5) As Boolean
            Dim name As String = ""
            For k = 0 To 2
                c(k) = jt.LargeCoordinates(k) * f + jt.SmallCoordinates(k) * fSmall
            Next
            ' An empty id or a failed add skips the joint, so it stays out of points and coords
            ' and later HostPoint lookups on it give "".
            If jt.JointId = "" OrElse sap.PointObj.AddCartesian(c(0), c(1), c(2), name, jt.JointId) <> 0 Then
                LogError("adding joint " & jt.JointId)
                Continue For
            End If
            ' The host may return a name other than the requested one, so the name it returns is
            ' what gets stored and used later.
            jt.AnalysisId = name
            points(jt.JointId) = name
            coords(jt.JointId) = c
            For k = 0 To 5
                ' A restraint value of exactly 1 marks the degree of freedom fixed; any other
                ' value leaves it free.
                fixity(k) = jt.Restraints(k) = 1
            Next
            ' SetRestraint is only called when at least one degree of freedom is fixed.
            If fixity.Contains(True) AndAlso sap.PointObj.SetRestraint(name, fixity) <> 0 Then LogError("setting restraints of joint " & jt.JointId)
        Next

        ' Translational springs in force per length, rotational ones in force times length per radian.
        Dim fForce As Double = GetForceFactor(model.Uniti.SpringForce, dbForceUnits)
        Dim fLength As Double = GetLengthFactor(model.Uniti.SpringTranslation, dbLengthUnits)
        For i = 0 To model.NumberOfElastcs - 1
            Dim el As Elastc = model.Elastcs(i)
            Dim stiffness(5) As Double
            For k = 0 To 5
                ' The first three terms are translational and get force over length, the last
                ' three get force times length; with a force factor of 1 and a length factor of
                ' 1000, the factors are 0.001 and 1000.
                stiffness(k) = el.SpringStiffness(k) * If(k < 3, fForce / fLength, fForce * fLength)
            Next
            If el.LocalXJoint <> "" Or el.LocalZJoint <> "" Then LogWarning("local axes of the spring at joint " & el.JointId & " are not imported; global axes are used.")
            ' A spring on a joint that was not imported passes "" to the host, and the failed
            ' return is logged.
            If sap.PointObj.SetSpring(HostPoint(el.JointId), stiffness) <> 0 Then LogError("setting spring of joint " & el.JointId)
        Next
    End Sub

    ''' <summary>
    ''' Gives the name of a host material with these values, making it the first time. e and
    ''' density are in file units.
    ''' </summary>
    Private Function AddMaterial(ByVal matType As eMatType, ByVal e As Double, ByVal nu As Double, ByVal density As Double,
                                 ByVal alpha As Double, ByVal owner As String) As String
        ' Equal values give the same text key and therefore one shared material; the enum goes
        ' into the key as its number.
        Dim key As String = matType & "|" & e & "|" & nu & "|" & density & "|" & alpha
        If materials.ContainsKey(key) Then Return materials(key)
        ' The number goes past names the model already holds, such as those of an earlier import.
        Dim prefix As String = If(matType = eMatType.Concrete, "CONC", "STEEL")
        ' The search starts after the materials made in this import and moves past names the host
        ' already holds; with two made and STEEL3 taken, the name is STEEL4.
        Dim n As Integer = materials.Count + 1
        While sap.PropMaterial.GetType(prefix & n, Nothing, Nothing) = 0
            n += 1
        End While
        Dim name As String = prefix & n
        If e <= 0 Then LogWarning("no elastic modulus given for " & owner & ".")
        If density <= 0 Then LogWarning("no weight density given for " & owner & "; its self weight is zero.")
        ' OrElse stops at the first failing call; the name is still stored below, so later
        ' materials with the same values reuse it without a retry.
        If sap.PropMaterial.SetMaterial(name, matType) <> 0 OrElse
           sap.PropMaterial.SetMPIsotropic(name, e * fModulus, nu, alpha * fTemperature) <> 0 OrElse
           sap.PropMaterial.SetWeightAndMass(name, 1, Math.Max(density, 0) * fDensity) <> 0 Then LogError("creating material " & name & " for " & owner)
        materials(key) = name
        Return name
    End Function

    Private Sub ImportSections()
        Dim i As Integer
        Dim ret As Integer
        ' Holds group ids handled by both loops below, so a CGRP whose id already came from a GRUP
        ' is skipped without a warning.
        Dim made As New List(Of String)
        log.SetStatusText("Importing sections")
        For i = 0 To model.NumberOfGrups - 1
            Dim g As Grup = model.Grups(i)
            ' A group given on several cards (segments) keeps its first card.
            If made.Contains(g.GroupId) Then
                LogWarning("group " & g.GroupId & " has more than one segment; only the first is imported.")
                Continue For
            End If
            made.Add(g.GroupId)
            ' The section name is the group id, made unique against frame sections the host model
            ' already holds.
            sections(g.GroupId) = FreeName(g.GroupId, Function(x) sap.PropFrame.GetType(x, Nothing) = 0)
            ' Poisson's ratio comes from E = 2G(1 + nu): E 29000 and G 11200 give 29000 / 22400 -
            ' 1 ≈ 0.295, and 0.3 is used without G; a negative group density falls back to the
            ' LDOPT steel density.
            g.AnalysisMaterial = AddMaterial(eMatType.Steel, g.ElasticModulus, If(g.ShearModulus > 0, g.ElasticModulus / (2 * g.ShearModulus) - 1, 0.3),
                                             If(g.SteelDensity >= 0, g.SteelDensity, model.Ldopt.SteelDensity), model.Tmpopt.CoefficientSteel, "group " & g.GroupId)
            ' A tube diameter given on the group makes a pipe and takes precedence over the
            ' group's SECT id.
            If g.TubeOuterDiameter > 0 Then
                ret = sap.PropFrame.SetPipe(sections(g.GroupId), g.AnalysisMaterial, g.TubeOuterDiameter * fProp, g.TubeWallThickness * fProp)
            Else
                ret = AddSection(sections(g.GroupId), g.SectionId, g.AnalysisMaterial)
            End If
            ' The name stays in sections even when creation failed, so members of this group are
            ' still set to it and their failure is logged there.
            If ret <> 0 Then LogError("section " & g.SectionId & " of group " & g.GroupId & " not found or not valid")
        Next
        For i = 0 To model.NumberOfCgrps - 1
            Dim c As Cgrp = model.Cgrps(i)
            If made.Contains(c.GroupId) Then Continue For
            made.Add(c.GroupId)
            sections(c.GroupId) = FreeName(c.GroupId, Function(x) sap.PropFrame.GetType(x, Nothing) = 0)
            c.AnalysisMaterial = AddMaterial(eMatType.Concrete, c.ElasticModulus, If(c.ShearModulus > 0, c.ElasticModulus / (2 * c.ShearModulus) - 1, 0.2),
                                             If(c.WeightDensity >= 0, c.WeightDensity, model.Ldopt.ConcreteDensity), model.Tmpopt.CoefficientConcrete, "group " & c.GroupId)
            ' A width gives a rectangle of depth by width, a depth alone gives a circle with the
            ' depth as diameter, and neither falls back to the labelled SECT card.
            If c.Width > 0 Then
                ret = sap.PropFrame.SetRectangle(sections(c.GroupId), c.AnalysisMaterial, c.Depth * fProp, c.Width * fProp)
            ElseIf c.Depth > 0 Then
                ret = sap.PropFrame.SetCircle(sections(c.GroupId), c.AnalysisMaterial, c.Depth * fProp)
            Else
                ret = AddSection(sections(c.GroupId), c.SectionLabel, c.AnalysisMaterial)
            End If
            If ret <> 0 Then LogError("section of concrete group " & c.GroupId & " not found or not valid")
        Next
        For i = 0 To model.NumberOfPgrups - 1
            Dim p As Pgrup = model.Pgrups(i)
            ' A plate group id seen again reuses its name, so AddShell runs again on that name
            ' with the later card's values.
            If Not shells.ContainsKey(p.PlateGroupId) Then shells(p.PlateGroupId) = FreeName(p.PlateGroupId, Function(x) sap.PropArea.GetType(x, Nothing) = 0)
            If AddShell(shells(p.PlateGroupId), p, Nothing) <> 0 Then LogError("creating shell property of plate group " & p.PlateGroupId)
        Next
    End Sub

    ''' <summary>
    ''' Makes frame section name from the SECT card sectionId: TUB as pipe, WF as I section, REC and
    ''' PRI as rectangle, any other type from its area and inertias. Returns 1 if no SECT has the id.
    ''' </summary>
    Private Function AddSection(ByVal name As String, ByVal sectionId As String, ByVal material As String) As Integer
        ' Searches linearly, and the first SECT card with a matching id is the one used.
        Dim i As Integer
        For i = 0 To model.NumberOfSects - 1
            Dim s As Sect = model.Sects(i)
            If s.SectionId = sectionId Then
                Select Case s.SectionType
                    Case SectionType.TUB
                        Return sap.PropFrame.SetPipe(name, material, s(0) * fProp, s(1) * fProp)
                    Case SectionType.WF
                        Return sap.PropFrame.SetISection(name, material, s(0) * fProp, s(1) * fProp, s(2) * fProp, s(3) * fProp, s(1) * fProp, s(2) * fProp)
                    Case SectionType.REC, SectionType.PRI
                        Return sap.PropFrame.SetRectangle(name, material, s(0) * fProp, s(1) * fProp)
                    Case Else
                        ' Area is scaled by the length factor squared and torsional constant and
                        ' inertias by its fourth power; shear areas, section moduli and radii of
                        ' gyration are passed as 0.
                        Return sap.PropFrame.SetGeneral(name, material, s(0) * fProp, s(1) * fProp, s.Area * fProp ^ 2, 0, 0, s.TorsionalConstant * fProp ^ 4,
                                                        s.InertiaY * fProp ^ 4, s.InertiaZ * fProp ^ 4, 0, 0, 0, 0, 0, 0)
                End Select
            End If
        Next
        ' A nonzero return, matching what the host calls return on failure, so the caller logs it.
        Return 1
    End Function

    ''' <summary>
    ''' Makes shell property name from plate group g; the values a plate gives itself replace the
    ''' group's.
    ''' </summary>
    Private Function AddShell(ByVal name As String, ByVal g As Pgrup, ByVal p As Plate) As Integer
        ' The group's values are the defaults; a plate overrides each one only when its own value
        ' is positive, or for density zero or more.
        Dim e As Double = g.ElasticModulus
        Dim nu As Double = g.PoissonsRatio
        Dim density As Double = g.WeightDensity
        Dim t As Double = g.PlateThickness
        If p IsNot Nothing Then
            If p.PlateThickness > 0 Then t = p.PlateThickness
            If p.ElasticModulus > 0 Then e = p.ElasticModulus
            If p.PoissonsRatio > 0 Then nu = p.PoissonsRatio
            If p.SteelDensity >= 0 Then density = p.SteelDensity
        End If
        ' A density still negative after the overrides takes the LDOPT steel density.
        If density < 0 Then density = model.Ldopt.SteelDensity
        Dim material As String = AddMaterial(eMatType.Steel, e, nu, density, model.Tmpopt.CoefficientSteel, "plate group " & g.PlateGroupId)
        ' Only a call for the group itself records its material; a call for a single plate leaves
        ' the group untouched.
        If p Is Nothing Then g.AnalysisMaterial = material
        ' Shell type 1, drilling degree of freedom included, material angle 0, and one thickness
        ' for both membrane and bending.
        Return sap.PropArea.SetShell_1(name, 1, True, material, 0, t * fProp, t * fProp)
    End Function

    Private Sub ImportMembers()
        Dim i, k As Integer
        Dim fOffset As Double = GetLengthFactor(model.Uniti.MemberOffset, dbLengthUnits)
        ' Chord angles are converted to degrees, the unit SetLocalAxes is given.
        Dim fAngle As Double = GetRotationFactor(model.Uniti.Rotation, RotationUnit.Degree)
        log.SetStatusText("Importing members")
        For i = 0 To model.NumberOfMembers - 1
            Dim m As Member = model.Members(i)
            Dim name As String = ""
            ' A missing end joint passes "" and fails the add, so the member is skipped; the
            ' requested name is the two joint ids joined by "-".
            If sap.FrameObj.AddByPoint(HostPoint(m.JointI), HostPoint(m.JointJ), name, "Default", m.JointI & "-" & m.JointJ) <> 0 Then
                LogError("adding member " & m.JointI & "-" & m.JointJ)
                Continue For
            End If
            m.AnalysisId = name
            ' Both ends are in coords here, since points and coords are filled together and the
            ' add only succeeds with both host points.
            Dim a() As Double = coords(m.JointI), b() As Double = coords(m.JointJ)
            ' Length in database units; ends at (0,0,0) and (3,4,0) give 5.
            m.Length = Math.Sqrt((b(0) - a(0)) ^ 2 + (b(1) - a(1)) ^ 2 + (b(2) - a(2)) ^ 2)
            ' A group with no made section falls back to its id as the section name, which fails
            ' and is logged if no such section exists.
            If sap.FrameObj.SetSection(name, If(sections.ContainsKey(m.GroupId), sections(m.GroupId), m.GroupId)) <> 0 Then LogError("group " & m.GroupId & " of member " & name & " has no section")
            Dim ii(5), jj(5) As Boolean
            Dim startValue(5), endValue(5) As Double
            For k = 0 To 5
                ' A release value of exactly 1 marks that end's degree of freedom released.
                ii(k) = m.ReleasesI(k) = 1
                jj(k) = m.ReleasesJ(k) = 1
            Next
            ' The partial fixity values stay zero, so every release is full; the host is only
            ' called when some end is released.
            If (ii.Contains(True) Or jj.Contains(True)) AndAlso sap.FrameObj.SetReleases(name, ii, jj, startValue, endValue) <> 0 Then
                LogError("setting releases of member " & name)
            End If
            ' The host's local axes are only changed for a nonzero chord angle.
            If m.ChordAngle <> 0 Then sap.FrameObj.SetLocalAxes(name, m.ChordAngle * fAngle)
            If m.LocalZJoint <> "" Then LogWarning("local z joint of member " & name & " is not imported; the chord angle is used.")
        Next

        ' Offsets become rigid end lengths: the part along the member axis (global offsets) or local x.
        For i = 0 To model.NumberOfMemberOffsets - 1
            Dim o As MemberOffsets = model.MemberOffsets(i)
            ' Offsets of a member whose index is negative or that was not created are logged and
            ' skipped.
            If o.MemberIndex < 0 OrElse model.Members(o.MemberIndex).AnalysisId = "" Then
                LogError("MEMBER OFFSETS card without an imported member")
                Continue For
            End If
            Dim m As Member = model.Members(o.MemberIndex)
            Dim a() As Double = coords(m.JointI), b() As Double = coords(m.JointJ)
            Dim l1, l2, across As Double
            ' For local offsets only the x part lies along the axis; at J a positive x points
            ' beyond the member, so its rigid length is the negative.
            If m.OffsetOption = 1 Then
                l1 = o.OffsetsI(0)
                l2 = -o.OffsetsJ(0)
                across = Math.Abs(o.OffsetsI(1)) + Math.Abs(o.OffsetsI(2)) + Math.Abs(o.OffsetsJ(1)) + Math.Abs(o.OffsetsJ(2))
            Else
                For k = 0 To 2
                    l1 += o.OffsetsI(k) * (b(k) - a(k)) / m.Length
                    l2 -= o.OffsetsJ(k) * (b(k) - a(k)) / m.Length
                Next
                For k = 0 To 2
                    across += Math.Abs(o.OffsetsI(k) - l1 * (b(k) - a(k)) / m.Length) + Math.Abs(o.OffsetsJ(k) + l2 * (b(k) - a(k)) / m.Length)
                Next
            End If
            ' Auto offset is off, lengths go to database units, and the rigid zone factor is 0.
            If sap.FrameObj.SetEndLengthOffset(m.AnalysisId, False, l1 * fOffset, l2 * fOffset, 0) <> 0 Then LogError("setting offsets of member " & m.AnalysisId)
            ' The tolerance is in file units, since across is not scaled.
            If across > 0.000001 Then LogWarning("offsets of member " & m.AnalysisId & " across its axis are not imported.")
        Next
    End Sub

    Private Sub ImportPlates()
        Dim i, k, n As Integer
        log.SetStatusText("Importing plates")
        For i = 0 To model.NumberOfPlates - 1
            Dim p As Plate = model.Plates(i)
            Dim g As Pgrup = Nothing
            For k = 0 To model.NumberOfPgrups - 1
                ' The loop does not stop at a match, so the last plate group with the id is used.
                If model.Pgrups(k).PlateGroupId = p.PlateGroupId Then g = model.Pgrups(k)
            Next
            If g Is Nothing Then
                LogError("plate group " & p.PlateGroupId & " of plate " & p.Name & " not found")
                Continue For
            End If
            ' ImportSections made a property name for every plate group id, so a found group has
            ' an entry here.
            Dim prop As String = shells(p.PlateGroupId)
            ' Any plate override gets its own property named PL plus the plate name, made unique
            ' against area properties the host already holds.
            If p.PlateThickness > 0 Or p.ElasticModulus > 0 Or p.PoissonsRatio > 0 Or p.SteelDensity >= 0 Then
                prop = FreeName("PL" & p.Name, Function(x) sap.PropArea.GetType(x, Nothing) = 0)
                If AddShell(prop, g, p) <> 0 Then LogError("creating shell property of plate " & p.Name)
            End If
            ' When p(3) is empty three points are used, otherwise four.
            n = If(p(3) = "", 3, 4)
            Dim pts(n - 1) As String
            For k = 0 To n - 1
                ' A missing joint gives "", which makes AddByPoint fail and the plate be skipped.
                pts(k) = HostPoint(p(k))
            Next
            Dim name As String = ""
            If sap.AreaObj.AddByPoint(n, pts, name, prop, p.Name) <> 0 Then
                LogError("adding plate " & p.Name)
                Continue For
            End If
            p.AnalysisId = name
        Next
    End Sub

    ''' <summary>
    ''' Load cases become load patterns (dead when they carry self weight or are listed on DLCASE),
    ''' weight cases become dead patterns named WGHT and their number.
    ''' </summary>
    Private Sub ImportLoads()
        Dim i, k As Integer
        Dim fForce As Double = GetForceFactor(model.Uniti.LoadForce, dbForceUnits)
        Dim fDistance As Double = GetLengthFactor(model.Uniti.LoadDistance, dbLengthUnits)
        ' A moment is force times length, so both factors multiply.
        Dim fMoment As Double = GetForceFactor(model.Uniti.MomentForce, dbForceUnits) * GetLengthFactor(model.Uniti.MomentArm, dbLengthUnits)
        log.SetStatusText("Importing loads")
        For i = 0 To model.NumberOfLoadcns - 1
            Dim lc As Loadcn = model.Loadcns(i)
            Dim selfWeight As Double = 0
            Dim dead As Boolean = False
            ' VB treats "" as equal to Nothing here, so an empty direction also means no self
            ' weight; "-Z" gives multiplier 1 and "+Z" or "Z" gives -1.
            Select Case lc.SelfWeight
                Case Nothing
                Case "-Z"
                    selfWeight = 1
                Case "+Z", "Z"
                    selfWeight = -1
                Case Else
                    LogWarning("self weight of load case " & lc.LoadCase & " in direction " & lc.SelfWeight & " is not imported.")
            End Select
            For k = 0 To model.NumberOfDlcases - 1
                ' The case is dead if any of the first NumberOfDlcases entries read through
                ' model(k) equals its name.
                If model(k) = lc.LoadCase Then dead = True
            Next
            ' The pattern is dead when listed or when it carries self weight; the last argument
            ' has the host add a matching load case.
            If sap.LoadPatterns.Add(lc.LoadCase, If(dead Or selfWeight <> 0, eLoadPatternType.LTYPE_DEAD, eLoadPatternType.LTYPE_OTHER), selfWeight, True) <> 0 Then
                LogError("adding load pattern " & lc.LoadCase)
                Continue For
            End If
            ' AnalysisId is set only for patterns the host accepted.
            lc.AnalysisId = lc.LoadCase
            If lc.IncludedWeight IsNot Nothing Then LogWarning("weight cases included in load case " & lc.LoadCase & " are imported as load patterns of their own.")
            If lc.CenterOfRotation IsNot Nothing Or lc.Accelerations IsNot Nothing Then LogWarning("accelerations of load case " & lc.LoadCase & " are not imported.")
        Next
        For i = 0 To model.NumberOfWghtcns - 1
            ' Weight patterns are always dead; the self weight multiplier is 1 only when
            ' WghtcnDead is set for that weight case.
            If sap.LoadPatterns.Add("WGHT" & model.Wghtcns(i), eLoadPatternType.LTYPE_DEAD, If(model.WghtcnDead(i), 1, 0), True) <> 0 Then
                LogError("adding load pattern WGHT" & model.Wghtcns(i))
            End If
        Next

        For i = 0 To model.NumberOfLoadUnifs - 1
            With model.LoadUnifs(i)
                ' Uniform loads are force per length, so the force factor is divided by the
                ' distance factor; load type 1 is force.
                MemberLoad(PatternName(.Pattern), .JointI, .JointJ, .Direction, .CoordinateSystem, True, 1, .StartDistance * fDistance,
                           .LoadLength * fDistance, .StartLoad * fForce / fDistance, .EndLoad * fForce / fDistance)
            End With
        Next
        For i = 0 To model.NumberOfLoadConcs - 1
            With model.LoadConcs(i)
                ' A concentrated load has no length, and its value is passed twice to fill both
                ' value slots.
                MemberLoad(PatternName(.Pattern), .JointI, .JointJ, .Direction, .CoordinateSystem, False, 1, .Distance * fDistance, 0, .Load * fForce, .Load * fForce)
            End With
        Next
        For i = 0 To model.NumberOfLoadMomts - 1
            With model.LoadMomts(i)
                ' Load type 2 is moment, scaled by force times length.
                MemberLoad(PatternName(.Pattern), .JointI, .JointJ, .Direction, .CoordinateSystem, False, 2, .Distance * fDistance, 0, .Moment * fMoment, .Moment * fMoment)
            End With
        Next
        ' Weights act downwards (gravity).
        For i = 0 To model.NumberOfWghtUnifs - 1
            With model.WghtUnifs(i)
                ' Weights use gravity direction and an empty system, which MemberLoad turns into
                ' global.
                MemberLoad("WGHT" & .Condition, .JointI, .JointJ, "G"c, "", True, 1, .StartDistance * fDistance, .WeightLength * fDistance,
                           .StartWeight * fForce / fDistance, .EndWeight * fForce / fDistance)
            End With
        Next
        For i = 0 To model.NumberOfWghtConcs - 1
            With model.WghtConcs(i)
                MemberLoad("WGHT" & .Condition, .JointI, .JointJ, "G"c, "", False, 1, .Distance * fDistance, 0, .Weight * fForce, .Weight * fForce)
            End With
        Next

        ' Reused for joint loads, weights and settlements; every loop writes all six values before
        ' each call.
        Dim values(5) As Double
        For i = 0 To model.NumberOfLoadJoins - 1
            Dim lj As LoadJoin = model.LoadJoins(i)
            For k = 0 To 5
                values(k) = lj.Loads(k) * If(k < 3, fForce, fMoment)
            Next
            ' A load with a negative pattern index gets pattern "", so the host call fails and is
            ' logged.
            If sap.PointObj.SetLoadForce(HostPoint(lj.JointId), PatternName(lj.Pattern), values) <> 0 Then
                LogError("adding load on joint " & lj.JointId & " in load case " & PatternName(lj.Pattern))
            End If
        Next
        For i = 0 To model.NumberOfWghtJoins - 1
            Dim wj As WghtJoin = model.WghtJoins(i)
            For k = 0 To 5
                values(k) = wj(k) * If(k < 3, fForce, fMoment)
            Next
            If sap.PointObj.SetLoadForce(HostPoint(wj.JointId), "WGHT" & wj.Condition, values) <> 0 Then
                LogError("adding weight on joint " & wj.JointId)
            End If
        Next
        ' Settlements: translations in JointTranslation units, rotations to radians.
        Dim fTranslation As Double = GetLengthFactor(model.Uniti.JointTranslation, dbLengthUnits)
        ' Rotations are converted to radians.
        Dim fRotation As Double = GetRotationFactor(model.Uniti.Rotation, RotationUnit.Radian)
        For i = 0 To model.NumberOfPersets - 1
            Dim ps As Perset = model.Persets(i)
            For k = 0 To 5
                values(k) = ps(k) * If(k < 3, fTranslation, fRotation)
            Next
            ' The settlement's load case id is used directly as the pattern name, not looked up by
            ' index like the loads above.
            If sap.PointObj.SetLoadDispl(HostPoint(ps.JointId), ps.LoadCaseId, values) <> 0 Then
                LogError("adding settlement of joint " & ps.JointId & " in load case " & ps.LoadCaseId)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns a Loadcns index into its load case name; a negative index means no case and gives "".
    ''' </summary>
    Private Function PatternName(ByVal index As Integer) As String
        If index < 0 Then Return ""
        Return model.Loadcns(index).LoadCase
    End Function

    ''' <summary>
    ''' Puts a load on the member between jointI and jointJ, given either way round; distances are
    ''' from jointI, and a zero length reaches the member's far end. Direction X, Y or Z is global,
    ''' or local with a coordinate system starting with M; G is gravity.
    ''' </summary>
    Private Sub MemberLoad(ByVal pattern As String, ByVal jointI As String, ByVal jointJ As String, ByVal direction As Char, ByVal cSys As String,
                           ByVal distributed As Boolean, ByVal myType As Integer, ByVal d1 As Double, ByVal length As Double, ByVal v1 As Double, ByVal v2 As Double)
        Dim i As Integer
        Dim m As Member = Nothing
        For i = 0 To model.NumberOfMembers - 1
            With model.Members(i)
                ' Matches created members with the two joints in either order; the loop keeps the
                ' last match.
                If .AnalysisId <> "" AndAlso ((.JointI = jointI And .JointJ = jointJ) Or (.JointI = jointJ And .JointJ = jointI)) Then m = model.Members(i)
            End With
        Next
        ' A Nothing, empty or non-M system is global.
        Dim hostCSys As String = If(cSys <> Nothing AndAlso cSys.StartsWith("M"), "Local", "Global")
        Dim axis As Integer = "XYZ".IndexOf(Char.ToUpper(direction))
        ' Gravity is 10, local X, Y, Z are 1, 2, 3 and global are 4, 5, 6; for example "y" with a
        ' system starting with M gives 2, and any other letter gives 0, which is rejected below.
        Dim dir As Integer = If(Char.ToUpper(direction) = "G"c, 10, If(axis < 0, 0, axis + If(hostCSys = "Local", 1, 4)))
        If m Is Nothing OrElse dir = 0 Then
            LogError("load in load case " & pattern & " on member " & jointI & "-" & jointJ & ": no such member or direction")
            Return
        End If
        ' A distributed load of zero length runs from d1 to the member's far end; a concentrated
        ' load keeps d2 = d1.
        Dim d2 As Double = If(distributed And length = 0, m.Length, d1 + length)
        ' A load given from the member's J end is mirrored: on a member 10 long, 2 to 5 becomes 5
        ' to 8, and the end values swap.
        If m.JointI <> jointI Then
            Dim t As Double = d1
            d1 = m.Length - d2
            d2 = m.Length - t
            t = v1 : v1 = v2 : v2 = t
        End If
        Dim ret As Integer
        If distributed Then
            ' Distances are absolute, not relative, and the load is added to existing ones on the
            ' pattern rather than replacing them.
            ret = sap.FrameObj.SetLoadDistributed(m.AnalysisId, pattern, myType, dir, d1, d2, v1, v2, hostCSys, False, False)
        Else
            ret = sap.FrameObj.SetLoadPoint(m.AnalysisId, pattern, myType, dir, d1, v1, hostCSys, False, False)
        End If
        If ret <> 0 Then LogError("load in load case " & pattern & " on member " & m.AnalysisId & " not imported")
    End Sub

    Private Sub ImportCombinations()
        Dim i, k As Integer
        Dim ids As New List(Of String)
        log.SetStatusText("Importing load combinations")
        For i = 0 To model.NumberOfLdcombs - 1
            Dim c As Ldcomb = model.Ldcombs(i)
            ' blank or ADD: linear add, then envelope, absolute add, SRSS
            If sap.RespCombo.Add(c.ComboId, Math.Max(Array.IndexOf({"ADD", "ENV", "ABS", "SRSS"}, c.ComboType), 0)) <> 0 Then
                LogError("adding load combination " & c.ComboId)
                Continue For
            End If
            ' Only combinations the host accepted get AnalysisId, and the second pass skips the
            ' rest.
            c.AnalysisId = c.ComboId
            ids.Add(c.ComboId)
        Next
        ' A second pass lets a combination list another combination whatever order they were read
        ' in.
        For i = 0 To model.NumberOfLdcombs - 1
            Dim c As Ldcomb = model.Ldcombs(i)
            If c.AnalysisId = "" Then Continue For
            For k = 0 To c.NumberOfLoadcases - 1
                ' An id that is an imported combination is added as a combination, any other as a
                ' load case; percent becomes a factor, so 150 gives 1.5.
                If sap.RespCombo.SetCaseList(c.ComboId, If(ids.Contains(c.LoadcaseIds(k)), eCType.LoadCombo, eCType.LoadCase), c.LoadcaseIds(k), c.LoadcasePercent(k) / 100) <> 0 Then
                    LogError("load case " & c.LoadcaseIds(k) & " of combination " & c.ComboId & " not found")
                End If
            Next
            ' The phase angle has no counterpart here, so a nonzero one is only warned about.
            If c.PhaseAngle <> 0 Then LogWarning("phase angle of combination " & c.ComboId & " is not imported.")
        Next
    End Sub

End Module
End Namespace
