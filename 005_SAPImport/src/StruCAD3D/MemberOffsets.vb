Option Explicit Off
Namespace StruCAD3D
Public Class MemberOffsets
    ''' <summary>
    ''' Calls the Object base constructor. Fields keep their defaults, so MemberIndex starts at 0
    ''' and all offsets start at 0.0.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Property MemberIndex() As Integer
        Get
            Return m_memberIndex
        End Get
        Set(ByVal Value As Integer)
            m_memberIndex = Value
        End Set
    End Property

    ''' <summary>
    ''' Only indices 0 to 2 are valid; any other index throws IndexOutOfRangeException.
    ''' </summary>
    Public Property OffsetsI(ByVal i As Integer) As Double
        Get
            Return m_offsetsI(i)
        End Get
        Set(ByVal Value As Double)
            m_offsetsI(i) = Value
        End Set
    End Property

    Public Property OffsetsJ(ByVal i As Integer) As Double
        Get
            Return m_offsetsJ(i)
        End Get
        Set(ByVal Value As Double)
            m_offsetsJ(i) = Value
        End Set
    End Property

#Region "Private Members"
    Private m_memberIndex As Integer
    Private m_offsetsI(2) As Double
    Private m_offsetsJ(2) As Double
#End Region
End Class
End Namespace
