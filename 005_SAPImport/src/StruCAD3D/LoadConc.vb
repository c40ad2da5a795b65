Option Explicit Off
Namespace StruCAD3D

Public Class LoadConc
    Public Property Pattern() As Integer
        Get
            Return m_pattern
        End Get
        Set(ByVal Value As Integer)
            m_pattern = Value
        End Set
    End Property

    Public Property Direction() As Char
        Get
            Return m_direction
        End Get
        Set(ByVal Value As Char)
            m_direction = Value
        End Set
    End Property

    ''' <summary>
    ''' JointI and JointJ are stored as id strings, not Joint objects, so the caller must resolve
    ''' them. Nothing here checks that they differ or exist.
    ''' </summary>
    Public Property JointI() As String
        Get
            Return m_jointI
        End Get
        Set(ByVal Value As String)
            m_jointI = Value
        End Set
    End Property

    Public Property JointJ() As String
        Get
            Return m_jointJ
        End Get
        Set(ByVal Value As String)
            m_jointJ = Value
        End Set
    End Property

    ''' <summary>
    ''' Distance is a single Double; nothing here checks it against any member length.
    ''' </summary>
    Public Property Distance() As Double
        Get
            Return m_distance
        End Get
        Set(ByVal Value As Double)
            m_distance = Value
        End Set
    End Property

    ''' <summary>
    ''' Load keeps its sign as given; Direction is not applied to it here.
    ''' </summary>
    Public Property Load() As Double
        Get
            Return m_load
        End Get
        Set(ByVal Value As Double)
            m_load = Value
        End Set
    End Property

    Public Property CoordinateSystem() As String
        Get
            Return m_coordinateSystem
        End Get
        Set(ByVal Value As String)
            m_coordinateSystem = Value
        End Set
    End Property

    Public Property Comment() As String
        Get
            Return m_comment
        End Get
        Set(ByVal Value As String)
            m_comment = Value
        End Set
    End Property

#Region "Private members"
    Private m_pattern As Integer
    Private m_direction As Char
    Private m_jointI, m_jointJ As String
    Private m_distance As Double
    Private m_load As Double
    Private m_coordinateSystem, m_comment As String
#End Region
End Class

End Namespace
