' Groups the settings that Loadcn exposes as CenterOfRotation: two Boolean switches, a point given
' by X, Y and Z coordinates, angle and period pairs for X and Y, a heave amplitude and period, and
' a translational acceleration increase. Each property reads and writes its own private field
' directly, with no validation and no link between fields. Pairs such as an angle and its period
' are never checked against each other. Booleans start False and Doubles start 0.0 until a caller
' sets them.
Option Explicit Off
Namespace StruCAD3D
Public Class Center
    Public Property ConsiderDead() As Boolean
        Get
            Return m_considerDead
        End Get
        Set(ByVal Value As Boolean)
            m_considerDead = Value
        End Set
    End Property

    Public Property XCenter() As Double
        Get
            Return m_xCenter
        End Get
        Set(ByVal Value As Double)
            m_xCenter = Value
        End Set
    End Property

    Public Property YCenter() As Double
        Get
            Return m_yCenter
        End Get
        Set(ByVal Value As Double)
            m_yCenter = Value
        End Set
    End Property

    Public Property ZCenter() As Double
        Get
            Return m_zCenter
        End Get
        Set(ByVal Value As Double)
            m_zCenter = Value
        End Set
    End Property

    ''' <summary>
    ''' Only X and Y carry an angle and period pair; this class has no Z counterpart.
    ''' </summary>
    Public Property RotationAngleX() As Double
        Get
            Return m_rotationAngleX
        End Get
        Set(ByVal Value As Double)
            m_rotationAngleX = Value
        End Set
    End Property

    Public Property RotationPeriodX() As Double
        Get
            Return m_rotationPeriodX
        End Get
        Set(ByVal Value As Double)
            m_rotationPeriodX = Value
        End Set
    End Property

    Public Property RotationAngleY() As Double
        Get
            Return m_rotationAngleY
        End Get
        Set(ByVal Value As Double)
            m_rotationAngleY = Value
        End Set
    End Property

    Public Property RotationPeriodY() As Double
        Get
            Return m_rotationPeriodY
        End Get
        Set(ByVal Value As Double)
            m_rotationPeriodY = Value
        End Set
    End Property

    ''' <summary>
    ''' Heave amplitude and period are stored separately and may be set in any order; nothing here
    ''' derives one from the other.
    ''' </summary>
    Public Property HeaveAmplitude() As Double
        Get
            Return m_heaveAmplitude
        End Get
        Set(ByVal Value As Double)
            m_heaveAmplitude = Value
        End Set
    End Property

    Public Property HeavePeriod() As Double
        Get
            Return m_heavePeriod
        End Get
        Set(ByVal Value As Double)
            m_heavePeriod = Value
        End Set
    End Property

    Public Property TranslationalAccelIncrease() As Double
        Get
            Return m_translationalAccelIncrease
        End Get
        Set(ByVal Value As Double)
            m_translationalAccelIncrease = Value
        End Set
    End Property

    ''' <summary>
    ''' Like ConsiderDead, this flag reads False until set, so a new instance reports the switch as
    ''' off.
    ''' </summary>
    Public Property ExcludeStaticEffects() As Boolean
        Get
            Return m_excludeStaticEffects
        End Get
        Set(ByVal Value As Boolean)
            m_excludeStaticEffects = Value
        End Set
    End Property

#Region "Private members"
    ''' <summary>
    ''' There is one field per property; none is shared or computed.
    ''' </summary>
    Private m_considerDead As Boolean
    Private m_xCenter As Double
    Private m_yCenter As Double
    Private m_zCenter As Double
    Private m_rotationAngleX As Double
    Private m_rotationPeriodX As Double
    Private m_rotationAngleY As Double
    Private m_rotationPeriodY As Double
    Private m_heaveAmplitude As Double
    Private m_heavePeriod As Double
    Private m_translationalAccelIncrease As Double
    Private m_excludeStaticEffects As Boolean
#End Region
End Class
End Namespace
