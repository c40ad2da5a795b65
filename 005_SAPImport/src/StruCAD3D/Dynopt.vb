' Holds five options for one Dynopt record: an eigenvector count, a mass option code, an initial
' shift, a convergence tolerance and a print option string. The properties are direct get/set
' pairs with no range checks, so zero or negative counts and tolerances pass through unchanged.
Option Explicit Off
Namespace StruCAD3D
Public Class Dynopt
    Public Property NumberOfEigenvectors() As Integer
        Get
            Return m_numberOfEigenvectors
        End Get
        Set(ByVal Value As Integer)
            m_numberOfEigenvectors = Value
        End Set
    End Property

    ''' <summary>
    ''' MassOption is an integer code that is not interpreted here; it starts at 0.
    ''' </summary>
    Public Property MassOption() As Integer
        Get
            Return m_massOption
        End Get
        Set(ByVal Value As Integer)
            m_massOption = Value
        End Set
    End Property

    Public Property InitialShift() As Double
        Get
            Return m_initialShift
        End Get
        Set(ByVal Value As Double)
            m_initialShift = Value
        End Set
    End Property

    Public Property ConvergenceTolerance() As Double
        Get
            Return m_convergenceTolerance
        End Get
        Set(ByVal Value As Double)
            m_convergenceTolerance = Value
        End Set
    End Property

    ''' <summary>
    ''' PrintOption starts as Nothing, not an empty string, until it is assigned.
    ''' </summary>
    Public Property PrintOption() As String
        Get
            Return m_printOption
        End Get
        Set(ByVal Value As String)
            m_printOption = Value
        End Set
    End Property

#Region "Private members"
    Private m_numberOfEigenvectors As Integer
    Private m_massOption As Integer
    Private m_initialShift As Double
    Private m_convergenceTolerance As Double
    Private m_printOption As String
#End Region
End Class
End Namespace
