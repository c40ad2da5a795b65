Option Explicit Off
Namespace StruCAD3D

Public Class LoadUnif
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
    ''' StartDistance and LoadLength are separate inputs, so any end position must be computed by
    ''' the caller. For example, a start of 2.0 and a length of 3.0 give 5.0.
    ''' </summary>
    Public Property StartDistance() As Double
        Get
            Return m_startDistance
        End Get
        Set(ByVal Value As Double)
            m_startDistance = Value
        End Set
    End Property

    ''' <summary>
    ''' StartLoad and EndLoad are independent; they are not required to be equal, and EndLoad stays
    ''' 0.0 if it is never set.
    ''' </summary>
    Public Property StartLoad() As Double
        Get
            Return m_startLoad
        End Get
        Set(ByVal Value As Double)
            m_startLoad = Value
        End Set
    End Property

    Public Property LoadLength() As Double
        Get
            Return m_loadLength
        End Get
        Set(ByVal Value As Double)
            m_loadLength = Value
        End Set
    End Property

    Public Property EndLoad() As Double
        Get
            Return m_endLoad
        End Get
        Set(ByVal Value As Double)
            m_endLoad = Value
        End Set
    End Property

    ''' <summary>
    ''' CoordinateSystem and Comment start as Nothing.
    ''' </summary>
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
    Private m_startDistance As Double
    Private m_startLoad As Double
    Private m_loadLength As Double
    Private m_endLoad As Double
    Private m_coordinateSystem, m_comment As String
#End Region
End Class

End Namespace
