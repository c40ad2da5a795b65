' Holds one load combination record: an id, parallel arrays of load case ids and percentages, a
' stored count, a type string, a phase angle and an analysis id. The two arrays start with one
' slot each and grow independently when a setter receives an index past the end.
Option Explicit Off
Namespace StruCAD3D
Public Class Ldcomb
    Public Property ComboId() As String
        Get
            Return m_comboId
        End Get
        Set(ByVal Value As String)
            m_comboId = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading an index beyond the current upper bound throws IndexOutOfRangeException; only the
    ''' setter grows the array.
    ''' </summary>
    Public Property LoadcaseIds(ByVal i As Integer) As String
        Get
            Return m_loadcaseIds(i)
        End Get
        Set(ByVal Value As String)
            ' ReDim Preserve resizes to exactly index i and keeps the existing entries. For
            ' example, setting index 3 on a new instance gives four slots, with slots 1 and 2 left
            ' as Nothing. A negative index skips this branch and then throws on the assignment.
            If i > m_loadcaseIds.GetUpperBound(0) Then
                ReDim Preserve m_loadcaseIds(i)
            End If

            m_loadcaseIds(i) = Value
        End Set
    End Property

    Public Property LoadcasePercent(ByVal i As Integer) As Double
        Get
            Return m_loadcasePercent(i)
        End Get
        Set(ByVal Value As Double)
            If i > m_loadcasePercent.GetUpperBound(0) Then
                ReDim Preserve m_loadcasePercent(i)
            End If

            m_loadcasePercent(i) = Value
        End Set
    End Property

    ''' <summary>
    ''' Neither indexed setter updates NumberOfLoadcases, so it can differ from the array lengths
    ''' unless the caller sets it.
    ''' </summary>
    Public Property NumberOfLoadcases() As Integer
        Get
            Return m_numberOfLoadcases
        End Get
        Set(ByVal Value As Integer)
            m_numberOfLoadcases = Value
        End Set
    End Property

    Public Property ComboType() As String
        Get
            Return m_comboType
        End Get
        Set(ByVal Value As String)
            m_comboType = Value
        End Set
    End Property

    Public Property PhaseAngle() As Double
        Get
            Return m_phaseAngle
        End Get
        Set(ByVal Value As Double)
            m_phaseAngle = Value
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

#Region "Private members"
    Private m_comboId As String
    ''' <summary>
    ''' Starting with one element lets GetUpperBound(0) return 0 rather than fail on a Nothing
    ''' array.
    ''' </summary>
    Private m_loadcaseIds() As String = New String(0) {}
    Private m_loadcasePercent() As Double = New Double(0) {}
    Private m_numberOfLoadcases As Integer
    Private m_comboType As String
    Private m_phaseAngle As Double
    Private m_analysisId As String
#End Region
End Class
End Namespace
