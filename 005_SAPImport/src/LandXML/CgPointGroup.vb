' Loads a LandXML CgPoints element as a tree: the group's own attributes, its CgPoint entries, and
' any nested CgPoints groups, each read recursively into another CgPointGroup. The attributes are
' read first, while the reader is still on the start tag. GetPoint then searches the finished tree
' by point name.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class CgPointGroup
    Private m_Name As String
    Private m_Desc As String
    Private m_State As StateType
    Private m_Code As String
    Private m_ZoneNumber As Integer
    Private m_DTMAttribute As DTMAttributeType
    ''' <summary>
    ''' Points directly in this group, in document order.
    ''' </summary>
    Private m_CgPoint As New List(Of CgPoint)
    ''' <summary>
    ''' Nested CgPoints groups, not points, despite the name; GetPoint searches them after the
    ''' points above.
    ''' </summary>
    Private m_CgPoints As New List(Of CgPointGroup)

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

    Public Property Code() As String
        Get
            Return m_Code
        End Get
        Set(ByVal value As String)
            m_Code = value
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

    Public Property DTMAttribute() As DTMAttributeType
        Get
            Return m_DTMAttribute
        End Get
        Set(ByVal value As DTMAttributeType)
            m_DTMAttribute = value
        End Set
    End Property

    Public Property CgPoint() As List(Of CgPoint)
        Get
            Return m_CgPoint
        End Get
        Set(ByVal value As List(Of CgPoint))
            m_CgPoint = value
        End Set
    End Property

    Public Property CgPoints() As List(Of CgPointGroup)
        Get
            Return m_CgPoints
        End Get
        Set(ByVal value As List(Of CgPointGroup))
            m_CgPoints = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Reads until the CgPoints end tag, which an empty CgPoints element does not have. A nested
    ''' CgPoints is read recursively and consumes its own end tag, so the outer group does not stop early.
    ''' </summary>
    Public Sub ReadCgPointGroup(ByVal reader As XmlReader, ByRef log As ImportLog)
        m_Name = reader.GetAttribute("name", "")
        m_Desc = reader.GetAttribute("desc", "")
        m_State = Helper.GetStateType(reader.GetAttribute("state", ""))
        m_Code = reader.GetAttribute("code", "")
        ' Implicit String-to-Integer conversion, so a non-numeric zoneNumber throws.
        m_ZoneNumber = reader.GetAttribute("zoneNumber", "")
        m_DTMAttribute = Helper.GetDTMAttributeType(reader.GetAttribute("DTMAttribute", ""))

        If reader.IsEmptyElement Then Exit Sub
        While reader.Read
            If reader.NodeType = XmlNodeType.Element Then
                Select Case reader.Name
                    Case "CgPoint"
                        Dim cgPoint As New CgPoint
                        cgPoint.ReadCgPoint(reader)
                        m_CgPoint.Add(cgPoint)
                    Case "CgPoints"
                        Dim cgPointGroup As New CgPointGroup
                        cgPointGroup.ReadCgPointGroup(reader, log)
                        m_CgPoints.Add(cgPointGroup)
                End Select
            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "CgPoints" Then
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Searches depth first. Points at this level are checked in order, then each nested group in
    ''' order, so a point named A here wins over an A in a nested group. Within the nested groups,
    ''' the first group's whole subtree is searched before the second. Returns Nothing when nothing
    ''' matches, including when both lists are empty.
    ''' </summary>
    Public Function GetPoint(ByVal name As String) As CgPoint
        'Try to find from this level
        For Each cgpoint As CgPoint In m_CgPoint
            If cgpoint.Point.Name = name Then
                Return cgpoint
            End If
        Next

        For Each cgpointGroup As CgPointGroup In m_CgPoints
            ' The recursive call returns Nothing on a miss, so the search moves on to the next
            ' group instead of stopping.
            Dim p As CgPoint = cgpointGroup.GetPoint(name)
            If p IsNot Nothing Then
                Return p
            End If
        Next

        'We didn't find the point
        Return Nothing
    End Function
End Class
End Namespace
