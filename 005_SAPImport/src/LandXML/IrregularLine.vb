' Reads an irregular line element into a Line subclass. The attributes go into the inherited Line
' properties plus Source. The child loop then fills the inherited Start and End points in place
' and builds a point list from a PntList2D or PntList3D element. Each child reader leaves the
' reader on its element's end tag, and the loop ends on the IrregularLine end tag.
Imports SAPImport.LandXML.Helper

Namespace LandXML
    Public Class IrregularLine
        Inherits Line

#Region "Properties"

        Private m_Source As String
        Public Property Source() As String
            Get
                Return m_Source
            End Get
            Set(ByVal value As String)
                m_Source = value
            End Set
        End Property

        ''' <summary>
        ''' Stays Nothing unless the element has a PntList2D child; the same holds for PntList3D, so
        ''' a line may carry either, both or neither.
        ''' </summary>
        Private m_PntList2D As PntList2D
        Public Property PntList2D() As PntList2D
            Get
                Return m_PntList2D
            End Get
            Set(ByVal value As PntList2D)
                m_PntList2D = value
            End Set
        End Property

        Private m_PntList3D As PntList3D
        Public Property PntList3D() As PntList3D
            Get
                Return m_PntList3D
            End Get
            Set(ByVal value As PntList3D)
                m_PntList3D = value
            End Set
        End Property

#End Region

#Region "Sub-routines"
        Public Sub New()
            Me.PartType = CoordGeomPartType.IrregularLine
        End Sub

        Public Sub ReadIrregularLine(ByVal reader As System.Xml.XmlReader, ByRef log As ImportLog)
            Me.Name = reader.GetAttribute("name", "")
            Me.Desc = reader.GetAttribute("desc", "")
            Me.State = Helper.GetStateType(reader.GetAttribute("state", ""))
            Me.OID = reader.GetAttribute("oID", "")
            Me.Length = Convert.ToDouble(reader.GetAttribute("length", ""), Globalization.CultureInfo.InvariantCulture)
            Me.StaStart = Convert.ToDouble(reader.GetAttribute("staStart", ""), Globalization.CultureInfo.InvariantCulture)
            Me.Dir = Convert.ToDouble(reader.GetAttribute("dir", ""), Globalization.CultureInfo.InvariantCulture)
            Me.Note = reader.GetAttribute("note", "")
            Me.m_Source = reader.GetAttribute("source", "")

            Do While reader.Read
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Select Case reader.Name
                        Case "Start"
                            Me.StartP.ReadPoint(reader)
                        Case "End"
                            Me.EndP.ReadPoint(reader)
                        Case "PntList2D"
                            ' Each list element gets a new object, so a repeated PntList2D child
                            ' replaces the earlier list rather than adding to it.
                            Me.m_PntList2D = New PntList2D
                            Me.m_PntList2D.ReadPntList2D(reader)
                        Case "PntList3D"
                            Me.m_PntList3D = New PntList3D
                            Me.m_PntList3D.ReadPntList3D(reader)
                    End Select
                ElseIf reader.NodeType = Xml.XmlNodeType.EndElement And reader.Name = "IrregularLine" Then
                    Exit Do
                End If
            Loop
        End Sub

#End Region
    End Class
End Namespace
