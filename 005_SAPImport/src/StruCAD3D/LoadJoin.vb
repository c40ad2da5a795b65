' Holds one LoadJoin entry: a pattern number, a joint id, six load values, a coordinate system
' string and a comment.
Option Explicit Off
Namespace StruCAD3D

Public Class LoadJoin
    Public Property Pattern() As Integer
        Get
            Return m_pattern
        End Get
        Set(ByVal Value As Integer)
            m_pattern = Value
        End Set
    End Property

    Public Property JointId() As String
        Get
            Return m_jointId
        End Get
        Set(ByVal Value As String)
            m_jointId = Value
        End Set
    End Property

    ''' <summary>
    ''' There are six slots, at indices 0 to 5. Any other index throws IndexOutOfRangeException, and
    ''' the array never grows. Unset slots read 0.0.
    ''' </summary>
    Public Property Loads(ByVal i As Integer) As Double
        Get
            Return m_loads(i)
        End Get
        Set(ByVal Value As Double)
            m_loads(i) = Value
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
    ''' <summary>
    ''' The six-element array is created with each instance, so every LoadJoin has its own storage.
    ''' </summary>
    Private m_pattern As Integer
    Private m_jointId As String
    Private m_loads(5) As Double
    Private m_coordinateSystem, m_comment As String
#End Region
End Class

End Namespace
