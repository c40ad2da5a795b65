Option Explicit Off
Namespace StruCAD3D
''' <summary>
''' Holds one group's section, material and design values exactly as assigned. No setter validates,
''' converts units or cross-checks values.
''' </summary>
Public Class Cgrp
    ''' <summary>
    ''' GroupId reads Nothing until assigned, as do SectionLabel, RebarLabel, SectionType and
    ''' ReportSkip. An empty string is stored as given and not turned into Nothing, so callers
    ''' comparing these values must handle both cases.
    ''' </summary>
    Public Property GroupId() As String
        Get
            ' The getter returns the field directly, so the value seen is whatever the last setter
            ' call stored, with no trimming or case change.
            Return m_groupId
        End Get
        Set(ByVal Value As String)
            m_groupId = Value
        End Set
    End Property

    ''' <summary>
    ''' SectionLabel and RebarLabel are independent. Setting one leaves the other and SectionType
    ''' unchanged.
    ''' </summary>
    Public Property SectionLabel() As String
        Get
            Return m_sectionLabel
        End Get
        Set(ByVal Value As String)
            m_sectionLabel = Value
        End Set
    End Property

    Public Property RebarLabel() As String
        Get
            Return m_rebarLabel
        End Get
        Set(ByVal Value As String)
            m_rebarLabel = Value
        End Set
    End Property

    ''' <summary>
    ''' SectionType is free text. Nothing here restricts it to a set of known values or ties it to
    ''' the Char flags below.
    ''' </summary>
    Public Property SectionType() As String
        Get
            Return m_sectionType
        End Get
        Set(ByVal Value As String)
            m_sectionType = Value
        End Set
    End Property

    ''' <summary>
    ''' Depth and Width are stored without any check against SectionType.
    ''' </summary>
    Public Property Depth() As Double
        Get
            Return m_depth
        End Get
        Set(ByVal Value As Double)
            ' A zero or negative depth is stored unchanged, so any range check must happen in the
            ' code that reads it.
            m_depth = Value
        End Set
    End Property

    Public Property Width() As Double
        Get
            Return m_width
        End Get
        Set(ByVal Value As Double)
            m_width = Value
        End Set
    End Property

    ''' <summary>
    ''' ElasticModulus and ShearModulus are stored separately, so the class never derives one from
    ''' the other. Both read 0.0 until assigned, which matters to any caller that divides by them.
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
    ''' CompressiveStrength and AverageTensileStrength are unrelated fields here. Assigning one
    ''' leaves the other at its prior value.
    ''' </summary>
    Public Property CompressiveStrength() As Double
        Get
            Return m_compressiveStrength
        End Get
        Set(ByVal Value As Double)
            m_compressiveStrength = Value
        End Set
    End Property

    ''' <summary>
    ''' JointThickness starts at 0.0 like every Double field, so an unset value cannot be told apart
    ''' from an explicit zero.
    ''' </summary>
    Public Property JointThickness() As Double
        Get
            Return m_jointThickness
        End Get
        Set(ByVal Value As Double)
            m_jointThickness = Value
        End Set
    End Property

    ''' <summary>
    ''' WeightDensity belongs to this group, and this class never falls back to
    ''' Ldopt.ConcreteDensity.
    ''' </summary>
    Public Property WeightDensity() As Double
        Get
            Return m_weightDensity
        End Get
        Set(ByVal Value As Double)
            m_weightDensity = Value
        End Set
    End Property

    ''' <summary>
    ''' ReportSkip is a String, not a Boolean. Any text is accepted, so "Y", "y" and " " are three
    ''' distinct values.
    ''' </summary>
    Public Property ReportSkip() As String
        Get
            Return m_reportSkip
        End Get
        Set(ByVal Value As String)
            m_reportSkip = Value
        End Set
    End Property

    ''' <summary>
    ''' ConcreteType, InteractionCurve and MemberLocation read ChrW(0) until set, which differs from
    ''' a space read from input.
    ''' </summary>
    Public Property ConcreteType() As Char
        Get
            Return m_concreteType
        End Get
        Set(ByVal Value As Char)
            ' The setter stores one Char as given. No letter code is mapped or checked here.
            m_concreteType = Value
        End Set
    End Property

    Public Property InteractionCurve() As Char
        Get
            Return m_interactionCurve
        End Get
        Set(ByVal Value As Char)
            m_interactionCurve = Value
        End Set
    End Property

    ''' <summary>
    ''' NumberSegments is an Integer count and reads 0 when never set.
    ''' </summary>
    Public Property NumberSegments() As Integer
        Get
            Return m_numberSegments
        End Get
        Set(ByVal Value As Integer)
            ' Zero and negative counts are stored unchanged.
            m_numberSegments = Value
        End Set
    End Property

    Public Property AverageTensileStrength() As Double
        Get
            Return m_averageTensileStrength
        End Get
        Set(ByVal Value As Double)
            m_averageTensileStrength = Value
        End Set
    End Property

    ''' <summary>
    ''' MemberLocation is a Char flag set independently of SectionType and ConcreteType.
    ''' </summary>
    Public Property MemberLocation() As Char
        Get
            Return m_memberLocation
        End Get
        Set(ByVal Value As Char)
            m_memberLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' The three cracked-section factors are independent and start at 0.0, not 1.0. A factor never
    ''' assigned therefore reads as zero.
    ''' </summary>
    Public Property CrackedFactorIx() As Double
        Get
            ' Each factor reads back exactly as set. For example, setting CrackedFactorIx to 0.35
            ' leaves CrackedFactorIy and CrackedFactorIz at 0.0 until they are assigned too.
            Return m_crackedFactorIx
        End Get
        Set(ByVal Value As Double)
            m_crackedFactorIx = Value
        End Set
    End Property

    Public Property CrackedFactorIy() As Double
        Get
            Return m_crackedFactorIy
        End Get
        Set(ByVal Value As Double)
            m_crackedFactorIy = Value
        End Set
    End Property

    Public Property CrackedFactorIz() As Double
        Get
            Return m_crackedFactorIz
        End Get
        Set(ByVal Value As Double)
            m_crackedFactorIz = Value
        End Set
    End Property

    ''' <summary>
    ''' AnalysisMaterial reads Nothing until assigned.
    ''' </summary>
    Public Property AnalysisMaterial() As String
        Get
            Return m_analysisMaterial
        End Get
        Set(ByVal Value As String)
            m_analysisMaterial = Value
        End Set
    End Property

#Region "Private members"
    ''' <summary>
    ''' Each backing field is private and touched only by its matching property, so a property's
    ''' value depends solely on its own setter calls.
    ''' </summary>
    Private m_groupId As String
    Private m_sectionLabel As String
    Private m_rebarLabel As String
    Private m_sectionType As String
    Private m_depth As Double
    Private m_width As Double
    Private m_elasticModulus As Double
    Private m_shearModulus As Double
    Private m_compressiveStrength As Double
    Private m_jointThickness As Double
    Private m_weightDensity As Double
    Private m_reportSkip As String
    Private m_concreteType As Char
    Private m_interactionCurve As Char
    Private m_numberSegments As Integer
    Private m_averageTensileStrength As Double
    Private m_memberLocation As Char
    Private m_crackedFactorIx As Double
    Private m_crackedFactorIy As Double
    Private m_crackedFactorIz As Double
    Private m_analysisMaterial As String
#End Region
End Class
End Namespace
