Imports System.Windows.Media.Media3D
Imports SAP2000v16

''' <summary>
''' Coordinate arrays x, y, z and the areas array are addressed from 1, and slot 0 is unused.
''' Position 1 holds the lowest vertex.
''' </summary>
Friend Structure cRvtWall
    '******************************************************************************
    '**   TYPE DECLARATIONS
    '******************************************************************************
    '- The GUIDS
    Public GUIDS As StrGUIDS
    '- The ID of the object
    Public ID As Integer
    '- The name of the object
    Public name As String
    '- Total number of points
    Public numberPoints As Integer
    '- Array of x coordinates
    Public x() As Double
    '- Array of y coordinates
    Public y() As Double
    '- Array of z coordinates
    Public z() As Double
    '- The thickness of the wall
    Public thickness As Double
    '- The section of the wall
    Public section As cRvtSection
    '- The number of areas in the wall object
    Public numberAreas As Integer
    '- The areas in the wall object
    Public areas() As rvtPlaneArea
    '- Whether it is classified as footing
    Public isFooting As Boolean
    '- The SAP-specific structural Material number, if applicable
    Public matNo As Integer
    '- Determines if the element is opening
    Public IsOpening As Byte

    '******************************************************************************
    '**   STATIC SHARED METHODS
    '******************************************************************************
    '- Exports area object as wall
    Public Shared Sub ExportSAPWallAreaObject(ByVal model As cSapModel, ByVal f As cEXRFile, ByVal Name As String)
        ' Every rejection adds an export warning and exits before the wall is appended, so f
        ' is changed only when all checks pass.
        Dim rvtAreaObj As cRvtWall

        Try
            '- Gets the polygon and check it
            Dim vertices() As Point3D = cSxRArea.GetSAPPoints(model, Name)
            ' A polygon needs at least three vertices. Nothing or fewer points are skipped
            ' with a warning instead of throwing.
            If vertices Is Nothing OrElse vertices.Length < 3 Then
                cEXRFile.AddExportWarning("Unable to get Shell object point names", Name, Nothing, Nothing)
                Exit Try
            End If
            ' Here the polygon only supplies the center of mass used as the location in the
            ' warnings.
            Dim PoArea As New ZENLELIXPolygon(vertices)

            '- Gets the GUID from the area object
            Dim g As New Guid
            Dim sapGuid As String = ""
            Dim ret As Integer = model.AreaObj.GetGUID(Name, sapGuid)
            If Len(sapGuid) = 0 Then
                g = Guid.NewGuid()
                sapGuid = g.ToString()
                ret = model.AreaObj.SetGUID(Name, sapGuid)
                If ret <> 0 Then
                    cEXRFile.AddExportWarning("Unable to set Shell object GUID", Name, PoArea.CenterOfMass, Nothing)
                End If
            End If

            '- Checks if points need splitting
            Dim lowestElevVertexIndex As Integer
            Dim bIsBaseSloping, bIsBaseEdgeSloping, bIsBasePointSloping, bIsBasePointEdgeSloping As Boolean

            ' The four flags are returned by reference. They decide below whether the shell is
            ' omitted and whether Init walks the vertices backwards.
            lowestElevVertexIndex = cSxRArea.GetLowestElevationVertexIndex(vertices, _
                bIsBaseSloping, bIsBaseEdgeSloping, bIsBasePointSloping, bIsBasePointEdgeSloping)

            ' Point sloping is accepted only without edge sloping. Reversal applies only when
            ' the base slopes without edge sloping.
            Dim bPointSlopingValid As Boolean = bIsBasePointSloping And Not bIsBasePointEdgeSloping
            Dim bReversePoints As Boolean = bIsBaseSloping And Not bIsBaseEdgeSloping

            ' Both kinds of sloping at once are always rejected. A single kind is kept only
            ' when its matching flag above is valid.
            If bIsBaseSloping And bIsBasePointSloping Then
                cEXRFile.AddExportWarning("Omitted Shell object with three vertices at base", Name, PoArea.CenterOfMass, Nothing)
                Exit Try
            ElseIf bIsBaseSloping Or bIsBasePointSloping Then
                If Not (bPointSlopingValid Or bReversePoints) Then
                    cEXRFile.AddExportWarning("Omitted Shell object with three vertices at base", Name, PoArea.CenterOfMass, Nothing)
                    Exit Try
                End If
            Else
                ' With a level base the vertices keep their stored order.
                bReversePoints = False
            End If

            ' A base that is not flat is omitted whatever the flags above say.
            If Not cSxRArea.IsAreaFlatBase(vertices) Then
                cEXRFile.AddExportWarning("Omitted Shell object with sloping base", Name, PoArea.CenterOfMass, Nothing)
                Exit Try
            End If

            '- Registers the level of top points
            For i As Integer = 0 To vertices.Count - 1
                ' Runs after the rejection checks, so omitted shells register no levels.
                vertices(i).Z = cRvtLevel.RegisterLevel(vertices(i).Z)
            Next

            '- Registers the property name in the number list
            Dim propName As String = ""
            Dim materialName As String = ""
            Dim thicknessFromSAP As Double = 0.0

            ' A False result exits without adding a warning of its own here.
            If Not cSxRArea.GetSAPSectionAndMaterialNames(model, Name, propName, materialName, thicknessFromSAP) Then
                Exit Try
            End If

            ' The comparison ignores case, so "none" and "NONE" are omitted as well.
            If String.Compare(propName, "None", True) = 0 Then
                cEXRFile.AddExportWarning("Omitted Shell object with None properties", Name, PoArea.CenterOfMass, Nothing)
                Exit Try
            End If

            Dim mType As eMatType = eMatType.NoDesign
            Dim matNo As Integer = cRvtMaterial.ProvideNo(model, materialName, f, mType)
            If matNo = -1 Then
                cEXRFile.AddExportWarning("Omitted Shell object with undefined material", Name, PoArea.CenterOfMass, Nothing)
                Exit Try
            End If

            '- Registers wall area object into the SAP2000 file
            rvtAreaObj = New cRvtWall

            ' Init receives the level-adjusted Z values and the reversal decision computed
            ' above.
            rvtAreaObj.Init(Name, sapGuid, vertices, lowestElevVertexIndex, _
                bReversePoints, propName, thicknessFromSAP, matNo)

            '- Increments counter
            f.NumberRevitWalls += 1

            '- Assigns to array
            f.RevitWalls(f.NumberRevitWalls) = rvtAreaObj
            ' The counter is incremented before storing, so both arrays are filled from index
            ' 1 and each wall maps to its own index.
            f.WallAreaObjectNo(f.NumberRevitWalls) = f.NumberRevitWalls
        Catch ex As Exception
            ' Any exception becomes an export warning and does not propagate out of this
            ' method.
            cEXRFile.AddExportWarning("Unable to export Shell object due to " & ex.Message, Name, Nothing, Nothing)
        End Try
    End Sub

    '******************************************************************************
    '**   INITIALIZATION SUBROUTINES
    '******************************************************************************
    '- Initializes the wall object from area object
    Public Sub Init(ByVal n As String, ByVal g As String, ByVal vertices() As Point3D, _
            ByVal lowerElevVertexIndex As Integer, ByVal reversePoints As Boolean, _
            ByVal propName As String, ByVal th As Double, ByVal mn As Integer)

        '- Sanity check
        If mn = -1 Then Exit Sub

        '- The name of the object
        name = n
        GUIDS.ETABSGUID = g
        ID = -1
        '- The coordinates - index 0 is unused because the array is addressed from 1 to NumberPoints
        numberPoints = vertices.Length
        ReDim x(0 To numberPoints)
        x(0) = 0.0
        ReDim y(0 To numberPoints)
        y(0) = 0.0
        ReDim z(0 To numberPoints)
        z(0) = 0.0

        '- Fills the coordinates starting at the lowest vertex
        Dim vLow As Integer = lowerElevVertexIndex
        ' Example with 4 vertices and lowest index 2: the forward order is 2,3,0,1 and the
        ' reversed order is 2,1,0,3.
        For i As Integer = 0 To numberPoints - 1
            Dim vectCoordIndex As Integer = 0
            If reversePoints Then
                vectCoordIndex = lowerElevVertexIndex - i
                ' Adding numberPoints once is enough while the lowest index lies in
                ' 0..numberPoints-1, because i never exceeds numberPoints - 1.
                If vectCoordIndex < 0 Then vectCoordIndex += numberPoints
            Else
                vectCoordIndex = lowerElevVertexIndex + i
                ' Mod wraps indices past the last vertex back to 0.
                vectCoordIndex = vectCoordIndex Mod numberPoints
            End If
            x(i + 1) = vertices(vectCoordIndex).X
            y(i + 1) = vertices(vectCoordIndex).Y
            z(i + 1) = vertices(vectCoordIndex).Z
        Next

        '- Gets thickness
        thickness = th

        '- Sets the section name
        section = New cRvtSection
        section.name = propName
        ' The (1) bound creates two slots, so parameters(1) works with 1-based addressing and
        ' slot 0 stays default.
        section.parameters = New cRvtParameter(1) {}
        section.parameters(1).SValue = propName

        '- Gets the number of area objects: the outline, its curves from the lowest corner on
        numberAreas = 1
        areas = {New rvtPlaneArea, New rvtPlaneArea(x, y, z)}

        '- Gets the SAP-specific structural Material number
        matNo = mn
    End Sub

    '******************************************************************************
    '**   IMPORT FROM SAP SUBROUTINE
    '******************************************************************************
    '- Subroutine to import wall to the SAP2000 model
    Public Sub ImportInSAP(ByVal model As cSapModel, ByVal importOpenings As Boolean)
        ' All exceptions become warnings. A perimeter count other than four returns at once,
        ' and the remaining areas are not imported.
        Try
            '- Sanity check
            If areas.Length < 2 Then
                ' areas is addressed from 1, so a length below 2 leaves no usable area.
                cEXRFile.AddWarning("Unable to import Wall object with less than one area", ID, Nothing, Nothing, Nothing)
                Exit Try
            End If

            '- Assign name, dimensions and thickness
            Dim mName As String = If(matNo > 0, cRvtMaterial.materialNames(matNo), "")
            ' A first layer material found in the lookup overrides the material taken from
            ' matNo.
            If section.layerMaterialID IsNot Nothing AndAlso section.layerMaterialID.Count >= 1 Then
                Dim lmId As Integer = section.layerMaterialID(1)
                If cRvtMaterial.materialIDsAndNames.ContainsKey(lmId) Then
                    mName = cRvtMaterial.materialIDsAndNames(lmId)
                End If
            End If
            ' The material is checked first, so a wall missing both material and thickness
            ' reports only the material warning.
            If String.IsNullOrEmpty(mName) Then
                cEXRFile.AddWarning("Wall object imported with None properties in SAP2000 due to undefined Revit material", ID, Nothing, Nothing, Nothing)
                mName = "None"
            ElseIf thickness = 0 Then
                cEXRFile.AddWarning("Wall object imported with None properties in SAP2000 due to undefined thickness", ID, Nothing, Nothing, Nothing)
                mName = "None"
            End If

            ' No section is created for None; the name None is passed on as the property.
            Dim propName As String = If(mName = "None", "None", _
                cRvtSection.ImportWallSection(model, thickness, section.name, mName, ID))

            '- Imports element into SAP2000
            Dim numberSAPObjects As Integer = If(importOpenings, numberAreas, 1)
            ' Area 1 is the wall itself. Areas 2..numberAreas are openings, imported only with
            ' importOpenings, and they get the None property and an empty name.
            For j As Integer = 1 To numberSAPObjects
                '- Assign name, property, story, number of perimeters
                Dim topo As String = If(j = 1, "wall", "wall opening")
                Dim sectionName As String = If(j = 1, propName, "None")
                Dim objName As String = If(j = 1, name, "")
                Dim NPeri As Integer = areas(j).NumberCurves
                ' Curves 1 to 4 are read as bottom, right, top and left, so only four-sided
                ' perimeters are handled.
                If NPeri <> 4 Then
                    cEXRFile.AddWarning(String.Format("Unable to import {0} with {1} perimeters curve{2} in SAP2000", _
                        topo, NPeri, cSxRUtil.PluralSuffix(NPeri)), ID, Nothing, Nothing, Nothing)
                    Return
                End If

                '- Assign curves from area
                Dim botCurvePts As List(Of Point3D) = areas(j).GetCurveAt(1)
                Dim rghtCurvePts As List(Of Point3D) = areas(j).GetCurveAt(2)
                Dim topCurvePts As List(Of Point3D) = areas(j).GetCurveAt(3)
                Dim leftCurvePts As List(Of Point3D) = areas(j).GetCurveAt(4)
                If botCurvePts.Count < 2 Or rghtCurvePts.Count < 2 _
                    Or topCurvePts.Count < 2 Or leftCurvePts.Count < 2 Then
                    cEXRFile.AddWarning("Unable to import " & topo & _
                        " with one single-point perimeter curve in SAP2000", ID, Nothing, Nothing, Nothing)
                    Continue For
                End If

                '- Splits into several areas in the case of due x and y slope
                Dim vect1 As Vector3D = botCurvePts.Last - botCurvePts.First
                Dim vect2 As Vector3D = rghtCurvePts.Last - rghtCurvePts.First
                Dim vect3 As Vector3D = topCurvePts.Last - topCurvePts.First
                Dim vect4 As Vector3D = leftCurvePts.Last - leftCurvePts.First

                ' Only the chord from the first to the last point is tested. With tolerance
                ' sqrt(2)/2, which is sin 45 degrees, a chord is horizontal when its slope is
                ' under 45 degrees. Bottom and top are tried before right and left.
                If Vector3DCompare.IsHorizontal(vect1, Math.Sqrt(2) / 2) AndAlso _
                    Vector3DCompare.IsHorizontal(vect3, Math.Sqrt(2) / 2) Then
                    ' Each bottom point pairs with one top point, so equal counts are needed
                    ' to build the quadrilaterals.
                    If botCurvePts.Count = topCurvePts.Count Then
                        ImportTessalatedWallAreasInSAP(model, objName, sectionName, _
                            botCurvePts, topCurvePts)
                    Else
                        cEXRFile.AddWarning("Unable to import " & topo & _
                            " with mismatched top and bottom perimeter curve in SAP2000", ID, Nothing, Nothing, Nothing)
                    End If
                ElseIf Vector3DCompare.IsHorizontal(vect2, Math.Sqrt(2) / 2) AndAlso _
                    Vector3DCompare.IsHorizontal(vect4, Math.Sqrt(2) / 2) Then
                    If rghtCurvePts.Count = leftCurvePts.Count Then
                        ImportTessalatedWallAreasInSAP(model, objName, sectionName, _
                            rghtCurvePts, leftCurvePts)
                    Else
                        cEXRFile.AddWarning("Unable to import Wall with mismatched top and bottom perimeter curve in SAP2000", ID, Nothing, Nothing, Nothing)
                    End If
                Else
                    cEXRFile.AddWarning("Unable to import " & topo & _
                        " with no horizontal perimeter curve in SAP2000", ID, Nothing, Nothing, Nothing)
                End If
            Next j
        Catch ex As Exception
            cEXRFile.AddWarning("Unable to import Wall object into SAP2000 due to " & ex.Message, ID, Nothing, Nothing, Nothing)
        End Try
    End Sub

    '- Creates the areas between two curves
    Private Sub ImportTessalatedWallAreasInSAP(ByVal model As cSapModel, ByVal nm As String, _
        ByVal propName As String, ByVal botCurve As List(Of Point3D), _
        ByVal topCurve As List(Of Point3D))
        '- Identifies order of points
        Dim bSameOrientation As Boolean
        ' The two curves may run in opposite directions. The dot product of their chords
        ' decides whether the top points are walked forward or backward.
        Dim VectorE As Vector3D = botCurve.Last - botCurve.First
        Dim VectorB As Vector3D = topCurve.Last - topCurve.First
        bSameOrientation = Vector3D.DotProduct(VectorE, VectorB) > 0

        '- Tessellate segements
        Dim NSplit As Integer = botCurve.Count
        ' Fewer than two points give no segment, and unequal counts cannot be paired.
        If NSplit < 2 Or topCurve.Count <> NSplit Then Exit Sub

        For j As Integer = 0 To botCurve.Count - 2
            '- Identifies indexes on curves to triangulate
            Dim indexBot As Integer = If(bSameOrientation, j, NSplit - 1 - j)
            Dim indexTop As Integer = If(bSameOrientation, (indexBot + 1), (indexBot - 1))

            ' Corners run forward along the bottom and back along the top, so the
            ' quadrilateral's edges do not cross.
            Dim Pt0 As Point3D = botCurve(j)
            Dim Pt1 As Point3D = botCurve(j + 1)
            Dim Pt2 As Point3D = topCurve(indexTop)
            Dim Pt3 As Point3D = topCurve(indexBot)

            '- Identifies area name
            Dim SAPName As String = If(NSplit = 2 Or String.IsNullOrEmpty(nm), nm, nm & "-" & _
                (j + 1).ToString)

            '- Creates actual area
            Dim x() As Double = {Pt0.X, Pt1.X, Pt2.X, Pt3.X}
            Dim y1() As Double = {Pt0.Y, Pt1.Y, Pt2.Y, Pt3.Y}
            Dim z1() As Double = {Pt0.Z, Pt1.Z, Pt2.Z, Pt3.Z}
            ' A single segment (NSplit = 2) or an empty name keeps the name as given;
            ' otherwise the pieces are named nm-1, nm-2 and so on. Inside this loop the local
            ' x hides the coordinate field x.
            cSxRArea.ImportInSAP(model, SAPName, ID, GUIDS.RevitGUID, propName, x, y1, z1, 0.0)
        Next
    End Sub

    '******************************************************************************
    '**   CALCULATION PROPERTIES
    '******************************************************************************
    '- Returns the coordinates as an array for the Quadrilateral constructor
    Private ReadOnly Property QuadrilateralXCoords() As Double()
        Get
            ' Needs at least four stored points. Positions 1..4 are copied to a 0-based array,
            ' and any later vertex is left out.
            Dim vect(3) As Double

            vect(0) = x(1)
            vect(1) = x(2)
            vect(2) = x(3)
            vect(3) = x(4)

            QuadrilateralXCoords = vect
        End Get
    End Property
    '- Returns the coordinates as an array for the Quadrilateral constructor
    Private ReadOnly Property QuadrilateralYCoords() As Double()
        Get
            Dim vect(3) As Double

            vect(0) = y(1)
            vect(1) = y(2)
            vect(2) = y(3)
            vect(3) = y(4)

            QuadrilateralYCoords = vect
        End Get
    End Property
    '- Returns the coordinates as an array for the Quadrilateral constructor
    Public ReadOnly Property QuadrilateralZCoords() As Double()
        Get
            Dim vect(3) As Double

            vect(0) = z(1)
            vect(1) = z(2)
            vect(2) = z(3)
            vect(3) = z(4)

            QuadrilateralZCoords = vect
        End Get
    End Property

End Structure
