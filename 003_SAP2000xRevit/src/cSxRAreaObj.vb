' Reads, classifies and writes shell area objects of a SAP model through the SAP2000v16 API,
' reporting problems as cEXRFile warnings instead of throwing. On export, ExportSAPAreaObjects
' lists every area, runs IsCoplanar (corners from GetSAPPoints, plane test in CoplanarPoints) and
' CanExportSAPAreaObjectType (property read by GetShellPropertiesType), and then passes the
' accepted walls and floors to cRvtWall and cRvtFloor, which work on the RevitWalls and
' RevitFloors arrays of f. GetSAPAreaOjbectLevels runs the same geometry tests to collect level
' elevations and wall and floor counts into collections and ByRef counters owned by the caller.
' ImportInSAP works in the other direction, adding one area by coordinates, optionally rotating
' its local axes, and stamping it with a GUID. The remaining functions are standalone geometry,
' property and load-direction helpers.
Imports System.Windows.Media.Media3D
Imports SAP2000v16

Partial Friend Class cSxRArea

    ''' <summary>
    ''' The area's corner points in order, or Nothing when the points or their coordinates cannot
    ''' be read.
    ''' </summary>
    Public Shared Function GetSAPPoints(ByVal model As cSapModel, ByVal name As String) As Point3D()
        Dim n As Integer = 0
        Dim pointNames() As String = Nothing
        If model.AreaObj.GetPoints(name, n, pointNames) <> 0 OrElse pointNames Is Nothing Then Return Nothing
        ' VB array bounds are upper indices, so n - 1 gives exactly n slots, one per corner name.
        Dim pts(n - 1) As Point3D
        For i As Integer = 0 To n - 1
            ' Array elements are variables, so the API writes X, Y and Z straight into each
            ' Point3D in place; the first point that fails discards the whole result.
            If model.PointObj.GetCoordCartesian(pointNames(i), pts(i).X, pts(i).Y, pts(i).Z) <> 0 Then Return Nothing
        Next
        Return pts
    End Function

    Public Shared Sub ImportInSAP(model As cSapModel, _
                                  ByVal name As String, ByVal ID As Integer, _
                                  ByVal g As String, ByVal sectionName As String, _
                                  ByVal xArray() As Double, _
                                  ByVal yArray() As Double, _
                                  ByVal zArray() As Double, _
                                  Optional ByVal angle As Double = 0)

        ' Imports a given area as a Shell object entity and GUID into SAP2000, using the given section name.
        ' Angle is used to define a local axes orientation, as used by ribbed decks
        ' Note that you need at least 3 coordinates in order to construct an area of any kind.

        Dim entName As String
        Dim ret As Integer
        Dim nRCPtsRet As Integer
        Dim pts() As String
        Dim Name1 As String

        Try

            If String.IsNullOrEmpty(sectionName) Then
                cEXRFile.AddWarning("Unable to import Shell object into SAP2000 due to undefined section", ID, Nothing, Nothing, Nothing)
            Else

                ' Make new Area
                Name1 = If(ID > 0, ID.ToString, name)
                entName = ""
                ' The point count comes from xArray alone, so yArray and zArray must be at least
                ' as long; entName receives the name the model actually assigns, which is what
                ' every later call uses.
                ret = model.AreaObj.AddByCoord(xArray.Length, xArray, yArray, zArray, entName, sectionName, Name1, "Global")

                If ret <> 0 Then
                    cEXRFile.AddWarning("Unable to import Shell object into SAP2000", ID, Nothing, Nothing, Nothing)
                    Return
                End If

                If angle <> 0 Then
                    ' The angle arrives in radians and is converted to degrees, for example π/2
                    ' becomes 90; a failure here is only warned about and the area is kept.
                    ret = model.AreaObj.SetLocalAxes(entName, angle * 180 / Math.PI, SAP2000v16.eItemType.Objects)
                    If ret <> 0 Then cEXRFile.AddWarning("Unable to set ribbed-deck orientation in SAP2000", ID, Nothing, Nothing, Nothing)
                End If

                nRCPtsRet = 0
                pts = Nothing
                ' The corners are read back from the new area before the GUID is set, so the GUID
                ' is only written after this read succeeds.
                ret = model.AreaObj.GetPoints(entName, nRCPtsRet, pts)
                If ret <> 0 Then
                    cEXRFile.AddWarning("Unable to import Shell object into SAP2000", ID, Nothing, Nothing, Nothing)
                Else
                    ' Now set Area's GUID
                    model.AreaObj.SetGUID(entName, g)
                End If

            End If

        Catch ex As Exception
            ' Any exception from the API calls is turned into a warning, so one bad area does not
            ' stop the caller's import loop.
            cEXRFile.AddWarning("Unable to import Shell object into SAP2000 due to " + ex.Message, ID, Nothing, Nothing, Nothing)
        End Try

    End Sub

    Public Shared Sub GetSAPAreaOjbectLevels(model As SAP2000v16.cSapModel, _
                                             levelNames As SortedDictionary(Of Double, String), _
                                             ByVal isMetric As Boolean, _
                                             ByRef zMax As Nullable(Of Double), _
                                             ByRef numberWalls As Integer, _
                                             ByRef numberFloors As Integer)

        Dim nAreaObjNames As Integer = 0
        Dim areaNames() As String = Nothing

        ' areaNames is filled with the names of all area objects in the model, and nAreaObjNames
        ' with how many there are.
        model.AreaObj.GetNameList(nAreaObjNames, areaNames)

        If (areaNames Is Nothing) Or (nAreaObjNames = 0) Then Return

        Dim centerOfMass As Nullable(Of Point3D)
        Dim coplanar As Boolean
        Dim atAngle As Boolean
        Dim areaName As String
        Dim nothoriz As Boolean
        Dim n As Integer
        Dim pts() As Point3D
        Dim vert As Boolean
        Dim pt As Point3D

        For Each areaName In areaNames

            pts = GetSAPPoints(model, areaName)
            If pts Is Nothing Then Continue For

            atAngle = False
            vert = False
            nothoriz = False
            n = 0
            ' The horizontal flag from IsCoplanar lands in atAngle, and the nearly-vertical flag
            ' lands in nothoriz.
            coplanar = IsCoplanar(model, areaName, atAngle, vert, nothoriz, n, centerOfMass)
            If Not coplanar Then Continue For
            ' Exactly vertical areas pass this test, because the nearly-vertical flag is set only
            ' when the plane is not vertical.
            If nothoriz Then Continue For ' do not report nearly vertical areas as levels

            For Each pt In pts

                ' zMax is ByRef and is only ever raised, so a value already held by the caller is
                ' kept unless a higher corner is found.
                zMax = If(Not zMax.HasValue, pt.Z, Math.Max(zMax.Value, pt.Z))
                ' Keys are exact Z values with no tolerance, so corners at 3.0 and 3.0000001 give
                ' two separate levels.
                If Not levelNames.ContainsKey(pt.Z) Then
                    levelNames.Add(pt.Z, cRvtLevel.MakeLevelName(pt.Z, isMetric))
                End If

            Next

            ' Vertical planes count as walls; otherwise the area counts as a floor when it is
            ' horizontal or has at most four corners, so a sloped pentagon is counted as neither.
            If vert Then
                numberWalls += 1

            ElseIf atAngle Or (n <= 4) Then
                numberFloors += 1
            End If

        Next

    End Sub

    Public Shared Sub ExportSAPAreaObjects(model As SAP2000v16.cSapModel, _
                                           exportWalls As Boolean, _
                                           exportFloors As Boolean, _
                                           f As cEXRFile, _
                                           wallCountBox As CheckBox, floorCountBox As CheckBox)

        Dim nAreaObjNames As Integer = 0
        Dim areaNames() As String = Nothing
        Dim ret As Integer = model.AreaObj.GetNameList(nAreaObjNames, areaNames)

        ' An empty model with no API error falls through silently, leaving the check boxes
        ' untouched.
        If (ret <> 0) Or (nAreaObjNames = 0) Or (areaNames Is Nothing) Then
            If ret <> 0 Then cEXRFile.AddExportWarning("Unable to get Area Objects", "", Nothing, Nothing)
        Else

            ' Get the Area Object number for each wall and floor

            wallCountBox.Text = "Counting Walls"
            wallCountBox.Enabled = exportWalls

            floorCountBox.Text = "Counting Floors"
            floorCountBox.Enabled = exportFloors

            ' The dictionaries de-duplicate names and sort them with the default string comparer,
            ' so export order is textual, for example "1", "10", "2".
            Dim floorNames As SortedDictionary(Of String, Boolean)
            Dim wallNames As SortedDictionary(Of String, Boolean)

            floorNames = New SortedDictionary(Of String, Boolean)
            wallNames = New SortedDictionary(Of String, Boolean)

            Dim ID As Integer
            Dim iName As String
            Dim atAngle As Boolean
            Dim isWall As Boolean
            Dim coplanar As Boolean

            Dim gpLedge As Boolean
            Dim ndPts As Integer
            Dim origin As Nullable(Of Point3D)

            For Each iName In areaNames
                ID = 0 ' reason: name does not have to be numeric, so there is no guarantee the conversion of the name will produce an integer before use in a warning
                Try
                    ID = Integer.Parse(iName)
                Catch ex As Exception
                End Try
                atAngle = False
                isWall = False
                gpLedge = False
                ndPts = 0
                ' origin receives the polygon's center of mass and is used as the location
                ' attached to every warning below.
                coplanar = IsCoplanar(model, iName, atAngle, isWall, gpLedge, ndPts, origin)
                ' The checks run in a fixed order: planarity, then property type (which may add
                ' its own warning), then vertical goes to walls, nearly vertical is warned about,
                ' and everything else, sloped areas included, goes to floors.
                If Not coplanar And (exportWalls Or exportFloors) Then
                    cEXRFile.AddExportWarning("Omitted Shell object because it is not planar", iName, origin, Nothing)
                ElseIf Not CanExportSAPAreaObjectType(model, iName, origin) Then
                    ' Nothing else to do
                ElseIf isWall Then
                    If exportWalls Then
                        wallNames(iName) = True
                    End If
                ElseIf gpLedge Then
                    If exportWalls Then
                        cEXRFile.AddExportWarning("Omitted Shell object because it is almost vertical, but not quite", iName, origin, Nothing)
                    End If
                ElseIf exportFloors Then
                    floorNames(iName) = True
                End If
            Next iName

            If (wallNames.Count = 0) And exportWalls Then
                wallCountBox.Text = "No Walls"
            End If
            If (floorNames.Count = 0) And exportFloors Then
                floorCountBox.Text = "No Floors"
            End If

            ' Each array is sized count + 1 with slot 0 set empty, so three floors give indices 0
            ' to 3.
            ReDim f.RevitFloors(0 To floorNames.Count), f.FloorAreaObjectNo(0 To floorNames.Count)
            f.RevitFloors(0) = Nothing
            f.FloorAreaObjectNo(0) = 0

            ReDim f.RevitWalls(0 To wallNames.Count), f.WallAreaObjectNo(0 To wallNames.Count)
            f.RevitWalls(0) = Nothing
            f.WallAreaObjectNo(0) = 0

            ' Export the Walls

            Dim i As Integer = 0
            For Each wallName As String In wallNames.Keys
                ' Walls are exported in the sorted key order of wallNames, one area object per
                ' call.
                cRvtWall.ExportSAPWallAreaObject(model, f, wallName)
                i += 1
                ' The progress text updates on the first item, every counterFrequency-th item and
                ' the last item; with a frequency of 10 and 25 walls, it shows 1, 10, 20 and 25.
                If i = 1 Or i Mod ImportForm.counterFrequency = 0 Or i = wallNames.Count Then
                    wallCountBox.Text = i.ToString + " Walls"
                    ' Refresh repaints the box immediately, because the loop runs without giving
                    ' the form a chance to paint.
                    wallCountBox.Refresh()
                End If
            Next

            ' re-size arrays to the number of walls actually added to the list
            If f.NumberRevitWalls + 1 < f.RevitWalls.Length Then

                ' When f.NumberRevitWalls is below the number of slots, the arrays shrink to that
                ' count plus slot 0 and keep their contents; for example, 5 listed walls with 3
                ' counted trim indices 0 to 5 down to 0 to 3.
                ReDim Preserve f.RevitWalls(0 To f.NumberRevitWalls)
                ReDim Preserve f.WallAreaObjectNo(0 To f.NumberRevitWalls)

            End If

            ' Export the Floors
            i = 0
            For Each floorName As String In floorNames.Keys
                cRvtFloor.ExportSAPFloorAreaObject(model, f, floorName)
                i += 1
                If i = 1 Or i Mod ImportForm.counterFrequency = 0 Or i = floorNames.Count Then
                    floorCountBox.Text = i.ToString + " Floors"
                    floorCountBox.Refresh()
                End If
            Next

            ' re-size arrays to the number of floors actually added to the list
            If f.NumberRevitFloors + 1 < f.RevitFloors.Length Then

                ' Shrinks the floor arrays the same way as the wall arrays, using
                ' f.NumberRevitFloors.
                ReDim Preserve f.RevitFloors(0 To f.NumberRevitFloors)
                ReDim Preserve f.FloorAreaObjectNo(0 To f.NumberRevitFloors)

            End If

        End If

    End Sub

    Public Shared Function IsCoplanar(ByVal model As SAP2000v16.cSapModel, ByVal Name As String, _
                                      ByRef horizontal As Boolean, ByRef vertical As Boolean, ByRef nearlyVertical As Boolean, _
                                      ByRef numberPoints As Integer, ByRef centerOfMass As Nullable(Of Point3D)) As Boolean

        ' The four ByRef outputs are reset when the corners cannot be read, so callers never see
        ' stale flags from a previous area.
        Dim pts() As Point3D = GetSAPPoints(model, Name)
        Dim pl As ZENLELIXPolygon

        If pts Is Nothing Then
            horizontal = False
            vertical = False
            nearlyVertical = False
            numberPoints = 0
            centerOfMass = Nothing
            Return False
        End If

        numberPoints = pts.Length
        ' The polygon is built only to get a center of mass; the planarity test uses the raw
        ' corner points.
        pl = New ZENLELIXPolygon(pts)
        centerOfMass = pl.CenterOfMass

        Return CoplanarPoints(pts, horizontal, vertical, nearlyVertical)

    End Function

    Public Shared Function CoplanarPoints(ByVal points() As Point3D, _
                                          ByRef horizontal As Boolean, ByRef vertical As Boolean, ByRef nearlyVertical As Boolean) As Boolean

        ' determine whether all of the points are coplanar

        If points Is Nothing Then
            Return False
        End If

        ' Three points always lie in one plane, so the result starts True only for exactly three
        ' points; for four or more it is replaced by the loop below.
        Dim result As Boolean = points.Count = 3

        Dim pln As ZENLELIXPlane
        ' The reference plane comes from the first three points, so the flags describe that plane
        ' and the remaining points are only tested against it.
        pln = New ZENLELIXPlane(points(0), points(1), points(2))

        horizontal = pln.IsHorizontal

        vertical = pln.IsVertical
        ' The nearly-vertical flag excludes planes that are exactly vertical, with 15 degrees
        ' passed as the threshold.
        nearlyVertical = Not vertical AndAlso pln.IsSomewhatVertical(15.0) 'Degrees

        If points.Count >= 4 Then
            Dim n As Integer
            For n = 3 To points.Count - 1
                ' The loop stops at the first point off the plane within mergeTolerance; a square
                ' whose fourth corner is raised beyond the tolerance returns False.
                result = pln.IsOn(points(n), PointCoordCompare.mergeTolerance)
                If Not result Then
                    Exit For
                End If
            Next n
        End If

        Return result

    End Function

    Public Shared Function GetLowestElevationVertexIndex(ByVal points As Point3D(), _
                                                         ByRef flatZBefore As Boolean, _
                                                         ByRef flatZBeforeThat As Boolean, _
                                                         ByRef flatZAfter As Boolean, _
                                                         ByRef flatZAfterThat As Boolean) As Integer

        ' Returns the index of the first point having the lowest elevation, assuming that we've already determined
        ' that the points are coplanar, and the plan is to be horizontal.

        If points Is Nothing OrElse points.Count <= 2 Then
            ' Fewer than three points return -1 and leave all four flags as the caller set them.
            Return -1
        End If

        Dim n As Integer = points.Count
        Dim lowestVertexIndex As Integer = 0
        Dim vertexIndex1 As Integer
        Dim vertexIndex2 As Integer
        Dim vertexIndex3 As Integer
        Dim vertexIndex4 As Integer
        Dim lowestElevation As Double = points.First.Z
        Dim elev1 As Double
        Dim elev2 As Double
        Dim elev3 As Double
        Dim elev4 As Double
        Dim i As Integer

        For i = 0 To n - 1
            ' A point replaces the current lowest only when it is lower by more than the
            ' tolerance, so ties keep the earliest index; for Z values 5, 2, 2, 7 the result is 1.
            If points(i).Z < lowestElevation - cLevelElevCompare.mergeTolerance Then
                lowestElevation = points(i).Z
                lowestVertexIndex = i
            End If
        Next i

        ' Look at the points before and after the lowestVertexIndex
        ' to see if they, too, are at the same elevation

        vertexIndex2 = If((lowestVertexIndex - 1) >= 0, (lowestVertexIndex - 1), (n + lowestVertexIndex - 1))
        elev2 = points(vertexIndex2).Z
        flatZBefore = Math.Abs(lowestElevation - elev2) <= cLevelElevCompare.mergeTolerance

        vertexIndex3 = If((vertexIndex2 - 1) >= 0, (vertexIndex2 - 1), (n + vertexIndex2 - 1))
        elev3 = points(vertexIndex3).Z
        ' This compares the two previous vertices with each other, not with the lowest elevation.
        flatZBeforeThat = Math.Abs(elev2 - elev3) <= cLevelElevCompare.mergeTolerance

        ' Mod wraps forward, so with lowest index 3 and n = 4 the next vertex is 0; for a triangle
        ' the before-that and after-that vertices coincide with the opposite neighbours.
        vertexIndex1 = (lowestVertexIndex + 1) Mod n
        elev1 = points(vertexIndex1).Z
        flatZAfter = Math.Abs(lowestElevation - elev1) <= cLevelElevCompare.mergeTolerance

        vertexIndex4 = (vertexIndex1 + 1) Mod n
        elev4 = points(vertexIndex4).Z
        flatZAfterThat = Math.Abs(elev1 - elev4) <= cLevelElevCompare.mergeTolerance

        Return lowestVertexIndex

    End Function

    Friend Shared Function IsAreaFlatBase(ByVal points As Point3D()) As Boolean

        If points Is Nothing OrElse points.Count <= 2 Then
            Return False
        End If

        Dim n As Integer = points.Count
        Dim lowestElevation As Double = 0.0
        Dim equalElev As Integer
        Dim i As Integer

        For i = 0 To n - 1

            If i = 0 Then
                lowestElevation = points(i).Z
            Else
                lowestElevation = Math.Min(points(i).Z, lowestElevation)
            End If

        Next i

        equalElev = 0
        For i = 0 To n - 1
            ' A vertex counts as lowest when it is strictly within the tolerance of the minimum,
            ' whereas GetLowestElevationVertexIndex accepts values equal to the tolerance.
            If Math.Abs(points(i).Z - lowestElevation) < cLevelElevCompare.mergeTolerance Then
                equalElev += 1
            End If
        Next i

        ' The result is True only when exactly two vertices are at the lowest elevation, and they
        ' need not be adjacent; Z values 0, 0, 3, 3 give True, and 0, 0, 0, 3 give False.
        Return (equalElev = 2)

    End Function

    Private Shared Function CanExportSAPAreaObjectType(ByVal model As SAP2000v16.cSapModel, ByVal name As String, ByVal pt As Nullable(Of Point3D)) As Boolean

        Dim propTyp As Integer
        Dim subTyp As Integer

        ' subTyp is filled only for shell and plane properties; for other types it keeps its
        ' default of 0.
        propTyp = GetShellPropertiesType(model, name, pt, subTyp)

        Select Case propTyp

            ' -1 comes back when GetShellPropertiesType could not read the property, in which case
            ' it has already warned.
            Case -1 'Not determined

                Return False

            Case SAP2000v16.eAreaPropType.Shell

                ' Only nonlinear layered shells are rejected; every other shell subtype is
                ' exported.
                If subTyp = SAP2000v16.eShellType.ShellNonlinearLayered Then
                    cEXRFile.AddExportWarning("Omitted Layered/NonLinear Area object", name, pt, Nothing)
                    Return False
                End If

                Return True

            Case SAP2000v16.eAreaPropType.Plane

                ' Only plane-strain properties are rejected; every other plane subtype is
                ' exported.
                If subTyp = SAP2000v16.ePlaneType.PlaneStrain Then
                    cEXRFile.AddExportWarning("Omittdd Plane-Strain Area object", name, pt, Nothing)
                    Return False
                End If

                Return True

            Case SAP2000v16.eAreaPropType.Asolid

                cEXRFile.AddExportWarning("Omitted ASolid Area object", name, pt, Nothing)
                Return False

            Case Else

                ' Any other property type is dropped without a warning.
                Return False

        End Select

    End Function

    Private Shared Function GetShellPropertiesType(ByVal model As SAP2000v16.cSapModel, ByVal Name As String, ByVal pt As Nullable(Of Point3D), ByRef subType As Integer) As Integer

        Dim thickness As Double
        Dim bendThickness As Double
        Dim color As Integer
        Dim materialAngle As Double
        Dim layered As Boolean
        Dim isPlan As Boolean
        Dim materialName As String
        Dim propertyName As String

        Dim propType As Integer
        Dim ret As Integer

        propertyName = ""
        materialName = ""

        ' Reads the name of the section property assigned to the area; the property type is looked
        ' up from that name next.
        ret = model.AreaObj.GetProperty(Name, propertyName)
        If ret <> 0 Then
            cEXRFile.AddExportWarning("Omitted Shell object with unknown properties", Name, pt, Nothing)
            Return -1
        End If

        propType = 0
        ret = model.PropArea.GetType(propertyName, propType)
        If ret <> 0 Then
            cEXRFile.AddExportWarning("Omitted Shell object with unknown property type", Name, pt, Nothing)
            Return -1
        End If

        Dim prg As String = ""
        Dim notes As String = ""

        Select Case propType
            Case SAP2000v16.eAreaPropType.Shell

                ' Only subType is passed back to the caller; the material, thickness and other
                ' outputs are read and then discarded.
                ret = model.PropArea.GetShell_1(propertyName, subType, layered, materialName, materialAngle, _
                                                thickness, bendThickness, color, prg, notes)
                If ret <> 0 Then
                    cEXRFile.AddExportWarning("Omitted Shell object with unknown shell properties", Name, pt, Nothing)
                    Return -1
                End If

            Case SAP2000v16.eAreaPropType.Plane

                ret = model.PropArea.GetPlane(propertyName, subType, materialName, materialAngle, _
                                              thickness, isPlan, color, prg, notes)
                If ret <> 0 Then
                    cEXRFile.AddExportWarning("Omitted Shell object with unknown plane properties", Name, pt, Nothing)
                    Return -1
                End If

            Case SAP2000v16.eAreaPropType.Asolid

                ' Do nothing

            Case Else

                ' Unsupported propType:

                If ret <> 0 Then
                    cEXRFile.AddExportWarning("Omitted Shell object with property type " & propType.ToString, propertyName, Nothing, Nothing)
                    Return -1
                End If

        End Select

        ' Given properties, can export it

        Return propType

    End Function

    Public Shared Function GetSAPSectionAndMaterialNames(ByVal model As SAP2000v16.cSapModel, ByVal name As String, _
                                                         ByRef propName As String, ByRef matName As String, _
                                                         ByRef thickness As Double) As Boolean

        Dim bendThickness As Double
        Dim color As Integer
        Dim materialAngle As Double
        Dim layered As Boolean
        Dim isPlan As Boolean

        Dim propType As Integer
        Dim subType As Integer
        Dim ret As Integer

        ' propName is ByRef and is filled here, so the caller receives the raw name even if a
        ' later step fails.
        ret = model.AreaObj.GetProperty(name, propName)
        If ret <> 0 Then
            cEXRFile.AddExportWarning("Unable to get Shell object properties name", name, Nothing, Nothing)
            Return False
        End If

        propType = 0
        ret = model.PropArea.GetType(propName, propType)
        If ret <> 0 Then
            cEXRFile.AddExportWarning("Unable to get Shell object property type", name, Nothing, Nothing)
            Return False
        ElseIf String.Compare(propName, "None", True) = 0 Then
            matName = "None"
            Return True
        ElseIf (propType <> eAreaPropType.Shell) And _
               (propType <> eAreaPropType.Plane) Then
            ' Types other than shell and plane fail without a warning.
            Return False
        End If

        Dim prg As String = ""
        Dim notes As String = ""

        If propType = SAP2000v16.eAreaPropType.Shell Then
            ' This call fills matName and thickness for the caller.
            ret = model.PropArea.GetShell_1(propName, subType, layered, matName, materialAngle, _
                                            thickness, bendThickness, color, prg, notes)
            If ret <> 0 Then
                cEXRFile.AddExportWarning("Unable to get Shell object shell properties", name, Nothing, Nothing)
                Return False
            End If
        ElseIf propType = SAP2000v16.eAreaPropType.Plane Then
            ret = model.PropArea.GetPlane(propName, subType, matName, materialAngle, _
                                          thickness, isPlan, color, prg, notes)
            If ret <> 0 Then
                cEXRFile.AddExportWarning("Unable to get Shell object plane properties", name, Nothing, Nothing)
                Return False
            End If
        End If

        propName = Trim(propName)
        matName = Trim(matName)
        ' Both names are trimmed, and success requires a material name that is not empty after
        ' trimming.
        Return Not String.IsNullOrEmpty(matName)

    End Function

    Public Shared Function SetLoadMagnitude(ByVal v As Double, ByVal sapdir As Integer, _
        ByVal points() As Point3D, ByRef p As Vector3D) As Boolean

        Dim axis2 As Vector3D
        Dim axis1 As Vector3D
        Dim normaxis As Vector3D
        Dim xaxis As New Vector3D(1.0#, 0.0#, 0.0#)
        Dim yaxis As New Vector3D(0.0#, 1.0#, 0.0#)
        Dim zaxis As New Vector3D(0.0#, 0.0#, 1.0#)
        Dim dotprod As Double

        ' Using the input direction in SAP2000, compute the axis vector for assigning the load

        Dim plyg As New ZENLELIXPolygon(points)

        axis1 = plyg.Axis1
        ' axis2 is the cross product of the polygon normal and axis1, which gives a third
        ' direction perpendicular to both.
        axis2 = Vector3D.CrossProduct(plyg.mNormalAxis, axis1)
        normaxis = plyg.mNormalAxis

        Select Case sapdir
            ' Codes -2 and -1 push along the negative or positive normal; code 3 gives the same
            ' result as -1.
            Case -2
                p = -v * normaxis
            Case -1
                p = v * normaxis
            Case 1
                p = v * axis1
            Case 2
                p = v * axis2
            Case 3
                p = v * normaxis
            Case 4
                ' Codes 4 to 6 apply the full magnitude along the global X, Y or Z axis.
                p = v * xaxis
            Case 5
                p = v * yaxis
            Case 6
                p = v * zaxis
            Case 7
                ' Codes 7 to 9 scale the global axis by the normal's component along it; for v =
                ' 10 and a normal with Z component 0.5, code 9 gives (0, 0, 5).
                dotprod = Vector3D.DotProduct(xaxis, normaxis)
                p = dotprod * v * xaxis
            Case 8
                dotprod = Vector3D.DotProduct(yaxis, normaxis)
                p = dotprod * v * yaxis
            Case 9
                dotprod = Vector3D.DotProduct(zaxis, normaxis)
                p = dotprod * v * zaxis
            Case 10
                ' Code 10 is a full-magnitude load straight down the global Z axis.
                p = -v * zaxis
            Case 11
                dotprod = Vector3D.DotProduct(zaxis, normaxis)
                ' Code 11 is the downward counterpart of code 9, for example (0, 0, -5) for the
                ' same normal.
                p = -dotprod * v * zaxis
            Case Else
                ' An unknown code leaves p unchanged and returns False.
                Return False
        End Select

        Return True
    End Function

End Class
