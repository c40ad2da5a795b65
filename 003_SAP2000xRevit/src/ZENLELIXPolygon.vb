Imports System.Windows.Media.Media3D

''' <summary>
''' mPoints are read as local plane coordinates. Area and CenterOfMass use only their X and Y
''' and map back to global space with mXAxis, mYAxis, and mElevation along mNormalAxis.
''' </summary>
Friend Structure ZENLELIXPolygon
    'Indicates if the polygon is empty.
    Private mEmpty As Boolean

    ''' <summary>
    ''' Normal axis
    ''' </summary>
    ''' <remarks>Calculated by the plane algorithm and affecting the area of the polygon</remarks>
    Public mNormalAxis As Vector3D

    ''' <summary>
    ''' Relative elevation to the global coordinate system
    ''' </summary>
    Private mElevation As Double

    ''' <summary>
    ''' X axis of the local coordinate system
    ''' </summary>
    ''' <remarks>This is the reference direction in the polygon's local axes</remarks>
    Private mXAxis As Vector3D

    ''' <summary>
    ''' Y axis of the local coordinate system
    ''' </summary>
    ''' <remarks>This is perpendicular to the X axis</remarks>
    Private mYAxis As Vector3D

    ''' <summary>
    ''' Array of the points of the Polygon
    ''' </summary>
    Private mPoints() As Point3D

    ''' <summary>
    ''' The normal follows the order of the points (counterclockwise seen from its tip); local X
    ''' runs along the first edge.
    ''' </summary>
    Sub New(ByVal points() As Point3D)
        mEmpty = points Is Nothing OrElse points.Length < 3
        If mEmpty Then Return
        '- Newell's normal: the sum of the edge cross products
        Dim n As New Vector3D(0, 0, 0)
        For i As Integer = 0 To points.Length - 1
            Dim p As Point3D = points(i)
            Dim q As Point3D = points((i + 1) Mod points.Length)
            n += New Vector3D((p.Y - q.Y) * (p.Z + q.Z), (p.Z - q.Z) * (p.X + q.X), (p.X - q.X) * (p.Y + q.Y))
        Next
        n.Normalize()
        mNormalAxis = n
        Dim edge As Vector3D = points(1) - points(0)
        mXAxis = edge - Vector3D.DotProduct(edge, n) * n
        mXAxis.Normalize()
        mYAxis = Vector3D.CrossProduct(n, mXAxis)
        Dim origin As New Point3D(0, 0, 0)
        mElevation = Vector3D.DotProduct(points(0) - origin, n)
        ReDim mPoints(points.Length - 1)
        For i As Integer = 0 To points.Length - 1
            Dim v As Vector3D = points(i) - origin
            mPoints(i) = New Point3D(Vector3D.DotProduct(v, mXAxis), Vector3D.DotProduct(v, mYAxis), 0)
        Next
    End Sub
    ''' <summary>
    ''' Area of the triangle defined by two points and the global origin
    ''' </summary>
    ''' <param name="pt1">The first point</param>
    ''' <param name="pt2">The second point</param>
    ''' <returns>The area of the triangle</returns>
    ''' <remarks></remarks>
    Private Shared Function AreaOriginBasedTriangle(ByVal pt1 As Point3D, _
        ByVal pt2 As Point3D) As Double
        ' This is half the 2D cross product: the signed area of the triangle origin, pt1, pt2.
        ' It is positive when pt1 to pt2 turns counterclockwise around the origin.
        Return 0.5 * (pt1.X * pt2.Y - pt2.X * pt1.Y)
    End Function
    ''' <summary>
    ''' Center of mass of the triangle defined by two points and the global origin
    ''' </summary>
    ''' <param name="pt1">The first point</param>
    ''' <param name="pt2">The second point</param>
    ''' <returns>The center of mass</returns>
    ''' <remarks></remarks>
    Private Shared Function CenterOfMassOriginBasedTriangle(ByVal pt1 As Point3D, _
        ByVal pt2 As Point3D) As Point3D
        ' The centroid of origin, pt1 and pt2 is their sum divided by 3, and the origin adds
        ' nothing to that sum.
        Return New Point3D((pt1.X + pt2.X) / 3, (pt1.Y + pt2.Y) / 3, 0)
    End Function
    ''' <summary>
    ''' The signed area of the Polygon
    ''' </summary>
    ''' <value></value>
    ''' <returns>the area of the polygon</returns>
    ''' <remarks>This area is positive when the normal axis is pointing to the reader</remarks>
    Public ReadOnly Property Area() As Double
        Get
            If mEmpty Then Return 0

            Dim sumArea As Double = 0.0

            ' Shoelace sum over the edges, with the last point wrapping back to the first.
            ' Example: the square (0,0),(1,0),(1,1),(0,1) gives 0 + 0.5 + 0.5 + 0 = 1.
            For i As Integer = 0 To mPoints.Count - 1
                Dim j As Integer = (i + 1) Mod mPoints.Count
                sumArea += AreaOriginBasedTriangle(mPoints(i), mPoints(j))
            Next

            Return sumArea
        End Get
    End Property
    ''' <summary>
    ''' Returns the center of mass as a point
    ''' </summary>
    ''' <value></value>
    ''' <returns>The coordinates of the point</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CenterOfMass() As Point3D?
        Get
            If mEmpty Then Return Nothing

            ' Doubles do not throw on division, so a zero area yields NaN or infinity below
            ' instead of reaching the catch.
            Dim totalArea As Double = Area
            Dim globalPoint As Point3D
            Try
                '- Sets values
                Dim localOrdX As Double = 0.0
                Dim localOrdY As Double = 0.0

                For i As Integer = 0 To mPoints.Count - 1
                    Dim j As Integer = (i + 1) Mod mPoints.Count
                    Dim com As Point3D = CenterOfMassOriginBasedTriangle(mPoints(i), mPoints(j))
                    Dim a As Double = AreaOriginBasedTriangle(mPoints(i), mPoints(j))
                    ' Area-weighted mean of the fan centroids. Signed areas make the parts of
                    ' triangles outside the polygon cancel.
                    localOrdX += a * com.X / totalArea
                    localOrdY += a * com.Y / totalArea
                Next

                ' Maps local coordinates to global: X along mXAxis, Y along mYAxis, and
                ' mElevation along the normal.
                Dim x As Double = localOrdX * mXAxis.X + localOrdY * mYAxis.X _
                    + mElevation * mNormalAxis.X
                Dim y As Double = localOrdX * mXAxis.Y + localOrdY * mYAxis.Y _
                    + mElevation * mNormalAxis.Y
                Dim z As Double = localOrdX * mXAxis.Z + localOrdY * mYAxis.Z _
                    + mElevation * mNormalAxis.Z
                globalPoint = New Point3D(x, y, z)

                '- Outputs the result
                CenterOfMass = globalPoint
            Catch ex As Exception
                ' On failure the global origin is returned. Nothing is returned only for an
                ' empty polygon.
                globalPoint = New Point3D(0.0, 0.0, 0.0)
                CenterOfMass = globalPoint
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Returns the Axis1 calculated from the normal axis, ensuring that it points
    ''' horizontally with the perpendicular axis pointing upwards
    ''' </summary>
    ''' <value></value>
    ''' <returns>A vector</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Axis1() As Vector3D
        Get
            '- Quick outs
            If mEmpty Then Return New Vector3D(0, 0, 0)

            ' A vertical normal means a horizontal polygon, and global Y crossed with the
            ' normal is horizontal. Example: normal (0,0,1) gives (1,0,0).
            If Vector3DCompare.IsVertical(mNormalAxis, PointCoordCompare.sapVerticalityTolerance) Then
                Return Vector3D.CrossProduct(Vector3DCompare.YAxis, mNormalAxis)
            End If

            '- Gets Axis one
            Dim rightOneAxis1 As Vector3D = Vector3D.CrossProduct(mNormalAxis, _
                Vector3DCompare.ZAxis)
            ' Normal cross global Z is horizontal and perpendicular to the normal.
            rightOneAxis1.Normalize()
            Dim otherAxis1 As Vector3D = Vector3D.CrossProduct(mNormalAxis, _
                rightOneAxis1)
            ' The sign is chosen so that normal cross Axis1 points upward.
            If otherAxis1.Z > 0 Then Return rightOneAxis1
            Return -rightOneAxis1
        End Get
    End Property
End Structure
