Option Strict On
Option Explicit On

''' <summary>
''' The library's application-wide objects. Each is created on first use, and the model only after
''' its constructor has returned, so the display units it builds later find it here. The first use
''' of this module also reads the screen's DPI scale for xForm.
''' </summary>
Public Module xApplication

    Private m_ObjectModel As ZENLELIX.cStructuralModel
    Private m_Calculator As Global.ZENLELIX.Common.Calculator
    Private m_DisplayUnitSettings As cUnitDisplaySettings

    Sub New()
        xForm.InitializeDPIScale()
    End Sub

    Public Property ObjectModel() As ZENLELIX.cStructuralModel
        Get
            If m_ObjectModel Is Nothing Then m_ObjectModel = New ZENLELIX.cStructuralModel
            Return m_ObjectModel
        End Get
        Set(ByVal value As ZENLELIX.cStructuralModel)
            m_ObjectModel = value
        End Set
    End Property

    Public Property Calculator() As Global.ZENLELIX.Common.Calculator
        Get
            If m_Calculator Is Nothing Then m_Calculator = New Global.ZENLELIX.Common.Calculator
            Return m_Calculator
        End Get
        Set(ByVal value As Global.ZENLELIX.Common.Calculator)
            m_Calculator = value
        End Set
    End Property

    Public Property DisplayUnitSettings() As cUnitDisplaySettings
        Get
            If m_DisplayUnitSettings Is Nothing Then m_DisplayUnitSettings = New cUnitDisplaySettings
            Return m_DisplayUnitSettings
        End Get
        Set(ByVal value As cUnitDisplaySettings)
            m_DisplayUnitSettings = value
        End Set
    End Property

End Module
