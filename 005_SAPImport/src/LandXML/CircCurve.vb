' Reads a LandXML circular-curve profile element into a ProfilePart tagged CircularCurve: length
' and radius from attributes, and the inherited Station and Elevation from the element text.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class CircCurve
    Inherits ProfilePart

    Private m_Length As Double
    Private m_Radius As Double

    Public Sub New()
        MyBase.New()
        MyBase.PartType = ProfilePartType.CircularCurve
    End Sub

#Region "Properties"
    Public Property Length() As Double
        Get
            Return m_Length
        End Get
        Set(ByVal value As Double)
            m_Length = value
        End Set
    End Property

    Public Property Radius() As Double
        Get
            Return m_Radius
        End Get
        Set(ByVal value As Double)
            m_Radius = value
        End Set
    End Property
#End Region

    Public Sub ReadCircCurve(ByVal reader As XmlReader)
        m_Length = Convert.ToDouble(reader.GetAttribute("length", ""), Globalization.CultureInfo.InvariantCulture)
        m_Radius = Convert.ToDouble(reader.GetAttribute("radius", ""), Globalization.CultureInfo.InvariantCulture)
        Me.Desc = reader.GetAttribute("desc", "")

        Dim stringData As String = reader.ReadString

        Dim CoordArray() As String
        CoordArray = stringData.Split(" ")
        Me.Station = Convert.ToDouble(CoordArray(0), Globalization.CultureInfo.InvariantCulture)
        Me.Elevation = Convert.ToDouble(CoordArray(1), Globalization.CultureInfo.InvariantCulture)
    End Sub
End Class
End Namespace
