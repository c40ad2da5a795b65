' Holds the attribute data of one LandXML Author element, filled by ReadAuthor from the reader's
' current element without moving the reader, so the caller's loop carries on from the same node.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class Author
    Private m_CreatedBy As String
    Private m_CreatedByEmail As String
    Private m_Company As String
    Private m_CompanyURL As String
    Private m_TimeStamp As DateTime

#Region "Properties"
    Public Property CreatedBy() As String
        Get
            Return m_CreatedBy
        End Get
        Set(ByVal value As String)
            m_CreatedBy = value
        End Set
    End Property

    Public Property CreatedByEmail() As String
        Get
            Return m_CreatedByEmail
        End Get
        Set(ByVal value As String)
            m_CreatedByEmail = value
        End Set
    End Property

    Public Property Company() As String
        Get
            Return m_Company
        End Get
        Set(ByVal value As String)
            m_Company = value
        End Set
    End Property

    Public Property CompanyURL() As String
        Get
            Return m_CompanyURL
        End Get
        Set(ByVal value As String)
            m_CompanyURL = value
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
#End Region

    ''' <summary>
    ''' GetAttribute gives Nothing for missing attributes, and they are stored that way; timeStamp
    ''' is the only one converted.
    ''' </summary>
    Public Sub ReadAuthor(ByVal reader As XmlReader)
        m_CreatedBy = reader.GetAttribute("createdBy", "")
        m_CreatedByEmail = reader.GetAttribute("createdByEmail", "")
        m_Company = reader.GetAttribute("company", "")
        m_CompanyURL = reader.GetAttribute("companyURL", "")

        ' Same timeStamp rule as Application: missing or empty keeps the default DateTime, and any
        ' other text is converted implicitly and throws if it is not a date.
        If reader.GetAttribute("timeStamp", "") <> Nothing Then m_TimeStamp = reader.GetAttribute("timeStamp", "")
    End Sub
End Class
End Namespace
