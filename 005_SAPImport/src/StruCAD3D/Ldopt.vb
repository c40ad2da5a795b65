' Holds one Ldopt record. It has string options for output file creation, submersion and two
' hydrostatic settings, plus a mudline elevation and a water depth. It also has densities for
' water, steel, concrete, enclosed, encasing, grout and marine growth. All thirteen properties are
' direct get/set pairs over their own fields, with no unit handling, range checks or derived
' values. Strings start as Nothing and Doubles start as 0.0.
Option Explicit Off
Namespace StruCAD3D
Public Class Ldopt
    Public Property OutputFileCreation() As String
        Get
            Return m_outputFileCreation
        End Get
        Set(ByVal Value As String)
            m_outputFileCreation = Value
        End Set
    End Property

    ''' <summary>
    ''' SubmergedOption is a String here, while Grup and Member hold a Char of the same name; this
    ''' class does no conversion between them.
    ''' </summary>
    Public Property SubmergedOption() As String
        Get
            Return m_submergedOption
        End Get
        Set(ByVal Value As String)
            m_submergedOption = Value
        End Set
    End Property

    Public Property WaterDensity() As Double
        Get
            Return m_waterDensity
        End Get
        Set(ByVal Value As Double)
            m_waterDensity = Value
        End Set
    End Property

    ''' <summary>
    ''' Ldopt, Grup and Member each keep a separate SteelDensity; setting one does not change the
    ''' others.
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
    ''' MudlineElevation and WaterDepth are independent; neither is computed from the other.
    ''' </summary>
    Public Property MudlineElevation() As Double
        Get
            Return m_mudlineElevation
        End Get
        Set(ByVal Value As Double)
            m_mudlineElevation = Value
        End Set
    End Property

    Public Property WaterDepth() As Double
        Get
            Return m_waterDepth
        End Get
        Set(ByVal Value As Double)
            m_waterDepth = Value
        End Set
    End Property

    ''' <summary>
    ''' HydrostaticAnalysis and HydrostaticFlooded are free strings; no allowed values are checked.
    ''' </summary>
    Public Property HydrostaticAnalysis() As String
        Get
            Return m_hydrostaticAnalysis
        End Get
        Set(ByVal Value As String)
            m_hydrostaticAnalysis = Value
        End Set
    End Property

    Public Property HydrostaticFlooded() As String
        Get
            Return m_hydrostaticFlooded
        End Get
        Set(ByVal Value As String)
            m_hydrostaticFlooded = Value
        End Set
    End Property

    ''' <summary>
    ''' Each density below is its own field, and none falls back to another density when left at
    ''' 0.0.
    ''' </summary>
    Public Property ConcreteDensity() As Double
        Get
            Return m_concreteDensity
        End Get
        Set(ByVal Value As Double)
            m_concreteDensity = Value
        End Set
    End Property

    Public Property EnclosedDensity() As Double
        Get
            Return m_enclosedDensity
        End Get
        Set(ByVal Value As Double)
            m_enclosedDensity = Value
        End Set
    End Property

    Public Property EncasingDensity() As Double
        Get
            Return m_encasingDensity
        End Get
        Set(ByVal Value As Double)
            m_encasingDensity = Value
        End Set
    End Property

    Public Property GroutDensity() As Double
        Get
            Return m_groutDensity
        End Get
        Set(ByVal Value As Double)
            m_groutDensity = Value
        End Set
    End Property

    Public Property MarineGrowthDensity() As Double
        Get
            Return m_marineGrowthDensity
        End Get
        Set(ByVal Value As Double)
            m_marineGrowthDensity = Value
        End Set
    End Property

#Region "Private members"
    Private m_outputFileCreation As String
    Private m_submergedOption As String
    Private m_waterDensity As Double
    Private m_steelDensity As Double
    Private m_mudlineElevation As Double
    Private m_waterDepth As Double
    Private m_hydrostaticAnalysis As String
    Private m_hydrostaticFlooded As String
    Private m_concreteDensity As Double
    Private m_enclosedDensity As Double
    Private m_encasingDensity As Double
    Private m_groutDensity As Double
    Private m_marineGrowthDensity As Double
#End Region
End Class
End Namespace
