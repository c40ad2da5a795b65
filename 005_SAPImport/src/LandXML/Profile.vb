' Reads a Profile element: its name, desc, staStart and state attributes, then each ProfAlign
' child, which is built, filled by ProfAlign.ReadProfAlign and appended to the ProfAlign list in
' file order. ReadProfAlign returns on its own end tag, so this loop carries on with the next
' sibling and finishes at the Profile end tag.
Imports SAPImport.LandXML.Helper

Namespace LandXML
    Public Class Profile

#Region "Properties"
        Private m_Name As String
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Private m_Desc As String
        Public Property Desc() As String
            Get
                Return m_Desc
            End Get
            Set(ByVal value As String)
                m_Desc = value
            End Set
        End Property

        Private m_StaStart As Double
        Public Property StaStart() As Double
            Get
                Return m_StaStart
            End Get
            Set(ByVal value As Double)
                m_StaStart = value
            End Set
        End Property

        Private m_State As StateType
        Public Property State() As StateType
            Get
                Return m_State
            End Get
            Set(ByVal value As StateType)
                m_State = value
            End Set
        End Property

        ''' <summary>
        ''' Despite its singular name this is a list: one Profile can hold several ProfAlign
        ''' entries, and it starts empty rather than Nothing.
        ''' </summary>
        Private m_ProfAlign As New List(Of ProfAlign)
        Public Property ProfAlign() As List(Of ProfAlign)
            Get
                Return m_ProfAlign
            End Get
            Set(ByVal value As List(Of ProfAlign))
                m_ProfAlign = value
            End Set
        End Property
#End Region

#Region "Sub-routines"
        Public Sub ReadProfile(ByVal reader As System.Xml.XmlReader, ByRef log As ImportLog)
            ' The reader must be on the Profile start element here, since the attributes are taken
            ' from the current node.
            Me.m_Name = reader.GetAttribute("name", "")
            Me.m_Desc = reader.GetAttribute("desc", "")
            ' Parses the text with the invariant culture, since XML numbers do not follow the
            ' current culture's number format.
            Me.m_StaStart = Convert.ToDouble(reader.GetAttribute("staStart", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_State = GetStateType(reader.GetAttribute("state", ""))

            Do While reader.Read
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Select Case reader.Name
                        Case "ProfSurf"

                        Case "ProfAlign"
                            Dim newProfAlign As New ProfAlign
                            newProfAlign.ReadProfAlign(reader, log)
                            ' Added only after ReadProfAlign returns, so if it throws, the partly
                            ' read alignment is not in the list.
                            Me.m_ProfAlign.Add(newProfAlign)
                    End Select
                ElseIf reader.NodeType = Xml.XmlNodeType.EndElement And reader.Name = "Profile" Then
                    Exit Do
                End If
            Loop
        End Sub
#End Region
    End Class
End Namespace
