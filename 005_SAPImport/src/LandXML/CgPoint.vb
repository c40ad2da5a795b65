' Loads one LandXML CgPoint element: survey attributes such as order, point type, zone and
' uncertainties, and the point itself. ReadCgPoint reads every attribute while the reader is on
' the CgPoint start tag. Only then does it pass the reader to a new Point's ReadPoint, so all
' attributes are taken before the reader is handed on. CgPointGroup creates these objects and
' collects them.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class CgPoint
    Private m_OID As String
    Private m_SurveyOrder As String
    Private m_PntSurv As SurveyPointType
    Private m_ZoneNumber As Integer
    Private m_SurveyHorizontalOrder As String
    Private m_SurveyVerticalOrder As String
    Private m_LocalUncertainity As Double
    Private m_PositionalUncertainity As Double
    ''' <summary>
    ''' Nothing until ReadCgPoint runs; CgPointGroup.GetPoint reads its Name to match points.
    ''' </summary>
    Private m_Point As Point

#Region "Properties"
    Public Property OID() As String
        Get
            Return m_OID
        End Get
        Set(ByVal value As String)
            m_OID = value
        End Set
    End Property

    Public Property SurveyOrder() As String
        Get
            Return m_SurveyOrder
        End Get
        Set(ByVal value As String)
            m_SurveyOrder = value
        End Set
    End Property

    Public Property PntSurv() As SurveyPointType
        Get
            Return m_PntSurv
        End Get
        Set(ByVal value As SurveyPointType)
            m_PntSurv = value
        End Set
    End Property

    Public Property ZoneNumber() As Integer
        Get
            Return m_ZoneNumber
        End Get
        Set(ByVal value As Integer)
            m_ZoneNumber = value
        End Set
    End Property

    Public Property SurveyHorizontalOrder() As String
        Get
            Return m_SurveyHorizontalOrder
        End Get
        Set(ByVal value As String)
            m_SurveyHorizontalOrder = value
        End Set
    End Property

    Public Property SurveyVerticalOrder() As String
        Get
            Return m_SurveyVerticalOrder
        End Get
        Set(ByVal value As String)
            m_SurveyVerticalOrder = value
        End Set
    End Property

    Public Property LocalUncertainity() As Double
        Get
            Return m_LocalUncertainity
        End Get
        Set(ByVal value As Double)
            m_LocalUncertainity = value
        End Set
    End Property

    Public Property PositionalUncertainity() As Double
        Get
            Return m_PositionalUncertainity
        End Get
        Set(ByVal value As Double)
            m_PositionalUncertainity = value
        End Set
    End Property

    Public Property Point() As Point
        Get
            Return m_Point
        End Get
        Set(ByVal value As Point)
            m_Point = value
        End Set
    End Property
#End Region

    Public Sub ReadCgPoint(ByVal reader As XmlReader)
        m_OID = reader.GetAttribute("oID", "")
        m_SurveyOrder = reader.GetAttribute("surveyOrder", "")
        m_PntSurv = Helper.GetSurveyPointType(reader.GetAttribute("pntSurv", ""))
        ' The attribute string goes through Visual Basic's implicit String-to-Integer conversion,
        ' so a non-numeric zoneNumber throws.
        m_ZoneNumber = reader.GetAttribute("zoneNumber", "")
        m_SurveyHorizontalOrder = reader.GetAttribute("surveyHorizontalOrder", "")
        m_SurveyVerticalOrder = reader.GetAttribute("surveyVerticalOrder", "")
        m_LocalUncertainity = Convert.ToDouble(reader.GetAttribute("localUncertainity", ""), Globalization.CultureInfo.InvariantCulture)
        m_PositionalUncertainity = Convert.ToDouble(reader.GetAttribute("positionalUncertainity", ""), Globalization.CultureInfo.InvariantCulture)

        ' A new Point is made on each read, so calling ReadCgPoint again replaces the earlier
        ' point instead of updating it.
        m_Point = New Point
        m_Point.ReadPoint(reader)
    End Sub
End Class
End Namespace
