' Loads a LandXML CoordGeom element: its name, description, state and oID attributes, then its
' geometry children in document order into one Parts list of the shared base CoordGeomPart. Each
' Line, IrregularLine, Curve, Spiral or Chain element goes to a new object of that class, which
' reads it and is then appended. The import log goes to every one of those readers except Chain's.
' Reading stops at the CoordGeom end tag.
Imports System.Xml
Imports System.Windows.Forms

Namespace LandXML
Public Class CoordGeom
    Private m_Name As String
    Private m_Desc As String
    Private m_State As StateType
    Private m_OID As String
    ''' <summary>
    ''' Appended to on every read and never cleared, so an Alignment that reads several CoordGeom
    ''' elements into one CoordGeom collects all their parts here.
    ''' </summary>
    Private m_Parts As New List(Of CoordGeomPart)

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

    Public Property OID() As String
        Get
            Return m_OID
        End Get
        Set(ByVal value As String)
            m_OID = value
        End Set
    End Property

    Public Property Parts() As List(Of CoordGeomPart)
        Get
            Return m_Parts
        End Get
        Set(ByVal value As List(Of CoordGeomPart))
            m_Parts = value
        End Set
    End Property
#End Region

    Public Sub ReadCoordGeom(ByVal reader As XmlReader, ByRef log As ImportLog)
        m_Name = reader.GetAttribute("name", "")
        m_Desc = reader.GetAttribute("desc", "")
        m_State = Helper.GetStateType(reader.GetAttribute("state", ""))
        m_OID = reader.GetAttribute("oID", "")

        While reader.Read
            If reader.NodeType = XmlNodeType.Element Then
                ' Unlisted element names are passed over; the loop still visits their inner nodes
                ' one at a time.
                Select Case reader.Name
                    Case "Line"
                        Dim line As New Line
                        line.ReadLine(reader, log)
                        m_Parts.Add(line)
                    Case "IrregularLine"
                        Dim irregularLine As New IrregularLine
                        irregularLine.ReadIrregularLine(reader, log)
                        m_Parts.Add(irregularLine)
                    Case "Curve"
                        Dim curve As New Curve
                        curve.ReadCurve(reader, log)
                        m_Parts.Add(curve)
                    Case "Spiral"
                        Dim spiral As New Spiral
                        spiral.ReadSpiral(reader, log)
                        m_Parts.Add(spiral)
                    Case "Chain"
                        Dim chain As New Chain
                        chain.ReadChain(reader)
                        m_Parts.Add(chain)
                End Select
            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "CoordGeom" Then
                ' Stopping on this end tag returns control to the caller with the reader on the
                ' CoordGeom end tag.
                Exit While
            End If
        End While
    End Sub
End Class
End Namespace
