' Reads one ProfAlign element into an ordered list of profile parts. After the name, desc and
' state attributes, the loop walks the child elements. For each matching element it creates a PVI,
' ParaCurve, UnsymParaCurve or CircCurve, lets that object read itself and appends it to Parts, so
' Parts follows the file order. Reading ends at the ProfAlign end tag, where the reader is left
' for the caller.
Imports SAPImport.LandXML.Helper

Namespace LandXML
    Public Class ProfAlign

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
        ''' ProfilePart lets the different part kinds share one list in file order; the list is
        ''' created with the instance and ReadProfAlign only appends to it, so reading twice
        ''' accumulates parts.
        ''' </summary>
        Private m_Parts As New List(Of ProfilePart)
        Public Property Parts() As List(Of ProfilePart)
            Get
                Return m_Parts
            End Get
            Set(ByVal value As List(Of ProfilePart))
                m_Parts = value
            End Set
        End Property
#End Region

#Region "Sub-routines"
        Public Sub ReadProfAlign(ByVal reader As System.Xml.XmlReader, ByRef log As ImportLog)
            Me.m_Name = reader.GetAttribute("name", "")
            Me.m_Desc = reader.GetAttribute("desc", "")
            ' Expects the reader on the ProfAlign start element; these attribute reads must come
            ' before the loop's first Read moves off it.
            Me.m_State = GetStateType(reader.GetAttribute("state", ""))

            Do While reader.Read
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Select Case reader.Name
                        ' PVI and ParaCurve read their element's text up to its end tag, so the
                        ' next Read here lands after that element and not inside it.
                        Case "PVI"
                            Dim pviPart As New PVI
                            pviPart.ReadPVI(reader)
                            Me.m_Parts.Add(pviPart)
                        Case "ParaCurve"
                            Dim paraCurvePart As New ParaCurve
                            paraCurvePart.ReadParaCurve(reader)
                            Me.m_Parts.Add(paraCurvePart)
                        Case "UnsymParaCurve"
                            Dim unsymParaCurvePart As New UnsymParaCurve
                            unsymParaCurvePart.ReadUnsymParaCurve(reader)
                            Me.m_Parts.Add(unsymParaCurvePart)
                        Case "CircCurve"
                            Dim circCurvePart As New CircCurve
                            circCurvePart.ReadCircCurve(reader)
                            Me.m_Parts.Add(circCurvePart)
                    End Select
                ElseIf reader.NodeType = Xml.XmlNodeType.EndElement And reader.Name = "ProfAlign" Then
                    Exit Do
                End If
            Loop
        End Sub
#End Region
    End Class
End Namespace
