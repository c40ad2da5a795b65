' Loads a group of alignments: the name, description and state attributes, then each Alignment
' child, read in document order by Alignment.ReadAlignment and appended to Alignments.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class AlignmentGroup
    Private m_Name As String
    Private m_Desc As String
    Private m_State As StateType
    ''' <summary>
    ''' Created with the object, so Alignments is an empty list, not Nothing, when the group has no
    ''' Alignment children.
    ''' </summary>
    Private m_Alignments As New List(Of Alignment)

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

    Public Property State() As StateType
        Get
            Return m_State
        End Get
        Set(ByVal value As StateType)
            m_State = value
        End Set
    End Property

    Public Property Alignments() As List(Of Alignment)
        Get
            Return m_Alignments
        End Get
        Set(ByVal value As List(Of Alignment))
            m_Alignments = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Expects the reader on the group's start tag. The loop ends at an end tag named Alignments.
    ''' Each Alignment reader stops at its own end tag, so an alignment's inner content does not end
    ''' this loop early.
    ''' </summary>
    Public Sub ReadAlignmentGroup(ByVal reader As XmlReader, ByRef log As ImportLog)
        m_Name = reader.GetAttribute("name", "")
        m_Desc = reader.GetAttribute("desc", "")
        m_State = Helper.GetStateType(reader.GetAttribute("state", ""))

        While reader.Read
            If reader.NodeType = XmlNodeType.Element Then
                ' Any other element name inside the group is passed over.
                If reader.Name = "Alignment" Then
                    Dim alignment As New Alignment
                    alignment.ReadAlignment(reader, log)
                    m_Alignments.Add(alignment)
                End If
            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "Alignments" Then
                Exit While
            End If
        End While
    End Sub
End Class
End Namespace
