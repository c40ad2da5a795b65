' Holds one Joint record: an id, two three-element coordinate arrays, six integer restraint codes,
' a Char exclusion flag and an analysis id. The indexed properties read and write fixed-size
' arrays directly.
Option Explicit Off
Namespace StruCAD3D
Public Class Joint
    Public Property JointId() As String
        Get
            Return m_jointId
        End Get
        Set(ByVal Value As String)
            m_jointId = Value
        End Set
    End Property

    ''' <summary>
    ''' Coordinate indices run from 0 to 2; any other index throws IndexOutOfRangeException.
    ''' LargeCoordinates and SmallCoordinates are separate arrays, and nothing here combines them
    ''' into one position.
    ''' </summary>
    Public Property LargeCoordinates(ByVal i As Integer) As Double
        Get
            Return m_largeCoordinates(i)
        End Get
        Set(ByVal Value As Double)
            m_largeCoordinates(i) = Value
        End Set
    End Property

    Public Property SmallCoordinates(ByVal i As Integer) As Double
        Get
            Return m_smallCoordinates(i)
        End Get
        Set(ByVal Value As Double)
            m_smallCoordinates(i) = Value
        End Set
    End Property

    ''' <summary>
    ''' Restraints takes indices 0 to 5 and stores any Integer; no code limits the values to a set
    ''' of codes.
    ''' </summary>
    Public Property Restraints(ByVal i As Integer) As Integer
        Get
            Return m_restraints(i)
        End Get
        Set(ByVal Value As Integer)
            m_restraints(i) = Value
        End Set
    End Property

    Public Property Exclude() As Char
        Get
            Return m_exclude
        End Get
        Set(ByVal Value As Char)
            m_exclude = Value
        End Set
    End Property

    Public Property AnalysisId() As String
        Get
            Return m_analysisId
        End Get
        Set(ByVal Value As String)
            m_analysisId = Value
        End Set
    End Property

#Region "Private members"
    Private m_jointId As String
    Private m_largeCoordinates(2) As Double
    Private m_smallCoordinates(2) As Double
    Private m_restraints(5) As Integer
    Private m_exclude As Char
    Private m_analysisId As String
#End Region
End Class
End Namespace
