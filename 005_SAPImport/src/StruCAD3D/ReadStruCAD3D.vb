' Column layout of the cards read by the readers below (zero-based start(width), [single column]):
'   DLCASE  load case ids 7(4), 12(4), 17(4) ... every 5 columns to the end of the line.
'   JOINT   id 6(4); X Y Z 11(7) 18(7) 25(7) in JointCoordinate units; small X Y Z 32(7) 39(7) 46(7)
'           in JointTranslation units, added; restraints 54..59, one digit each, 1 = fixed (x y z rx ry rz);
'           exclude [61]. With PERSET or ELASTC in 54(6):
'     PERSET  six settlements 11(7) ... 46(7) (x y z rx ry rz) in JointTranslation and Rotation units; load case 61(4).
'     ELASTC  six spring stiffnesses 11(7) ... 46(7) in SpringForce per SpringTranslation (per radian for
'             rotations, times SpringTranslation); local x joint 61(4), local z joint 65(4).
'   SECT    id 5(7), type 15(3) (WF TUB BOX ... REC), area 18(6), torsion 24(8), Iy 32(8), Iz 40(8), in
'           MemberProperty units; dimensions 48(6) 54(6) 60(6) 66(6) 72(6) 78(6): TUB OD, wall;
'           WF depth, flange width, flange thickness, web thickness; REC/PRI depth, width.
'   MEMBER  offset option [6], joint I 7(4), joint J 11(4), group 16(3), report 20(2), releases I 22..27 and
'           J 28..33 (1 = released: axial, shear y, shear z, torsion, moment y, moment z), chord angle 35(6)
'           in Rotation units, local z joint 41(4), submerged [45], joint thickness 46(4), Ky 50(4), Kz 54(4),
'           flange brace spacing 58(5), density 63(6) (blank -1), segments 69(2), Ly 71(6), Lz 77(6),
'           axial limit [83], compression 84(6), tension 90(6), exclude [96].
'   MEMBER  OFFSETS in 7(7), for the member card before it: I x y z 21(7) 28(7) 35(7), J x y z 42(7) 49(7)
'           56(7) in MemberOffset units (global axes; member axes when the member's offset option is 1).
'   PLATE   id 6(4), joints 11(4) 15(4) 19(4) 23(4) (blank fourth joint: triangle), group 27(3), report 31(2),
'           offset option [33], thickness 34(6), E 40(6), Poisson 46(6), Fy 52(6) (blank or 0: from the
'           PGRUP), density 72(8) (blank -1).
'   WGHT    joint I 7(4), joint J 11(4); kind in 65(4); eliminate 44(3) 47(3) 50(3); comment 72(8); the
'           weight case is the last WGHTCN. UNIF: start distance 16(7), start weight 23(7), length 30(7), end
'           weight 37(7) (weights act downwards). CONC: distance 16(7), weight 23(7). JOIN: joint 7(4),
'           Fx Fy Fz Mx My Mz 11(7) ... 46(7) as on LOAD JOIN.
'   LOAD    JOIN: joint 7(4), Fx Fy Fz Mx My Mz 11(7) 18(7) 25(7) 32(7) 39(7) 46(7), coordinate system
'           60(4), kind JOIN in 65(4), comment 72(8); the load case is the last LOADCN.
'   LDCOMB  combination id 7(4); up to six pairs of load case or combination id 11(4) + 10*i and percent
'           15(6) + 10*i (100 = factor 1); type 72(4) (blank or ADD, ENV, ABS, SRSS); phase angle 76(6).
'           A card with the id of the card before it adds to that combination.
Imports System.IO
Imports System.Text
Imports SAP2000v16
Imports SAPImport.StruCAD3D

Namespace StruCAD3D
''' <summary>
''' Reads a StruCAD*3D fixed-column input file line by line into a Model, with one reader for each
''' card type. Each reader takes values from fixed column positions through GetString, GetDouble,
''' GetDoubleZero, GetInteger and GetChar, and most readers append a record at the model's running
''' count for that kind. ReadStruCAD3DFile must run first: it sets the shared model, log and
''' lineCounter fields and puts each line in inputLine before it calls a reader. Many cards depend
''' on the order of the file: loads attach to the last LOADCN, weights to the last WGHTCN and MEMBER
''' OFFSETS to the last MEMBER, while a DEAD card goes to whichever of LOADCN or WGHTCN came last,
''' as tracked in lastReadLoad. Each reader catches its own exceptions, so a bad card costs only
''' that card and the read goes on.
''' </summary>
Friend Module ReadStruCAD3D
    ''' <summary>
    ''' Number of the line last read, counted from 1 and including skipped comment and blank lines.
    ''' ReadTitle advances it too, so every error message quotes the file's own line number.
    ''' </summary>
    Private lineCounter As Integer
    ''' <summary>
    ''' The current card. The main loop and ReadTitle set it, and every reader parses it by column
    ''' position.
    ''' </summary>
    Private inputLine As String
    ''' <summary>
    ''' The model being filled. It is set at the start of each ReadStruCAD3DFile call and shared by
    ''' all readers.
    ''' </summary>
    Private model As Model
    ''' <summary>
    ''' Log and status target. It is set with the model and used by every reader that reports
    ''' errors.
    ''' </summary>
    Private log As ImportLog
    ''' <summary>
    ''' True after a LOADCN card and False after a WGHTCN card. ReadDead uses it to choose the case
    ''' a DEAD card belongs to. It starts False and ReadStruCAD3DFile does not reset it.
    ''' </summary>
    Dim lastReadLoad As Boolean
    ''' <summary>
    ''' Returns True once any JOINT coordinate, GRUP, CGRP, MEMBER, PGRUP or PLATE card has been
    ''' dispatched. It returns False if none was, or if an exception escapes the loop. Errors inside
    ''' readers are logged by the readers and do not end the read.
    ''' </summary>
    Public Function ReadStruCAD3DFile(fileName As String, inModel As Model, inLog As ImportLog) As Boolean
        Dim plateFound As Boolean = False
        Try
            ' The module fields carry the model, log and counter to every reader, so they are set
            ' before the first line is read.
            model = inModel
            log = inLog
            lineCounter = 0
            log.AppendLog("Reading StruCAD*3D model file: " & fileName)
            log.SetStatusText("Reading StruCAD*3D model")
            Using sr As New StreamReader(fileName)
                Do
                    lineCounter += 1
                    'Read line
                    inputLine = sr.ReadLine
                    ' Comment lines start with '*', and blank or all-space lines are skipped as
                    ' well. Continue Do jumps to the Loop Until test, so a skipped last line still
                    ' ends the read, and skipped lines do not move the progress bar.
                    If inputLine.StartsWith("*") Or Trim(inputLine) = "" Then
                        'Just for readability of data file - skip to next line
                        Continue Do
                    End If
                    ' A line beginning with a space starts a title. ReadTitle reads ahead with the
                    ' same reader and counter. It returns with inputLine holding the first line
                    ' that does not begin with a space, and the dispatch below then reads that
                    ' line.
                    If inputLine.StartsWith(" ") Then
                        'TITLE card
                        log.SetStatusText("Reading TITLE card")
                        ReadTitle(sr, fileName)
                    End If
                    ' Each card is matched by its leading keyword and the first matching branch
                    ' wins. A keyword that begins with another keyword must therefore be tested
                    ' before that one.
                    If inputLine.StartsWith("LDOPT") Then
                        'LDOPT card
                        log.SetStatusText("Reading LDOPT card")
                        ReadLdopt()
                    ElseIf inputLine.StartsWith("UNITI") Then
                        'UNITI card
                        log.SetStatusText("Reading UNITI card")
                        ReadUniti()
                    ElseIf inputLine.StartsWith("DLCASE") Then
                        'DLCASE card
                        log.SetStatusText("Reading DLCASE card")
                        ReadDlcase()
                    ElseIf inputLine.StartsWith("TMPOPT") Then
                        'TMPOPT card
                        log.SetStatusText("Reading TMPOPT card")
                        ReadTmpopt()
                    ElseIf Trim(inputLine).StartsWith("SECLIB") Then
                        'SECLIB card
                        log.SetStatusText("Reading SECLIB card")
                        ReadSeclib()
                    ElseIf inputLine.StartsWith("JOINT") Then
                        ' JOINT cards share one keyword. The six columns from 54, where a
                        ' coordinate card holds its restraint digits, tell PERSET and ELASTC cards
                        ' apart from a plain coordinate card.
                        If GetString(inputLine, 54, 6) = "PERSET" Then
                            'JOINT PERSET card
                            log.SetStatusText("Reading JOINT PERSET card")
                            ReadPerset()
                        ElseIf GetString(inputLine, 54, 6) = "ELASTC" Then
                            'JOINT ELASTC card
                            log.SetStatusText("Reading JOINT ELASTC card")
                            ReadElastc()
                        Else
                            'JOINT COORD card
                            log.SetStatusText("Reading JOINT COORD card")
                            ReadJoint()
                            plateFound = True
                        End If
                    ElseIf inputLine.StartsWith("SECT") Then
                        'SECT card
                        log.SetStatusText("Reading SECT card")
                        ReadSect()
                    ElseIf inputLine.StartsWith("GRUP") Then
                        'GRUP or GRUPL card
                        log.SetStatusText("Reading GRUP card")
                        ReadGrup()
                        plateFound = True
                    ElseIf inputLine.StartsWith("CGRP") Then
                        'CGRP card
                        log.SetStatusText("Reading CGRP card")
                        ReadCgrp()
                        plateFound = True
                    ElseIf inputLine.StartsWith("MEMBER") Then
                        ' OFFSETS in columns 7 to 13 marks the offset card that follows a MEMBER
                        ' card. Any other text there belongs to an ordinary member's own fields.
                        If GetString(inputLine, 7, 7) = "OFFSETS" Then
                            'MEMBER OFFSETS card
                            log.SetStatusText("Reading MEMBER OFFSETS card")
                            ReadMemberOffsets()
                        Else
                            'MEMBER card
                            log.SetStatusText("Reading MEMBER card")
                            ReadMember()
                            plateFound = True
                        End If
                    ElseIf inputLine.StartsWith("PGRUP") Then
                        'PGRUP card
                        log.SetStatusText("Reading PGRUP card")
                        ReadPgrup()
                        plateFound = True
                    ElseIf inputLine.StartsWith("PLATE") Then
                        'PLATE card
                        log.SetStatusText("Reading PLATE card")
                        ReadPlate()
                        plateFound = True
                    ElseIf inputLine.StartsWith("WGHTCN") Then
                        'WGHTCN card
                        log.SetStatusText("Reading WGHTCN card")
                        ' WGHTCN and WGHTIN are tested before WGHT, since both also start with
                        ' WGHT.
                        ReadWghtcn()
                    ElseIf inputLine.StartsWith("WGHTIN") Then
                        'WGHTIN card
                        log.SetStatusText("Reading WGHTIN card")
                        ReadWghtin()
                    ElseIf inputLine.StartsWith("WGHT") Then
                        'WGHT UNIF, CONC, or JOIN card
                        If GetString(inputLine, 65, 4) = "UNIF" Then
                            ' The kind in columns 65 to 68 chooses the reader. A WGHT card of any
                            ' other kind is neither read nor logged as not imported.
                            log.SetStatusText("Reading WGHT UNIF card")
                            ReadWghtUnif()
                        ElseIf GetString(inputLine, 65, 4) = "CONC" Then
                            log.SetStatusText("Reading WGHT CONC card")
                            ReadWghtConc()
                        ElseIf GetString(inputLine, 65, 4) = "JOIN" Then
                            log.SetStatusText("Reading WGHT JOIN card")
                            ReadWghtJoin()
                        End If
                    ElseIf inputLine.StartsWith("LOADCN") Then
                        'LOADCN card
                        log.SetStatusText("Reading LOADCN card")
                        ' LOADCN is tested before LOAD, since it also starts with LOAD.
                        ReadLoadcn()
                    ElseIf inputLine.StartsWith("LOAD") Then
                        'LOAD UNIF, CONC, MOMT, or JOIN card
                        If GetString(inputLine, 65, 4) = "UNIF" Then
                            ' As with WGHT, a LOAD card whose kind is not UNIF, CONC, MOMT or JOIN
                            ' falls through without a reader or a log line.
                            log.SetStatusText("Reading LOAD UNIF card")
                            ReadLoadUnif()
                        ElseIf GetString(inputLine, 65, 4) = "CONC" Then
                            log.SetStatusText("Reading LOAD CONC card")
                            ReadLoadConc()
                        ElseIf GetString(inputLine, 65, 4) = "MOMT" Then
                            log.SetStatusText("Reading LOAD MOMT card")
                            ReadLoadMomt()
                        ElseIf GetString(inputLine, 65, 4) = "JOIN" Then
                            log.SetStatusText("Reading LOAD JOIN card")
                            ReadLoadJoin()
                        End If
                    ElseIf inputLine.StartsWith("DEAD") Then
                        'DEAD card
                        log.SetStatusText("Reading DEAD card")
                        ' DEAD cards go to the case read last; see ReadDead.
                        ReadDead()
                    ElseIf inputLine.StartsWith("MTEMP") Then
                        'MTEMP card
                    ElseIf inputLine.StartsWith("LDCOMB") Then
                        'LDCOMB card
                        log.SetStatusText("Reading LDCOMB card")
                        ' LDCOMB cards that repeat the id of the card before them extend that
                        ' combination instead of starting a new one.
                        ReadLdcomb()
                    ElseIf inputLine.StartsWith("CENTER") Then
                        'CENTER card
                        log.SetStatusText("Reading CENTER card")
                        ReadCenter()
                    ElseIf inputLine.StartsWith("ACCEL") Then
                        'ACCEL card
                        log.SetStatusText("Reading ACCEL card")
                        ReadAccel()
                    ElseIf inputLine.StartsWith("DYNOPT") Then
                        'DYNOPT card

                    ElseIf inputLine.StartsWith("SGRUP") Then
                        'SGRUP card

                    ElseIf inputLine.StartsWith("SOLID") Then
                        'SOLID card

                    Else
                        'record not imported
                        log.AppendLog("LINE NOT IMPORTED: Line #" & lineCounter & " - " & inputLine, LogMessageType.NotImportedMsg)
                    End If
                    ' Progress advances once for each line that reaches the dispatch. This
                    ' includes MTEMP, DYNOPT, SGRUP and SOLID cards, which are matched but not
                    ' read, and so are not logged as not imported.
                    log.UpdateProgressBar()
                Loop Until inputLine.StartsWith("END") Or sr.EndOfStream
            End Using
            ' The loop ends after a line starting with END or at the end of the stream, whichever
            ' comes first.
            log.AppendLog("Finished reading in model")
            log.SetStatusText("Finished reading model")
            Return plateFound
        Catch ex As Exception
            ' Any exception not caught by a reader, such as one from opening the file, ends the
            ' read with False and no log line.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Gathers a multi-line title. It starts with the first line, trimmed and with a leading TITLE
    ''' keyword cut off, then adds each following line that begins with a space, untrimmed and with
    ''' no separator. On return, inputLine holds the first line that does not begin with a space,
    ''' and the caller dispatches that line.
    ''' </summary>
    Private Sub ReadTitle(ByRef sr As StreamReader, filename As String)
        Dim Title As New StringBuilder()
        Try
            inputLine = Trim(inputLine)
            If inputLine.StartsWith("TITLE") Then
                ' Right keeps the last Length-5 characters and drops only the keyword. For "TITLE
                ' Deck" the title becomes " Deck", with its space.
                Title.Append(Right(inputLine, inputLine.Length - 5))
            Else
                Title.Append(inputLine)
            End If
            Do
                lineCounter += 1
                inputLine = sr.ReadLine
                ' Any line that does not begin with a space ends the title, '*' comment lines
                ' included.
                If Left(inputLine, 1) <> " " Then
                    'Title over
                    Exit Do
                ElseIf inputLine.StartsWith("*") Then
                    'Just for readability of data file - skip to next line
                    Continue Do
                Else
                    Title.Append(inputLine)
                End If
            Loop
            ' The title is stored only after the loop ends. If reading throws first, model.Title
            ' keeps its earlier value and an error line is logged.
            model.Title = Title.ToString()
        Catch ex As Exception
            log.AppendLog("ERROR: reading TITLE card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Splits the text after the six-character keyword into space-separated library names and
    ''' writes them into Seclibs from index 0. Every SECLIB card starts again at index 0, and
    ''' NumberOfSeclibs rises by one per card, not per name.
    ''' </summary>
    Private Sub ReadSeclib()
        Try
            Dim temp() As String = Right(inputLine, inputLine.Length - 6).Split(" ".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer
            For i = 0 To temp.Length - 1
                model.Seclibs(i) = temp(i)
            Next
            model.NumberOfSeclibs += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading SECLIB card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Maps each unit code on the UNITI card to an enum through the Get...UnitType functions. Most
    ''' codes are two columns wide, the modulus force code is three, and rotation, temperature and
    ''' velocity time are single characters. The same code can mean different units by field: KN is
    ''' a nautical mile in a length column and a kilonewton in a force column.
    ''' </summary>
    Private Sub ReadUniti()
        Try
            With model.Uniti
                .DefaultUnits = GetChar(inputLine, 6)
                ' A Chr(0) from GetChar for column 6 is taken as no default given, and the default
                ' becomes 'U'.
                If .DefaultUnits = Chr(0) Then .DefaultUnits = "U"c
                .JointCoordinate = GetLengthUnitType(GetString(inputLine, 8, 2))
                .JointTranslation = GetLengthUnitType(GetString(inputLine, 11, 2))
                .LengthHeight = GetLengthUnitType(GetString(inputLine, 14, 2))
                .MemberOffset = GetLengthUnitType(GetString(inputLine, 17, 2))
                .MemberProperty = GetLengthUnitType(GetString(inputLine, 20, 2))
                .ModulusForce = GetForceUnitType(GetString(inputLine, 23, 3))
                .ModulusArea = GetLengthUnitType(GetString(inputLine, 27, 2))
                .StressForce = GetForceUnitType(GetString(inputLine, 30, 2))
                .StressArea = GetLengthUnitType(GetString(inputLine, 33, 2))
                .DensityForce = GetForceUnitType(GetString(inputLine, 36, 2))
                .DensityVolume = GetLengthUnitType(GetString(inputLine, 39, 2))
                .SpringForce = GetForceUnitType(GetString(inputLine, 42, 2))
                .SpringTranslation = GetLengthUnitType(GetString(inputLine, 45, 2))
                .Rotation = GetRotationUnitType(GetChar(inputLine, 48).ToString())
                .LoadForce = GetForceUnitType(GetString(inputLine, 50, 2))
                .MomentForce = GetForceUnitType(GetString(inputLine, 53, 2))
                .MomentArm = GetLengthUnitType(GetString(inputLine, 56, 2))
                .LoadDistance = GetLengthUnitType(GetString(inputLine, 59, 2))
                .PressureForce = GetForceUnitType(GetString(inputLine, 62, 2))
                .PressureArea = GetLengthUnitType(GetString(inputLine, 65, 2))
                .Temperature = GetTemperatureUnitType(GetChar(inputLine, 68).ToString())
                .VelocityDistance = GetLengthUnitType(GetString(inputLine, 70, 2))
                .VelocityTime = GetTimeUnitType(GetChar(inputLine, 73).ToString())
                .ResponseCurveDimension = GetLengthUnitType(GetString(inputLine, 75, 2))
            End With
        Catch ex As Exception
            log.AppendLog("ERROR: reading UNITI card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps only the four-column steel code that starts in column 24 of an OPTIONS card.
    ''' </summary>
    Private Sub ReadOptions()
        Try
            With model.Options
                .SteelCode = GetString(inputLine, 24, 4)
            End With
        Catch ex As Exception
            log.AppendLog("ERROR: reading OPTIONS card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the dynamic options with the eigenvector count, mass option, initial shift,
    ''' convergence tolerance and print option. A failing card is dropped without a log line.
    ''' </summary>
    Private Sub ReadDynopt()
        Try
            With model.Dynopt
                .NumberOfEigenvectors = GetInteger(inputLine, 7, 3)
                .MassOption = GetInteger(inputLine, 11, 1)
                .InitialShift = GetDouble(inputLine, 20, 7)
                .ConvergenceTolerance = GetDouble(inputLine, 34, 7)
                .PrintOption = GetString(inputLine, 56, 2)
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the global load options: densities, mudline elevation and water depth as doubles, and
    ''' option flags as strings. A failing card is dropped without a log line.
    ''' </summary>
    Private Sub ReadLdopt()
        Try
            With model.Ldopt
                .OutputFileCreation = GetString(inputLine, 6, 2)
                .SubmergedOption = GetString(inputLine, 12, 2)
                .WaterDensity = GetDouble(inputLine, 16, 8)
                .SteelDensity = GetDouble(inputLine, 24, 8)
                .MudlineElevation = GetDouble(inputLine, 32, 8)
                .WaterDepth = GetDouble(inputLine, 40, 8)
                .HydrostaticAnalysis = GetString(inputLine, 58, 3)
                .HydrostaticFlooded = GetString(inputLine, 61, 3)
                .ConcreteDensity = GetDouble(inputLine, 64, 6)
                .EnclosedDensity = GetDouble(inputLine, 70, 6)
                .EncasingDensity = GetDouble(inputLine, 76, 6)
                .GroutDensity = GetDouble(inputLine, 82, 6)
                .MarineGrowthDensity = GetDouble(inputLine, 88, 6)
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the reference temperature and the two thermal coefficients. Errors are swallowed
    ''' without a log line.
    ''' </summary>
    Private Sub ReadTmpopt()
        Try
            With model.Tmpopt
                .ReferenceTemperature = GetDouble(inputLine, 7, 5)
                .CoefficientSteel = GetDouble(inputLine, 13, 8)
                .CoefficientConcrete = GetDouble(inputLine, 22, 8)
            End With
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends one member group. A GRUPL card and a GRUP card differ only in the section label and
    ''' tube fields, and both are stored as a Grup.
    ''' </summary>
    Private Sub ReadGrup()
        Try
            Dim temp As New Grup()
            With temp
                .GroupId = GetString(inputLine, 5, 3)
                ' GRUPL has a 20-column section label in place of the GRUP card's 7-column label
                ' plus tube diameter and wall. All fields from column 29 on are shared.
                If inputLine.Substring(0, 5) = "GRUPL" Then
                    .SectionId = GetString(inputLine, 9, 20)
                Else
                    .SectionId = GetString(inputLine, 9, 7)
                    .TubeOuterDiameter = GetDouble(inputLine, 17, 6)
                    .TubeWallThickness = GetDouble(inputLine, 23, 6)
                End If
                .CbOption = GetChar(inputLine, 29)
                .ElasticModulus = GetDouble(inputLine, 30, 5)
                .ShearModulus = GetDouble(inputLine, 35, 5)
                .MinYieldStress = GetDouble(inputLine, 40, 5)
                .CmOption = GetChar(inputLine, 45)
                .ReportTag = GetInteger(inputLine, 46, 1)
                .AverageJointThickness = GetDouble(inputLine, 47, 4)
                .KyFactor = GetDouble(inputLine, 51, 4)
                .KzFactor = GetDouble(inputLine, 55, 4)
                .CompFlangeBraceSpacing = GetDouble(inputLine, 59, 5)
                .ModifierSpacing = GetDouble(inputLine, 64, 5)
                .SubmergedOption = GetChar(inputLine, 69)
                ' Density uses GetDoubleZero, as the member and plate densities do, for which the
                ' layout notes give a blank field as -1.
                .SteelDensity = GetDoubleZero(inputLine, 70, 6)
                .SegmentLength = GetDouble(inputLine, 76, 4)
                .LyLength = GetDouble(inputLine, 80, 6)
                .LzLength = GetDouble(inputLine, 86, 6)
                .NonlinearGroupId = GetString(inputLine, 93, 5)
                .FabType = GetChar(inputLine, 99)
                .StressStiffening = GetInteger(inputLine, 101, 1)
                .RingSpacing = GetDouble(inputLine, 102, 6)
                .MinYieldStressWeb = GetDouble(inputLine, 108, 5)
                .SkipLocalBuckling = GetChar(inputLine, 114)
                .ExcludeMoment = GetChar(inputLine, 116)
            End With
            ' The record is stored at the current count and then the count is raised. A card that
            ' throws before this point adds no entry and leaves no gap.
            model.Grups(model.NumberOfGrups) = temp
            model.NumberOfGrups += 1
        Catch ex As Exception
            ' The keyword is read again so the message names GRUPL or GRUP.
            If inputLine.Substring(0, 5) = "GRUPL" Then
                log.AppendLog("ERROR: reading GRUPL card on line " & lineCounter, LogMessageType.ErrorMsg)
            Else
                log.AppendLog("ERROR: reading GRUP card on line " & lineCounter, LogMessageType.ErrorMsg)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Appends a CGRP group record with section and rebar labels, dimensions, moduli, strengths,
    ''' joint thickness and cracked-section factors. A failing card is dropped without a log line.
    ''' </summary>
    Private Sub ReadCgrp()
        Try
            Dim temp As New Cgrp()
            With temp
                .GroupId = GetString(inputLine, 5, 3)
                .SectionLabel = GetString(inputLine, 9, 7)
                .RebarLabel = GetString(inputLine, 17, 3)
                .SectionType = GetString(inputLine, 25, 3)
                .Depth = GetDouble(inputLine, 29, 6)
                .Width = GetDouble(inputLine, 35, 6)
                .ElasticModulus = GetDouble(inputLine, 41, 5)
                .ShearModulus = GetDouble(inputLine, 46, 5)
                .CompressiveStrength = GetDouble(inputLine, 51, 6)
                .JointThickness = GetDouble(inputLine, 57, 6)
                ' Weight density uses GetDoubleZero, like the other group and element densities.
                .WeightDensity = GetDoubleZero(inputLine, 63, 6)
                .ReportSkip = GetString(inputLine, 70, 2)
                .ConcreteType = GetChar(inputLine, 73)
                .InteractionCurve = GetChar(inputLine, 75)
                .NumberSegments = GetInteger(inputLine, 76, 3)
                .AverageTensileStrength = GetDouble(inputLine, 80, 6)
                .MemberLocation = GetChar(inputLine, 87)
                .CrackedFactorIx = GetDouble(inputLine, 89, 5)
                .CrackedFactorIy = GetDouble(inputLine, 94, 5)
                .CrackedFactorIz = GetDouble(inputLine, 99, 5)
            End With
            model.Cgrps(model.NumberOfCgrps) = temp
            model.NumberOfCgrps += 1

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends a plate group. Its thickness, modulus, Poisson's ratio and yield stress are the
    ''' values a PLATE card falls back on when its own are blank or 0, according to the layout
    ''' notes.
    ''' </summary>
    Private Sub ReadPgrup()
        Try
            Dim temp As New Pgrup()
            With temp
                .PlateGroupId = GetString(inputLine, 6, 3)
                .OffsetOption = GetChar(inputLine, 9)
                .PlateThickness = GetDouble(inputLine, 10, 6)
                .ElasticModulus = GetDouble(inputLine, 17, 6)
                .PoissonsRatio = GetDouble(inputLine, 23, 6)
                .MinYieldStress = GetDouble(inputLine, 29, 6)
                .OffsetZ = GetDouble(inputLine, 35, 6)
                ' The density sits at 72(8), the same columns as on the PLATE card.
                .WeightDensity = GetDoubleZero(inputLine, 72, 8)
                .ShearPanelOption = GetChar(inputLine, 81)
            End With
            model.Pgrups(model.NumberOfPgrups) = temp
            model.NumberOfPgrups += 1

        Catch ex As Exception
            log.AppendLog("ERROR: reading PGRUP card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a solid group with its node count, integration scheme, material values and report
    ''' flag. Errors are swallowed without a log line.
    ''' </summary>
    Private Sub ReadSgrup()
        Try
            Dim temp As New Sgrup()
            With temp
                .SolidGroupId = GetString(inputLine, 6, 5)
                .NumberOfNodes = GetInteger(inputLine, 12, 2)
                .IntegrationScheme = GetInteger(inputLine, 17, 1)
                .ElasticModulus = GetDouble(inputLine, 19, 6)
                .PoissonsRatio = GetDouble(inputLine, 25, 6)
                .MinYieldStress = GetDouble(inputLine, 31, 6)
                .WeightDensity = GetDouble(inputLine, 37, 6)
                .ThermalCoefficient = GetDouble(inputLine, 43, 6)
                .ReportSkip = GetString(inputLine, 50, 2)
            End With
            model.Sgrups(model.NumberOfSgrups) = temp
            model.NumberOfSgrups += 1

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Starts a weight case. Its integer id goes into Wghtcns, later WGHT cards copy that id, and
    ''' lastReadLoad = False sends the next DEAD card to this case.
    ''' </summary>
    Private Sub ReadWghtcn()
        Try
            model.Wghtcns(model.NumberOfWghtcns) = GetInteger(inputLine, 7, 3)
            lastReadLoad = False
            model.NumberOfWghtcns += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading WGHTCN card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Reads 24 three-column integers from columns 8, 11, ... up to 77 (8 + 3 * 23) into a Wghtin,
    ''' and attaches it to the LOADCN read last. It needs a LOADCN before it.
    ''' </summary>
    Private Sub ReadWghtin()
        Try
            Dim temp As New Wghtin()
            With temp
                Dim i As Integer
                For i = 0 To 23
                    temp(i) = GetInteger(inputLine, 8 + 3 * i, 3)
                Next
            End With
            ' Index NumberOfLoadcns - 1 is the load case opened most recently.
            model.Loadcns(model.NumberOfLoadcns - 1).IncludedWeight = temp
        Catch ex As Exception
            log.AppendLog("ERROR: reading WGHTIN card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Opens a load case. Later LOAD, WGHTIN, CENTER and ACCEL cards, and DEAD cards while
    ''' lastReadLoad is True, refer to it by its position NumberOfLoadcns - 1, until the next
    ''' LOADCN.
    ''' </summary>
    Private Sub ReadLoadcn()
        Try
            Dim temp As New Loadcn()
            With temp
                .LoadCase = GetString(inputLine, 7, 3)
            End With
            model.Loadcns(model.NumberOfLoadcns) = temp
            ' The flag is set before the count rises, so only a failing GetString leaves it as it
            ' was.
            lastReadLoad = True
            model.NumberOfLoadcns += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading LOADCN card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    Private Sub ReadLoadUnif()
        Try
            Dim temp As New LoadUnif()
            With temp
                ' Pattern holds the index of the last LOADCN in Loadcns, not its LoadCase text.
                ' For example, after three LOADCN cards it is 2.
                .Pattern = model.NumberOfLoadcns - 1
                .Direction = GetChar(inputLine, 5)
                .JointI = GetString(inputLine, 7, 4)
                .JointJ = GetString(inputLine, 11, 4)
                .StartDistance = GetDouble(inputLine, 16, 7)
                .StartLoad = GetDouble(inputLine, 23, 7)
                .LoadLength = GetDouble(inputLine, 30, 7)
                .EndLoad = GetDouble(inputLine, 37, 7)
                .CoordinateSystem = GetString(inputLine, 60, 4)
                .Comment = GetString(inputLine, 72, 8)
            End With
            model.LoadUnifs(model.NumberOfLoadUnifs) = temp
            model.NumberOfLoadUnifs += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading LOAD UNIF card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a concentrated member load at a distance from joint I. It uses the same Pattern,
    ''' direction and joint columns as LOAD UNIF.
    ''' </summary>
    Private Sub ReadLoadConc()
        Try
            Dim temp As New LoadConc()
            With temp
                .Pattern = model.NumberOfLoadcns - 1
                .Direction = GetChar(inputLine, 5)
                .JointI = GetString(inputLine, 7, 4)
                .JointJ = GetString(inputLine, 11, 4)
                .Distance = GetDouble(inputLine, 16, 7)
                .Load = GetDouble(inputLine, 23, 7)
                .CoordinateSystem = GetString(inputLine, 60, 4)
                .Comment = GetString(inputLine, 72, 8)
            End With
            model.LoadConcs(model.NumberOfLoadConcs) = temp
            model.NumberOfLoadConcs += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading LOAD CONC card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a member moment load. It uses the same Pattern, direction and joint columns as the
    ''' other member loads.
    ''' </summary>
    Private Sub ReadLoadMomt()
        Try
            Dim temp As New LoadMomt()
            With temp
                .Pattern = model.NumberOfLoadcns - 1
                .Direction = GetChar(inputLine, 5)
                .JointI = GetString(inputLine, 7, 4)
                .JointJ = GetString(inputLine, 11, 4)
                ' MOMT takes its distance and moment from columns 45 and 52, not from 16 and 23 as
                ' CONC does.
                .Distance = GetDouble(inputLine, 45, 7)
                .Moment = GetDouble(inputLine, 52, 7)
                .CoordinateSystem = GetString(inputLine, 60, 4)
                .Comment = GetString(inputLine, 72, 8)
            End With
            model.LoadMomts(model.NumberOfLoadMomts) = temp
            model.NumberOfLoadMomts += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading LOAD MOMT card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' A DEAD card turns on self-weight for the case opened last. A LOADCN receives the two-column
    ''' code in SelfWeight, and a WGHTCN has its WghtcnDead flag set at its own index.
    ''' </summary>
    Private Sub ReadDead()
        Try
            Dim deadCode As String = GetString(inputLine, 10, 2)
            ' In Visual Basic a String compared with Nothing is compared as an empty string. A
            ' blank code is therefore ignored, just as a missing one is.
            If deadCode <> Nothing Then
                If lastReadLoad Then
                    model.Loadcns(model.NumberOfLoadcns - 1).SelfWeight = deadCode
                Else
                    model.WghtcnDead(model.NumberOfWghtcns - 1) = True
                End If
            End If
        Catch ex As Exception
            log.AppendLog("ERROR: reading DEAD card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a member temperature load: axis, coefficient, two temperatures, start and end
    ''' joints, and comment.
    ''' </summary>
    Private Sub ReadMtemp()
        Try
            Dim temp As New Mtemp()
            With temp
                .Axis = GetChar(inputLine, 6)
                .ThermalCoefficient = GetDouble(inputLine, 8, 8)
                .FirstTemperature = GetDouble(inputLine, 17, 5)
                .SecondTemperature = GetDouble(inputLine, 23, 5)
                .StartJointId = GetString(inputLine, 31, 4)
                .EndJointId = GetString(inputLine, 36, 4)
                .Comment = GetString(inputLine, 72, 8)
            End With
            model.Mtemps(model.NumberOfMtemps) = temp
            model.NumberOfMtemps += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading MTEMP card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Attaches a centre of rotation, with its motion amplitudes and periods, to the LOADCN read
    ''' last.
    ''' </summary>
    Private Sub ReadCenter()
        Try
            Dim temp As New Center()
            With temp
                ' Only an uppercase D in column 7 sets ConsiderDead; any other character leaves it
                ' at its default.
                If GetChar(inputLine, 7) = "D" Then .ConsiderDead = True
                .XCenter = GetDouble(inputLine, 8, 7)
                .YCenter = GetDouble(inputLine, 15, 7)
                .ZCenter = GetDouble(inputLine, 22, 7)
                .RotationAngleX = GetDouble(inputLine, 29, 7)
                .RotationPeriodX = GetDouble(inputLine, 36, 7)
                .RotationAngleY = GetDouble(inputLine, 43, 7)
                .RotationPeriodY = GetDouble(inputLine, 50, 7)
                .HeaveAmplitude = GetDouble(inputLine, 57, 7)
                .HeavePeriod = GetDouble(inputLine, 64, 7)
                .TranslationalAccelIncrease = GetDouble(inputLine, 71, 7)
                ' Any non-zero digit in column 79 sets the flag.
                .ExcludeStaticEffects = GetInteger(inputLine, 79, 1) <> 0
            End With
            model.Loadcns(model.NumberOfLoadcns - 1).CenterOfRotation = temp
        Catch ex As Exception
            log.AppendLog("ERROR: reading CENTER card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Reads nine 7-column values starting at 9 + 7k: three translational accelerations, three
    ''' rotational accelerations and three rotational velocities. They are attached to the LOADCN
    ''' read last.
    ''' </summary>
    Private Sub ReadAccel()
        Try
            Dim temp As New Accel()
            With temp
                .TranslationalAccelX = GetDouble(inputLine, 9, 7)
                .TranslationalAccelY = GetDouble(inputLine, 16, 7)
                .TranslationalAccelZ = GetDouble(inputLine, 23, 7)
                .RotationalAccelX = GetDouble(inputLine, 30, 7)
                .RotationalAccelY = GetDouble(inputLine, 37, 7)
                .RotationalAccelZ = GetDouble(inputLine, 44, 7)
                .RotationalVelX = GetDouble(inputLine, 51, 7)
                .RotationalVelY = GetDouble(inputLine, 58, 7)
                .RotationalVelZ = GetDouble(inputLine, 65, 7)
            End With
            model.Loadcns(model.NumberOfLoadcns - 1).Accelerations = temp
        Catch ex As Exception
            log.AppendLog("ERROR: reading ACCEL card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub

    Private Sub ReadDlcase()
        Try
            ' Dead load case ids, 4 wide every 5 columns from column 7. Later cards add to the list.
            Dim i As Integer
            ' On a 20-character line, i takes the values 7, 12 and 17. Blank slots are skipped, so
            ' ids are stored without gaps through the model's default indexer.
            For i = 7 To inputLine.Length - 1 Step 5
                If GetString(inputLine, i, 4) <> "" Then
                    model(model.NumberOfDlcases) = GetString(inputLine, i, 4)
                    model.NumberOfDlcases += 1
                End If
            Next
        Catch ex As Exception
            log.AppendLog("ERROR: reading DLCASE card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a joint. The large and small coordinates are kept apart in LargeCoordinates and
    ''' SmallCoordinates, and no sum is formed here.
    ''' </summary>
    Private Sub ReadJoint()
        Try
            Dim temp As New Joint()
            Dim i As Integer
            With temp
                .JointId = GetString(inputLine, 6, 4)
                ' For i = 2 the Z values come from columns 25 and 46.
                For i = 0 To 2
                    .LargeCoordinates(i) = GetDouble(inputLine, 11 + 7 * i, 7)
                    .SmallCoordinates(i) = GetDouble(inputLine, 32 + 7 * i, 7)
                Next
                For i = 0 To 5
                    ' Restraint digits sit in columns 54 to 59, one per degree of freedom.
                    .Restraints(i) = GetInteger(inputLine, 54 + i, 1)
                Next
                .Exclude = GetChar(inputLine, 61)
            End With
            model.Joints(model.NumberOfJoints) = temp
            model.NumberOfJoints += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading JOINT card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a prescribed settlement. Its six values come from 11 + 7i and go in through the
    ''' Perset default indexer, and the load case id is in 61(4).
    ''' </summary>
    Private Sub ReadPerset()
        Try
            Dim temp As New Perset()
            Dim i As Integer
            With temp
                .JointId = GetString(inputLine, 6, 4)
                For i = 0 To 5
                    temp(i) = GetDouble(inputLine, 11 + 7 * i, 7)
                Next
                .LoadCaseId = GetString(inputLine, 61, 4)
            End With
            model.Persets(model.NumberOfPersets) = temp
            model.NumberOfPersets += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading JOINT PERSET card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a joint spring. Its six stiffnesses come from 11 + 7i, and two joint ids give the
    ''' local axes.
    ''' </summary>
    Private Sub ReadElastc()
        Try
            Dim temp As New Elastc()
            Dim i As Integer
            With temp
                .JointId = GetString(inputLine, 6, 4)
                For i = 0 To 5
                    .SpringStiffness(i) = GetDouble(inputLine, 11 + 7 * i, 7)
                Next
                .LocalXJoint = GetString(inputLine, 61, 4)
                .LocalZJoint = GetString(inputLine, 65, 4)
            End With
            model.Elastcs(model.NumberOfElastcs) = temp
            model.NumberOfElastcs += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading JOINT ELASTC card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a section. The type code goes through GetSectionType, and the six dimension slots at
    ''' 48 + 6i (48, 54, up to 78) go in through the Sect indexer, with their meaning set by the
    ''' type.
    ''' </summary>
    Private Sub ReadSect()
        Try
            Dim temp As New Sect()
            Dim i As Integer
            With temp
                .SectionId = GetString(inputLine, 5, 7)
                .SectionType = GetSectionType(GetString(inputLine, 15, 3))
                .Area = GetDouble(inputLine, 18, 6)
                .TorsionalConstant = GetDouble(inputLine, 24, 8)
                .InertiaY = GetDouble(inputLine, 32, 8)
                .InertiaZ = GetDouble(inputLine, 40, 8)
                For i = 0 To 5
                    temp(i) = GetDouble(inputLine, 48 + 6 * i, 6)
                Next
            End With
            model.Sects(model.NumberOfSects) = temp
            model.NumberOfSects += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading SECT card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    Private Sub ReadMember()
        Try
            Dim temp As New Member()
            Dim i As Integer
            With temp
                .OffsetOption = GetInteger(inputLine, 6, 1)
                .JointI = GetString(inputLine, 7, 4)
                .JointJ = GetString(inputLine, 11, 4)
                .GroupId = GetString(inputLine, 16, 3)
                .ReportSkip = GetString(inputLine, 20, 2)
                For i = 0 To 5
                    .ReleasesI(i) = GetInteger(inputLine, 22 + i, 1)
                    .ReleasesJ(i) = GetInteger(inputLine, 28 + i, 1)
                Next
                .ChordAngle = GetDouble(inputLine, 35, 6)
                .LocalZJoint = GetString(inputLine, 41, 4)
                .SubmergedOption = GetChar(inputLine, 45)
                .AverageJointThickness = GetDouble(inputLine, 46, 4)
                .KyFactor = GetDouble(inputLine, 50, 4)
                .KzFactor = GetDouble(inputLine, 54, 4)
                .CompFlangeBraceSpacing = GetDouble(inputLine, 58, 5)
                .SteelDensity = GetDoubleZero(inputLine, 63, 6)
                .NumberSegments = GetInteger(inputLine, 69, 2)
                .LyLength = GetDouble(inputLine, 71, 6)
                .LzLength = GetDouble(inputLine, 77, 6)
                .AxialLimitOption = GetChar(inputLine, 83)
                ' The compression and tension capacities are kept as text, not parsed as numbers.
                .AxialCompCapacity = GetString(inputLine, 84, 6)
                .AxialTensCapacity = GetString(inputLine, 90, 6)
                .Exclude = GetChar(inputLine, 96)
            End With
            model.Members(model.NumberOfMembers) = temp
            model.NumberOfMembers += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading MEMBER card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Offsets are kept in their own list and tied to the member through MemberIndex. Before any
    ''' MEMBER card has been read, that index is -1.
    ''' </summary>
    Private Sub ReadMemberOffsets()
        Try
            Dim temp As New MemberOffsets()
            Dim i As Integer
            With temp
                ' The offsets belong to the member card read last.
                .MemberIndex = model.NumberOfMembers - 1
                For i = 0 To 2
                    .OffsetsI(i) = GetDouble(inputLine, 21 + 7 * i, 7)
                    .OffsetsJ(i) = GetDouble(inputLine, 42 + 7 * i, 7)
                Next
            End With
            model.MemberOffsets(model.NumberOfMemberOffsets) = temp
            model.NumberOfMemberOffsets += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading MEMBER OFFSETS card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a plate. Its four joint ids, from columns 11, 15, 19 and 23, go in through the Plate
    ''' indexer, and a blank fourth id marks a triangle.
    ''' </summary>
    Private Sub ReadPlate()
        Try
            Dim temp As New Plate()
            Dim i As Integer
            With temp
                .Name = GetString(inputLine, 6, 4)
                For i = 0 To 3
                    temp(i) = GetString(inputLine, 11 + 4 * i, 4)
                Next
                .PlateGroupId = GetString(inputLine, 27, 3)
                .ReportSkip = GetString(inputLine, 31, 2)
                .OffsetOption = GetInteger(inputLine, 33, 1)
                .PlateThickness = GetDouble(inputLine, 34, 6)
                .ElasticModulus = GetDouble(inputLine, 40, 6)
                .PoissonsRatio = GetDouble(inputLine, 46, 6)
                .MinYieldStress = GetDouble(inputLine, 52, 6)
                ' GetDoubleZero keeps a blank density apart from an entered one, as on MEMBER
                ' cards.
                .SteelDensity = GetDoubleZero(inputLine, 72, 8)
            End With
            model.Plates(model.NumberOfPlates) = temp
            model.NumberOfPlates += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading PLATE card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a distributed weight. Unlike load readers, which store the LOADCN index in Pattern,
    ''' Condition holds the weight case's id value.
    ''' </summary>
    Private Sub ReadWghtUnif()
        Try
            Dim temp As New WghtUnif()
            Dim i As Integer
            With temp
                .JointI = GetString(inputLine, 7, 4)
                .JointJ = GetString(inputLine, 11, 4)
                .StartDistance = GetDouble(inputLine, 16, 7)
                .StartWeight = GetDouble(inputLine, 23, 7)
                .WeightLength = GetDouble(inputLine, 30, 7)
                .EndWeight = GetDouble(inputLine, 37, 7)
                ' The three eliminate values are at columns 44, 47 and 50.
                For i = 0 To 2
                    temp(i) = GetInteger(inputLine, 44 + 3 * i, 3)
                Next
                .Comment = GetString(inputLine, 72, 8)
                ' Weights belong to the weight case read last, as loads belong to the last LOADCN.
                .Condition = model.Wghtcns(model.NumberOfWghtcns - 1)
            End With
            model.WghtUnifs(model.NumberOfWghtUnifs) = temp
            model.NumberOfWghtUnifs += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading WGHT UNIF card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a concentrated weight with the same joint, eliminate and Condition handling as WGHT
    ''' UNIF.
    ''' </summary>
    Private Sub ReadWghtConc()
        Try
            Dim temp As New WghtConc()
            Dim i As Integer
            With temp
                .JointI = GetString(inputLine, 7, 4)
                .JointJ = GetString(inputLine, 11, 4)
                .Distance = GetDouble(inputLine, 16, 7)
                .Weight = GetDouble(inputLine, 23, 7)
                For i = 0 To 2
                    temp(i) = GetInteger(inputLine, 44 + 3 * i, 3)
                Next
                .Comment = GetString(inputLine, 72, 8)
                .Condition = model.Wghtcns(model.NumberOfWghtcns - 1)
            End With
            model.WghtConcs(model.NumberOfWghtConcs) = temp
            model.NumberOfWghtConcs += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading WGHT CONC card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a joint weight. Its six force and moment values come from 11 + 7i, as on LOAD JOIN,
    ''' and it takes its case from the last WGHTCN.
    ''' </summary>
    Private Sub ReadWghtJoin()
        Try
            Dim temp As New WghtJoin()
            Dim i As Integer
            With temp
                .JointId = GetString(inputLine, 7, 4)
                For i = 0 To 5
                    temp(i) = GetDouble(inputLine, 11 + 7 * i, 7)
                Next
                .Comment = GetString(inputLine, 72, 8)
                .Condition = model.Wghtcns(model.NumberOfWghtcns - 1)
            End With
            model.WghtJoins(model.NumberOfWghtJoins) = temp
            model.NumberOfWghtJoins += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading WGHT JOIN card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a joint load for the LOADCN read last. It stores that LOADCN's index in Pattern and
    ''' reads six values from 11 + 7i.
    ''' </summary>
    Private Sub ReadLoadJoin()
        Try
            Dim temp As New LoadJoin()
            Dim i As Integer
            With temp
                .Pattern = model.NumberOfLoadcns - 1
                .JointId = GetString(inputLine, 7, 4)
                For i = 0 To 5
                    .Loads(i) = GetDouble(inputLine, 11 + 7 * i, 7)
                Next
                .CoordinateSystem = GetString(inputLine, 60, 4)
                .Comment = GetString(inputLine, 72, 8)
            End With
            model.LoadJoins(model.NumberOfLoadJoins) = temp
            model.NumberOfLoadJoins += 1
        Catch ex As Exception
            log.AppendLog("ERROR: reading LOAD JOIN card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Builds load combinations. A card either starts a new combination or adds pairs to the one
    ''' stored last.
    ''' </summary>
    Private Sub ReadLdcomb()
        Try
            Dim temp As Ldcomb
            Dim i, n As Integer
            ' A card with the same id as the one before continues that combination.
            If model.NumberOfLdcombs > 0 AndAlso model.Ldcombs(model.NumberOfLdcombs - 1).ComboId = GetString(inputLine, 7, 4) Then
                temp = model.Ldcombs(model.NumberOfLdcombs - 1)
            Else
                temp = New Ldcomb()
                temp.ComboId = GetString(inputLine, 7, 4)
                ' Type and phase angle are read only from the first card of a combination. A
                ' continuation card's columns 72 to 81 are not read.
                temp.ComboType = GetString(inputLine, 72, 4)
                temp.PhaseAngle = GetDouble(inputLine, 76, 6)
                model.Ldcombs(model.NumberOfLdcombs) = temp
                model.NumberOfLdcombs += 1
            End If
            With temp
                For i = 0 To 5
                    ' Pair i sits with its id at 11 + 10i and its percent at 15 + 10i; for
                    ' example, i = 2 gives columns 31 and 35. Blank ids are skipped, and new pairs
                    ' follow those from earlier cards of the same combination.
                    If GetString(inputLine, 11 + 10 * i, 4) <> "" Then
                        n = .NumberOfLoadcases
                        .LoadcaseIds(n) = GetString(inputLine, 11 + 10 * i, 4)
                        .LoadcasePercent(n) = GetDouble(inputLine, 15 + 10 * i, 6)
                        .NumberOfLoadcases = n + 1
                    End If
                Next
            End With
        Catch ex As Exception
            log.AppendLog("ERROR: reading LDCOMB card on line " & lineCounter, LogMessageType.ErrorMsg)
        End Try
    End Sub

#Region "Unit Conversion"

    ''' <summary>
    ''' There is no Case Else. An unlisted code, blank included, reaches End Function and returns
    ''' LengthUnit's zero value.
    ''' </summary>
    Private Function GetLengthUnitType(unit As String) As LengthUnit
        Select Case unit
            Case "IN"
                Return LengthUnit.Inch
            Case "FT"
                Return LengthUnit.Foot
            Case "MI"
                Return LengthUnit.Mile
            ' KN here is a nautical mile; GetForceUnitType maps the same code to kilonewtons.
            Case "KN"
                Return LengthUnit.USNauticalMile
            Case "BN"
                Return LengthUnit.UKNauticalMile
            Case "MM"
                Return LengthUnit.Millimeter
            Case "CM"
                Return LengthUnit.Centimeter
            Case "M"
                Return LengthUnit.Meter
            Case "KM"
                Return LengthUnit.Kilometer
        End Select
    End Function
    ''' <summary>
    ''' As with lengths, an unlisted force code returns ForceUnit's zero value.
    ''' </summary>
    Private Function GetForceUnitType(unit As String) As ForceUnit
        Select Case unit
            Case "LB"
                Return ForceUnit.Pound
            Case "KIPS"
                Return ForceUnit.Kip
            Case "TK"
                Return ForceUnit.ThousandKip
            Case "ST"
                Return ForceUnit.ShortTon
            Case "KG"
                Return ForceUnit.Kilogram
            Case "MKG"
                Return ForceUnit.MegaKilogram
            Case "MT"
                Return ForceUnit.MetricTonne
            Case "N"
                Return ForceUnit.Newton
            Case "KN"
                Return ForceUnit.Kilonewton
            Case "MN"
                Return ForceUnit.Meganewton
            Case "MKN"
                Return ForceUnit.MegaKilonewton
        End Select
    End Function
    ''' <summary>
    ''' R or D; any other character returns RotationUnit's zero value.
    ''' </summary>
    Private Function GetRotationUnitType(unit As String) As RotationUnit
        Select Case unit
            Case "R"
                Return RotationUnit.Radian
            Case "D"
                Return RotationUnit.Degree
        End Select
    End Function
    ''' <summary>
    ''' F or C; any other character returns TemperatureUnit's zero value.
    ''' </summary>
    Private Function GetTemperatureUnitType(unit As String) As TemperatureUnit
        Select Case unit
            Case "F"
                Return TemperatureUnit.Fahrenheit
            Case "C"
                Return TemperatureUnit.Centigrade
        End Select
    End Function
    ''' <summary>
    ''' S or H; any other character returns TimeUnit's zero value.
    ''' </summary>
    Private Function GetTimeUnitType(unit As String) As TimeUnit
        Select Case unit
            Case "S"
                Return TimeUnit.Second
            Case "H"
                Return TimeUnit.Hour
        End Select
    End Function
    ''' <summary>
    ''' Maps the SECT card's three-column type code to SectionType for ReadSect. An unlisted code
    ''' returns the enum's zero value.
    ''' </summary>
    Private Function GetSectionType(section As String) As SectionType
        Select Case section
            Case "WF"
                Return SectionType.WF
            Case "TUB"
                Return SectionType.TUB
            Case "BOX"
                Return SectionType.BOX
            Case "CHN"
                Return SectionType.CHN
            Case "DCH"
                Return SectionType.DCH
            Case "DCB"
                Return SectionType.DCB
            Case "ANG"
                Return SectionType.ANG
            Case "DAN"
                Return SectionType.DAN
            Case "PRI"
                Return SectionType.PRI
            Case "TEE"
                Return SectionType.TEE
            Case "CTB"
                Return SectionType.CTB
            Case "RBM"
                Return SectionType.RBM
            Case "RBB"
                Return SectionType.RBB
            Case "TBM"
                Return SectionType.TBM
            Case "TBB"
                Return SectionType.TBB
            Case "COL"
                Return SectionType.COL
            Case "REC"
                Return SectionType.REC
            Case "CON"
                Return SectionType.CON
            Case "PLG"
                Return SectionType.PLG
        End Select
    End Function

#End Region
End Module
End Namespace
