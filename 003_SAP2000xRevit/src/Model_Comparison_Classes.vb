Imports System.Windows.Media.Media3D

Class WarningObject

    'These values represent an issue in comparing a Revit object / concept to SAP object
    'where it is important to identify both the ID of the element in Revit, and a
    'corresponding name or point in SAP. All cases use ID - the others are combination.
    'So we always have one.

    Public revitID As Integer 'e.g. ID of wall (Wall.Id.IntegerValue)
    Public sapName As String 'e.g. frame object ("Frame    1234")
    ''' <summary>
    ''' Nullable, so an absent point is distinct from the origin.
    ''' </summary>
    Private point1, point2 As Windows.Media.Media3D.Point3D? 'reference and end coordinates

    'Convert all coordinates into output units for writing
    Private Shared Function ToUserUnits(z As Double) As Double
        ' Inputs are taken as feet; metric output multiplies by 0.3048, so 10.0 prints as 3.05.
        If cRvtSection.writeMetric Then Return z * 0.3048
        Return z
    End Function

    'Output coordinates with units
    Public Shared Function LineCoordsString(pt1 As Point3D, pt2 As Point3D, padded As Boolean) As String
        If padded Then Return String.Format(" between points {0,8:F2} {1,8:F2} {2,8:F2} and {3,8:F2} {4,8:F2} {5,8:F2}", ToUserUnits(pt1.X), ToUserUnits(pt1.Y), ToUserUnits(pt1.Z), ToUserUnits(pt2.X), ToUserUnits(pt2.Y), ToUserUnits(pt2.Z))
        Return String.Format(" between points {0:F2} {1:F2} {2:F2} and {3:F2} {4:F2} {5:F2}", ToUserUnits(pt1.X), ToUserUnits(pt1.Y), ToUserUnits(pt1.Z), ToUserUnits(pt2.X), ToUserUnits(pt2.Y), ToUserUnits(pt2.Z))
    End Function

    Public Shared Function PointCoordsString(pt As Point3D, padded As Boolean) As String
        If padded Then Return String.Format(" at point {0,8:F2} {1,8:F2} {2,8:F2}", ToUserUnits(pt.X), ToUserUnits(pt.Y), ToUserUnits(pt.Z))
        Return String.Format(" at point {0:F2} {1:F2} {2:F2}", ToUserUnits(pt.X), ToUserUnits(pt.Y), ToUserUnits(pt.Z))
    End Function

    'Null values for unused parameters
    Public Sub New(Optional i As Integer = -1, _
                   Optional s As String = Nothing, _
                   Optional pt1 As Point3D? = Nothing, _
                   Optional pt2 As Point3D? = Nothing)
        revitID = i
        ' An empty name is left as Nothing so both strings omit it.
        If Not String.IsNullOrEmpty(s) Then sapName = s
        If pt1.HasValue Then point1 = pt1.Value
        If pt2.HasValue Then point2 = pt2.Value
    End Sub

    'Standard comparison string
    Public Function ToIDString(padded As Boolean) As String
        ' Right-aligning to width 8 makes text order match numeric order for non-negative IDs of
        ' up to 8 digits; the default -1 does not sort that way.
        Dim s = If(padded, String.Format("{0,8:D}", revitID), revitID.ToString) 'use padding for sorting
        'sap name, point1, point2 information controls format of string
        If Not String.IsNullOrEmpty(sapName) Then 'give name if present
            s &= If(padded, String.Format(" with SAP2000 Object {0,7}", sapName), _
                    " with SAP2000 Object " & sapName)
        End If

        If point1.HasValue Or point2.HasValue Then s &= CoordsString(padded) 'give points if present
        Return s
    End Function

    'Standard sort string
    Public Function ToNameString(padded As Boolean) As String
        ' Width 7 right-aligns short names but never truncates longer ones.
        Dim s = If(padded, String.Format("{0,7}", sapName), sapName)
        'sap name, point1, point2 information controls format of string
        If point1.HasValue Or point2.HasValue Then s &= CoordsString(padded) 'give points if present
        Return s
    End Function

    'Coordinates descriptor if present
    Private ReadOnly Property CoordsString(padded As Boolean) As String
        Get
            ' If only point2 is set, Nothing is returned and no coordinates are printed.
            If point1.HasValue And point2.HasValue Then 'at least two points
                Return LineCoordsString(point1.Value, point2.Value, padded)
            ElseIf point1.HasValue Then 'just one point
                Return PointCoordsString(point1.Value, padded)
            Else 'no points
                Return Nothing
            End If
        End Get
    End Property

End Class

''' <summary>
''' Orders by revitID only; equal IDs compare as 0, so an unstable sort may reorder them.
''' </summary>
Class WarningIDCompare
    Inherits Comparer(Of WarningObject)

    Public Overrides Function Compare(wo1 As WarningObject, wo2 As WarningObject) As Integer

        'Return based on ascending ID
        If wo1.revitID < wo2.revitID Then Return -1
        If wo1.revitID > wo2.revitID Then Return 1
        Return 0

    End Function

End Class
Class WarningNameCompare
    Inherits Comparer(Of WarningObject)

    ''' <summary>
    ''' Case-insensitive; a Nothing name sorts before any non-null name.
    ''' </summary>
    Public Overrides Function Compare(wo1 As WarningObject, wo2 As WarningObject) As Integer

        'Return based on name, ignore case
        Return String.Compare(wo1.sapName, wo2.sapName, True)

    End Function

End Class
