' Abstract base class that stores the four attributes shared by coordinate-geometry parts: part
' type, name, description and state. Each property reads and writes its backing field directly
' with no checks, so Nothing and any enum value pass through unchanged.
Namespace LandXML
''' <summary>
''' MustInherit means only derived classes can be created.
''' </summary>
Public MustInherit Class CoordGeomPart
    Private m_PartType As CoordGeomPartType
    Private m_Name As String
    Private m_Desc As String
    Private m_State As StateType

    Public Property PartType() As CoordGeomPartType
        Get
            Return Me.m_PartType
        End Get
        Set(ByVal Value As CoordGeomPartType)
            Me.m_PartType = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal Value As String)
            Me.m_Name = Value
        End Set
    End Property

    Public Property Desc() As String
        Get
            Return Me.m_Desc
        End Get
        Set(ByVal Value As String)
            Me.m_Desc = Value
        End Set
    End Property

    Public Property State() As StateType
        Get
            Return Me.m_State
        End Get
        Set(ByVal Value As StateType)
            Me.m_State = Value
        End Set
    End Property

End Class
End Namespace
