''' <summary>
''' Holds one level's data, and all levels share a sorted dictionary keyed by elevation and ordered
''' by cLevelElevCompare.
''' </summary>
Friend Structure Form1LevelInfo
    Public Shared StoredLevelInfo As SortedDictionary(Of Double, Form1LevelInfo) = New SortedDictionary(Of Double, Form1LevelInfo)(New cLevelElevCompare)
    Public sapElev As Double
    Public isOn As Boolean
    Public cutoff As Double
    Public name As String

    Public nameByUser As Boolean
    Public userElev As Double?

    ''' <summary>
    ''' Turns the level on, but leaves nameByUser and userElev unchanged.
    ''' </summary>
    Public Sub Init(ByVal e As Double, ByVal c As Double, ByVal n As String)
        Me.sapElev = e
        Me.isOn = True
        Me.cutoff = c
        Me.name = n
    End Sub


    ''' <summary>
    ''' A user elevation overrides the SAP2000 one. For example, sapElev 10 with no userElev gives
    ''' 10, and userElev 12 gives 12.
    ''' </summary>
    Public ReadOnly Property Elevation() As Double
        Get
            If Not Me.userElev.HasValue Then
                Return Me.sapElev
            End If
            Return Me.userElev.Value
        End Get
    End Property
End Structure
