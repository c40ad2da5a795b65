' Holds one Elastc record: a joint id, six spring stiffness values, and two joint ids named for
' the local X and Z directions. The stiffness values are reached through an indexed property over
' a fixed array.
Option Explicit Off
Namespace StruCAD3D
Public Class Elastc
    Public Property JointId() As String
        Get
            Return m_jointId
        End Get
        Set(ByVal Value As String)
            m_jointId = Value
        End Set
    End Property

    ''' <summary>
    ''' Valid indices are 0 through 5. Any other index throws IndexOutOfRangeException on both get
    ''' and set, and the array never grows.
    ''' </summary>
    Public Property SpringStiffness(ByVal i As Integer) As Double
        Get
            Return m_springStiffness(i)
        End Get
        Set(ByVal Value As Double)
            m_springStiffness(i) = Value
        End Set
    End Property

    Public Property LocalXJoint() As String
        Get
            Return m_localXJoint
        End Get
        Set(ByVal Value As String)
            m_localXJoint = Value
        End Set
    End Property

    Public Property LocalZJoint() As String
        Get
            Return m_localZJoint
        End Get
        Set(ByVal Value As String)
            m_localZJoint = Value
        End Set
    End Property

#Region "Private members"
    Private m_jointId As String
    Private m_springStiffness(5) As Double
    Private m_localXJoint, m_localZJoint As String
#End Region
End Class
End Namespace
