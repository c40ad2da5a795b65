' Holds the attributes of one Grup record keyed by GroupId. These are a section id, tube outer
' diameter and wall thickness, elastic and shear moduli, two yield stresses, axis factors and
' lengths, spacing values, a density, single-character option flags and related ids. Every
' property is a direct get/set over its own private field, with no validation, unit conversion or
' dependency between fields. The constructor sets SteelDensity through its setter and leaves every
' other field at its type default.
Option Explicit Off
Namespace StruCAD3D
Public Class Grup
    Public Property GroupId() As String
        Get
            Return m_groupId
        End Get
        Set(ByVal Value As String)
            m_groupId = Value
        End Set
    End Property

    Public Property SectionId() As String
        Get
            Return m_sectionId
        End Get
        Set(ByVal Value As String)
            m_sectionId = Value
        End Set
    End Property

    ''' <summary>
    ''' Diameter and wall thickness are independent fields; nothing here computes section properties
    ''' from them.
    ''' </summary>
    Public Property TubeOuterDiameter() As Double
        Get
            Return m_tubeOuterDiameter
        End Get
        Set(ByVal Value As Double)
            m_tubeOuterDiameter = Value
        End Set
    End Property

    Public Property TubeWallThickness() As Double
        Get
            Return m_tubeWallThickness
        End Get
        Set(ByVal Value As Double)
            m_tubeWallThickness = Value
        End Set
    End Property

    ''' <summary>
    ''' Char options such as this one start as Chr(0), the Char default, not a space or a letter. A
    ''' caller that tests for a specific letter therefore sees an unset option as matching none of
    ''' them.
    ''' </summary>
    Public Property CbOption() As Char
        Get
            Return m_cbOption
        End Get
        Set(ByVal Value As Char)
            m_cbOption = Value
        End Set
    End Property

    ''' <summary>
    ''' ElasticModulus and ShearModulus are stored separately; neither is derived from the other.
    ''' </summary>
    Public Property ElasticModulus() As Double
        Get
            Return m_elasticModulus
        End Get
        Set(ByVal Value As Double)
            m_elasticModulus = Value
        End Set
    End Property

    Public Property ShearModulus() As Double
        Get
            Return m_shearModulus
        End Get
        Set(ByVal Value As Double)
            m_shearModulus = Value
        End Set
    End Property

    ''' <summary>
    ''' MinYieldStress and MinYieldStressWeb are separate fields. Setting one leaves the other at
    ''' its own value, which is 0.0 if it was never assigned.
    ''' </summary>
    Public Property MinYieldStress() As Double
        Get
            Return m_minYieldStress
        End Get
        Set(ByVal Value As Double)
            m_minYieldStress = Value
        End Set
    End Property

    Public Property CmOption() As Char
        Get
            Return m_cmOption
        End Get
        Set(ByVal Value As Char)
            m_cmOption = Value
        End Set
    End Property

    ''' <summary>
    ''' ReportTag is an Integer and starts at 0.
    ''' </summary>
    Public Property ReportTag() As Integer
        Get
            Return m_reportTag
        End Get
        Set(ByVal Value As Integer)
            m_reportTag = Value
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

    ''' <summary>
    ''' KyFactor and KzFactor pair with LyLength and LzLength only by axis name; no code here
    ''' combines them.
    ''' </summary>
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

    Public Property ModifierSpacing() As Double
        Get
            Return m_modifierSpacing
        End Get
        Set(ByVal Value As Double)
            m_modifierSpacing = Value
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

    ''' <summary>
    ''' SteelDensity is the only property the constructor touches. Member and Ldopt each carry their
    ''' own SteelDensity, and nothing here links them.
    ''' </summary>
    Public Property SteelDensity() As Double
        Get
            Return m_steelDensity
        End Get
        Set(ByVal Value As Double)
            m_steelDensity = Value
        End Set
    End Property

    ''' <summary>
    ''' SegmentLength is a Double length here, whereas Member stores a segment count as
    ''' NumberSegments; the two are independent.
    ''' </summary>
    Public Property SegmentLength() As Double
        Get
            Return m_segmentLength
        End Get
        Set(ByVal Value As Double)
            m_segmentLength = Value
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
    ''' NonlinearGroupId and AnalysisMaterial are strings that start as Nothing; no lookup against
    ''' other Grup instances is done.
    ''' </summary>
    Public Property NonlinearGroupId() As String
        Get
            Return m_nonlinearGroupId
        End Get
        Set(ByVal Value As String)
            m_nonlinearGroupId = Value
        End Set
    End Property

    Public Property FabType() As Char
        Get
            Return m_fabType
        End Get
        Set(ByVal Value As Char)
            m_fabType = Value
        End Set
    End Property

    ''' <summary>
    ''' StressStiffening is an Integer code rather than a Boolean, so any integer is accepted.
    ''' </summary>
    Public Property StressStiffening() As Integer
        Get
            Return m_stressStiffening
        End Get
        Set(ByVal Value As Integer)
            m_stressStiffening = Value
        End Set
    End Property

    Public Property RingSpacing() As Double
        Get
            Return m_ringSpacing
        End Get
        Set(ByVal Value As Double)
            m_ringSpacing = Value
        End Set
    End Property

    Public Property MinYieldStressWeb() As Double
        Get
            Return m_minYieldStressWeb
        End Get
        Set(ByVal Value As Double)
            m_minYieldStressWeb = Value
        End Set
    End Property

    ''' <summary>
    ''' SkipLocalBuckling and ExcludeMoment are Char flags stored as given; no letter is validated
    ''' or converted to upper case.
    ''' </summary>
    Public Property SkipLocalBuckling() As Char
        Get
            Return m_skipLocalBuckling
        End Get
        Set(ByVal Value As Char)
            m_skipLocalBuckling = Value
        End Set
    End Property

    Public Property ExcludeMoment() As Char
        Get
            Return m_excludeMoment
        End Get
        Set(ByVal Value As Char)
            m_excludeMoment = Value
        End Set
    End Property

    Public Property AnalysisMaterial() As String
        Get
            Return m_analysisMaterial
        End Get
        Set(ByVal Value As String)
            m_analysisMaterial = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigns 0.0 to SteelDensity through its setter. All other fields keep their type defaults:
    ''' Nothing for strings, Chr(0) for Char and 0 for numbers.
    ''' </summary>
    Public Sub New()
        SteelDensity = 0.0
    End Sub

#Region "Private members"
    ''' <summary>
    ''' The fields map one-to-one to the properties above, in the same order.
    ''' </summary>
    Private m_groupId As String
    Private m_sectionId As String
    Private m_tubeOuterDiameter As Double
    Private m_tubeWallThickness As Double
    Private m_cbOption As Char
    Private m_elasticModulus As Double
    Private m_shearModulus As Double
    Private m_minYieldStress As Double
    Private m_cmOption As Char
    Private m_reportTag As Integer
    Private m_averageJointThickness As Double
    Private m_kyFactor As Double
    Private m_kzFactor As Double
    Private m_compFlangeBraceSpacing As Double
    Private m_modifierSpacing As Double
    Private m_submergedOption As Char
    Private m_steelDensity As Double
    Private m_segmentLength As Double
    Private m_lyLength As Double
    Private m_lzLength As Double
    Private m_nonlinearGroupId As String
    Private m_fabType As Char
    Private m_stressStiffening As Integer
    Private m_ringSpacing As Double
    Private m_minYieldStressWeb As Double
    Private m_skipLocalBuckling As Char
    Private m_excludeMoment As Char
    Private m_analysisMaterial As String
#End Region
End Class
End Namespace
