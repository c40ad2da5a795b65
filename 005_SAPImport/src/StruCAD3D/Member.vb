Option Explicit Off
Namespace StruCAD3D
Public Class Member
    ''' <summary>
    ''' OffsetOption is an Integer code; this class stores no offset values itself.
    ''' </summary>
    Public Property OffsetOption() As Integer
        Get
            Return m_offsetOption
        End Get
        Set(ByVal Value As Integer)
            m_offsetOption = Value
        End Set
    End Property

    ''' <summary>
    ''' JointI and JointJ are id strings, not Joint references; no lookup or existence check is done
    ''' here.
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
    ''' GroupId names a Grup by string. Fields that Grup also defines, such as KyFactor or
    ''' SteelDensity, are stored separately here and are not merged with the group's values.
    ''' </summary>
    Public Property GroupId() As String
        Get
            Return m_groupId
        End Get
        Set(ByVal Value As String)
            m_groupId = Value
        End Set
    End Property

    Public Property ReportSkip() As String
        Get
            Return m_reportSkip
        End Get
        Set(ByVal Value As String)
            m_reportSkip = Value
        End Set
    End Property

    ''' <summary>
    ''' ReleasesI and ReleasesJ each hold six Integer codes at indices 0 to 5. Any other index
    ''' throws IndexOutOfRangeException, and the arrays never grow.
    ''' </summary>
    Public Property ReleasesI(ByVal i As Integer) As Integer
        Get
            Return m_releasesI(i)
        End Get
        Set(ByVal Value As Integer)
            m_releasesI(i) = Value
        End Set
    End Property

    Public Property ReleasesJ(ByVal i As Integer) As Integer
        Get
            Return m_releasesJ(i)
        End Get
        Set(ByVal Value As Integer)
            m_releasesJ(i) = Value
        End Set
    End Property

    Public Property ChordAngle() As Double
        Get
            Return m_chordAngle
        End Get
        Set(ByVal Value As Double)
            m_chordAngle = Value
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

    Public Property SubmergedOption() As Char
        Get
            Return m_submergedOption
        End Get
        Set(ByVal Value As Char)
            m_submergedOption = Value
        End Set
    End Property

    Public Property AverageJointThickness() As Double
        Get
            Return m_averageJointThickness
        End Get
        Set(ByVal Value As Double)
            m_averageJointThickness = Value
        End Set
    End Property

    Public Property KyFactor() As Double
        Get
            Return m_kyFactor
        End Get
        Set(ByVal Value As Double)
            m_kyFactor = Value
        End Set
    End Property

    Public Property KzFactor() As Double
        Get
            Return m_kzFactor
        End Get
        Set(ByVal Value As Double)
            m_kzFactor = Value
        End Set
    End Property

    Public Property CompFlangeBraceSpacing() As Double
        Get
            Return m_compFlangeBraceSpacing
        End Get
        Set(ByVal Value As Double)
            m_compFlangeBraceSpacing = Value
        End Set
    End Property

    Public Property SteelDensity() As Double
        Get
            Return m_steelDensity
        End Get
        Set(ByVal Value As Double)
            m_steelDensity = Value
        End Set
    End Property

    ''' <summary>
    ''' NumberSegments is an Integer count, unlike Grup.SegmentLength; nothing checks that it is
    ''' positive.
    ''' </summary>
    Public Property NumberSegments() As Integer
        Get
            Return m_numberSegments
        End Get
        Set(ByVal Value As Integer)
            m_numberSegments = Value
        End Set
    End Property

    Public Property LyLength() As Double
        Get
            Return m_lyLength
        End Get
        Set(ByVal Value As Double)
            m_lyLength = Value
        End Set
    End Property

    Public Property LzLength() As Double
        Get
            Return m_lzLength
        End Get
        Set(ByVal Value As Double)
            m_lzLength = Value
        End Set
    End Property

    ''' <summary>
    ''' AxialLimitOption is a Char, while the two capacities below are strings, so capacity text is
    ''' not parsed as a number here.
    ''' </summary>
    Public Property AxialLimitOption() As Char
        Get
            Return m_axialLimitOption
        End Get
        Set(ByVal Value As Char)
            m_axialLimitOption = Value
        End Set
    End Property

    Public Property AxialCompCapacity() As String
        Get
            Return m_axialCompCapacity
        End Get
        Set(ByVal Value As String)
            m_axialCompCapacity = Value
        End Set
    End Property

    Public Property AxialTensCapacity() As String
        Get
            Return m_axialTensCapacity
        End Get
        Set(ByVal Value As String)
            m_axialTensCapacity = Value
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

    ''' <summary>
    ''' Length is stored as set; it is not recalculated when JointI or JointJ change.
    ''' </summary>
    Public Property Length() As Double
        Get
            Return m_length
        End Get
        Set(ByVal Value As Double)
            m_length = Value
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

    ''' <summary>
    ''' MaterialWeight is stored as given and is not derived from SteelDensity or Length.
    ''' </summary>
    Public Property MaterialWeight() As Double
        Get
            Return m_materialWeight
        End Get
        Set(ByVal Value As Double)
            m_materialWeight = Value
        End Set
    End Property

#Region "Private members"
    Private m_offsetOption As Integer
    Private m_jointI, m_jointJ As String
    Private m_groupId As String
    Private m_reportSkip As String
    ''' <summary>
    ''' Each instance gets its own six-element release arrays, created with the object.
    ''' </summary>
    Private m_releasesI(5) As Integer
    Private m_releasesJ(5) As Integer
    Private m_chordAngle As Double
    Private m_localZJoint As String
    Private m_submergedOption As Char
    Private m_averageJointThickness As Double
    Private m_kyFactor As Double
    Private m_kzFactor As Double
    Private m_compFlangeBraceSpacing As Double
    Private m_steelDensity As Double
    Private m_numberSegments As Integer
    Private m_lyLength As Double
    Private m_lzLength As Double
    Private m_axialLimitOption As Char
    Private m_axialCompCapacity As String
    Private m_axialTensCapacity As String
    Private m_exclude As Char
    Private m_length As Double
    Private m_analysisId As String
    Private m_materialWeight As Double
#End Region
End Class
End Namespace
