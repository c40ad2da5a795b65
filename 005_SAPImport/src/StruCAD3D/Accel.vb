' Stores nine independent Double values: translational acceleration, rotational acceleration and
' rotational velocity, each split into X, Y and Z components. Each property is a plain get/set
' over its own private field. There is no checking, conversion or coupling between components, so
' any value, including negative, zero, NaN or infinity, is kept as given and read back unchanged.
' Loadcn holds an instance of this class through its Accelerations property.
Option Explicit Off
Namespace StruCAD3D
Public Class Accel
    ''' <summary>
    ''' A component that was never set reads as 0.0, the Double default, so a caller cannot tell it
    ''' apart from an explicit zero.
    ''' </summary>
    Public Property TranslationalAccelX() As Double
        Get
            Return m_translationalAccelX
        End Get
        Set(ByVal Value As Double)
            m_translationalAccelX = Value
        End Set
    End Property

    Public Property TranslationalAccelY() As Double
        Get
            Return m_translationalAccelY
        End Get
        Set(ByVal Value As Double)
            m_translationalAccelY = Value
        End Set
    End Property

    Public Property TranslationalAccelZ() As Double
        Get
            Return m_translationalAccelZ
        End Get
        Set(ByVal Value As Double)
            m_translationalAccelZ = Value
        End Set
    End Property

    Public Property RotationalAccelX() As Double
        Get
            Return m_rotationalAccelX
        End Get
        Set(ByVal Value As Double)
            m_rotationalAccelX = Value
        End Set
    End Property

    Public Property RotationalAccelY() As Double
        Get
            Return m_rotationalAccelY
        End Get
        Set(ByVal Value As Double)
            m_rotationalAccelY = Value
        End Set
    End Property

    Public Property RotationalAccelZ() As Double
        Get
            Return m_rotationalAccelZ
        End Get
        Set(ByVal Value As Double)
            m_rotationalAccelZ = Value
        End Set
    End Property

    Public Property RotationalVelX() As Double
        Get
            Return m_rotationalVelX
        End Get
        Set(ByVal Value As Double)
            m_rotationalVelX = Value
        End Set
    End Property

    Public Property RotationalVelY() As Double
        Get
            Return m_rotationalVelY
        End Get
        Set(ByVal Value As Double)
            m_rotationalVelY = Value
        End Set
    End Property

    Public Property RotationalVelZ() As Double
        Get
            Return m_rotationalVelZ
        End Get
        Set(ByVal Value As Double)
            m_rotationalVelZ = Value
        End Set
    End Property

#Region "Private members"
    ''' <summary>
    ''' In VB.NET the As clause applies to every name in a comma list, so all three fields here and
    ''' on the next two lines are Double.
    ''' </summary>
    Private m_translationalAccelX, m_translationalAccelY, m_translationalAccelZ As Double
    Private m_rotationalAccelX, m_rotationalAccelY, m_rotationalAccelZ As Double
    Private m_rotationalVelX, m_rotationalVelY, m_rotationalVelZ As Double
#End Region
End Class
End Namespace
