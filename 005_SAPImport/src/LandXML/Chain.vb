' Reads a LandXML Chain, whose element text lists point names separated by whitespace, into a
' CoordGeomPart whose PartType the constructor sets to Chain. ReadChain takes the inherited name,
' description and state, plus the Chain's own attributes, from the start tag. It then reads the
' element text and splits it into Points. CoordGeom.ReadCoordGeom creates the Chain and calls
' ReadChain when it meets a Chain element.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class Chain
    Inherits CoordGeomPart

    Private m_Code As String
    Private m_PointGeometry As PointGeometryType
    Private m_DTMAttribute As DTMAttributeType
    Private m_TimeStamp As DateTime
    Private m_Role As SurveyRoleType
    Private m_Station As Double
    Private m_Zone As String
    Private m_Status As ObservationStatusType
    ''' <summary>
    ''' Holds the names from the text as plain strings, in order; nothing here looks them up.
    ''' </summary>
    Private m_Points As New List(Of String)

    Public Sub New()
        MyBase.New()
        ' Lets code holding the base CoordGeomPart see that this part is a Chain.
        MyBase.PartType = CoordGeomPartType.Chain
    End Sub

#Region "Properties"
    Public Property Code() As String
        Get
            Return m_Code
        End Get
        Set(ByVal value As String)
            m_Code = value
        End Set
    End Property

    Public Property PointGeometry() As PointGeometryType
        Get
            Return m_PointGeometry
        End Get
        Set(ByVal value As PointGeometryType)
            m_PointGeometry = value
        End Set
    End Property

    Public Property DTMAttribute() As DTMAttributeType
        Get
            Return m_DTMAttribute
        End Get
        Set(ByVal value As DTMAttributeType)
            m_DTMAttribute = value
        End Set
    End Property

    Public Property TimeStamp() As DateTime
        Get
            Return m_TimeStamp
        End Get
        Set(ByVal value As DateTime)
            m_TimeStamp = value
        End Set
    End Property

    Public Property Role() As SurveyRoleType
        Get
            Return m_Role
        End Get
        Set(ByVal value As SurveyRoleType)
            m_Role = value
        End Set
    End Property

    Public Property Station() As Double
        Get
            Return m_Station
        End Get
        Set(ByVal value As Double)
            m_Station = value
        End Set
    End Property

    Public Property Zone() As String
        Get
            Return m_Zone
        End Get
        Set(ByVal value As String)
            m_Zone = value
        End Set
    End Property

    Public Property Status() As ObservationStatusType
        Get
            Return m_Status
        End Get
        Set(ByVal value As ObservationStatusType)
            m_Status = value
        End Set
    End Property

    Public Property Points() As List(Of String)
        Get
            Return m_Points
        End Get
        Set(ByVal value As List(Of String))
            m_Points = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' All attributes are read first, because ReadString moves the reader off the Chain element
    ''' onto its end tag.
    ''' </summary>
    Public Sub ReadChain(ByVal reader As XmlReader)
        ' Name, Desc and State belong to CoordGeomPart and are set through its properties.
        Me.Name = reader.GetAttribute("name", "")
        Me.Desc = reader.GetAttribute("desc", "")
        Me.State = Helper.GetStateType(reader.GetAttribute("state", ""))
        m_Code = reader.GetAttribute("code", "")
        m_PointGeometry = Helper.GetPointGeometryType(reader.GetAttribute("pointGeometry", ""))
        m_DTMAttribute = Helper.GetDTMAttributeType(reader.GetAttribute("DTMAttribute", ""))

        ' A missing or empty timeStamp keeps the default DateTime, because Visual Basic treats
        ' Nothing as equal to an empty string; other text is converted implicitly to Date.
        If reader.GetAttribute("timeStamp", "") <> Nothing Then m_TimeStamp = reader.GetAttribute("timeStamp", "")

        m_Role = Helper.GetSurveyRoleType(reader.GetAttribute("role", ""))
        ' station converts to Double, so a non-numeric value throws.
        m_Station = Convert.ToDouble(reader.GetAttribute("station", ""), Globalization.CultureInfo.InvariantCulture)
        m_Zone = reader.GetAttribute("zone", "")
        m_Status = Helper.GetObservationStatusType(reader.GetAttribute("status", ""))

        ' ReadString gathers the Chain's text content and returns an empty string for an empty
        ' element.
        Dim stringData As String = reader.ReadString

        Dim CoordArray() As String
        ' Splitting on any whitespace drops empty entries. "P1  P2" gives P1 and P2, and empty
        ' text gives no entries. All of them are added in order.
        CoordArray = stringData.Split(DirectCast(Nothing, Char()), System.StringSplitOptions.RemoveEmptyEntries)
        ' Points is appended to, not cleared, so reading twice into one Chain adds the second list
        ' after the first.
        For i As Integer = 0 To CoordArray.Count - 1
            m_Points.Add(CoordArray(i))
        Next
    End Sub
End Class
End Namespace
