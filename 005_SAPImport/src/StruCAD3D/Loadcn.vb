' Holds one Loadcn record: a load case string, an analysis id, a self weight string, and
' references to Wghtin, Center and Accel objects. The object references start as Nothing, and this
' class never creates them. Callers must therefore assign them before using their members.
Option Explicit Off
Namespace StruCAD3D
Public Class Loadcn
    ''' <summary>
    ''' LoadCase reads and writes the field m_loadcn; the property and field names differ.
    ''' </summary>
    Public Property LoadCase() As String
        Get
            Return m_loadcn
        End Get
        Set(ByVal Value As String)
            m_loadcn = Value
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

    Public Property SelfWeight() As String
        Get
            Return m_selfWeight
        End Get
        Set(ByVal Value As String)
            m_selfWeight = Value
        End Set
    End Property

    Public Property IncludedWeight() As Wghtin
        Get
            Return m_includedWeight
        End Get
        Set(ByVal Value As Wghtin)
            m_includedWeight = Value
        End Set
    End Property

    ''' <summary>
    ''' Center and Accel are classes, so the getter returns the instance itself. Changes made
    ''' through it show up in this Loadcn and anywhere else that holds the same object.
    ''' </summary>
    Public Property CenterOfRotation() As Center
        Get
            Return m_centerOfRotation
        End Get
        Set(ByVal Value As Center)
            m_centerOfRotation = Value
        End Set
    End Property

    Public Property Accelerations() As Accel
        Get
            Return m_accelerations
        End Get
        Set(ByVal Value As Accel)
            m_accelerations = Value
        End Set
    End Property

#Region "Private members"
    Private m_loadcn As String
    Private m_analysisId As String
    Private m_selfWeight As String
    Private m_includedWeight As Wghtin
    Private m_centerOfRotation As Center
    Private m_accelerations As Accel
#End Region
End Class
End Namespace
