' Loads the LandXML Application element, which holds descriptive attributes of the producing
' software plus any Author children. ReadApplication reads the attributes while the reader is on
' the start tag. Unless the element is empty, it then walks forward collecting each Author, read
' by Author.ReadAuthor, until the Application end tag.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class Application
    Private m_Name As String
    Private m_Desc As String
    Private m_Manufacturer As String
    Private m_Version As String
    Private m_manufacturerURL As String
    Private m_TimeStamp As DateTime
    ''' <summary>
    ''' Created with the object and only appended to, so Authors is an empty list when no Author
    ''' element is present.
    ''' </summary>
    Private m_Authors As New List(Of Author)

#Region "Properties"
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public Property Desc() As String
        Get
            Return m_Desc
        End Get
        Set(ByVal value As String)
            m_Desc = value
        End Set
    End Property

    Public Property Manufacturer() As String
        Get
            Return m_Manufacturer
        End Get
        Set(ByVal value As String)
            m_Manufacturer = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return m_Version
        End Get
        Set(ByVal value As String)
            m_Version = value
        End Set
    End Property

    Public Property ManufacturerURL() As String
        Get
            Return m_manufacturerURL
        End Get
        Set(ByVal value As String)
            m_manufacturerURL = value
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

    Public Property Authors() As List(Of Author)
        Get
            Return m_Authors
        End Get
        Set(ByVal value As List(Of Author))
            m_Authors = value
        End Set
    End Property
#End Region

    Public Sub ReadApplication(ByVal reader As XmlReader, ByRef log As ImportLog)
        'Read attributes
        m_Name = reader.GetAttribute("name", "")
        m_Desc = reader.GetAttribute("desc", "")
        m_Manufacturer = reader.GetAttribute("manufacturer", "")
        m_Version = reader.GetAttribute("version", "")
        m_manufacturerURL = reader.GetAttribute("manufacturerURL", "")

        ' Visual Basic treats Nothing as equal to an empty string here, so a missing or empty
        ' timeStamp leaves TimeStamp at its default. Any other text goes through the implicit
        ' String-to-Date conversion, which throws if it cannot be parsed.
        If reader.GetAttribute("timeStamp", "") <> Nothing Then m_TimeStamp = reader.GetAttribute("timeStamp", "")

        ' Author is the only child kept. Other elements are skipped until the Application end tag,
        ' which an empty Application element does not have.
        If reader.IsEmptyElement Then Exit Sub
        While reader.Read
            If reader.NodeType = XmlNodeType.Element Then
                Select Case reader.Name
                    Case "Author"
                        ' Author reads only attributes and leaves the reader on the Author
                        ' element, so this loop continues straight from there; Authors keep
                        ' document order.
                        Dim author As New Author
                        author.ReadAuthor(reader)
                        m_Authors.Add(author)
                End Select
            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "Application" Then
                Exit While
            End If
        End While
    End Sub
End Class
End Namespace
