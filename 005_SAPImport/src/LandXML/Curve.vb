' Holds one curve from a coordinate geometry element and fills itself from an XmlReader positioned
' on that element. ReadCurve first copies every attribute of the start element into the fields.
' Numbers are converted with the invariant culture and enumerated values go through Helper. It
' then reads forward through the child elements and hands each Start, Center, End and PI element
' to Point.ReadPoint. ReadPoint leaves the reader on the point's end tag, so the loop's next Read
' moves past that point; the loop stops at the Curve end tag and leaves the reader there for the
' caller.
Imports SAPImport.LandXML.Helper

Namespace LandXML
    Public Class Curve
        Inherits CoordGeomPart

#Region "Properties"
        Private m_Rot As RotationDirection
        Public Property Rot() As RotationDirection
            Get
                Return m_Rot
            End Get
            Set(ByVal value As RotationDirection)
                m_Rot = value
            End Set
        End Property

        Private m_Chord As Double
        Public Property Chord() As Double
            Get
                Return m_Chord
            End Get
            Set(ByVal value As Double)
                m_Chord = value
            End Set
        End Property

        Private m_CrvType As CurveType
        Public Property CrvType() As CurveType
            Get
                Return m_CrvType
            End Get
            Set(ByVal value As CurveType)
                m_CrvType = value
            End Set
        End Property

        Private m_Delta As Double
        Public Property Delta() As Double
            Get
                Return m_Delta
            End Get
            Set(ByVal value As Double)
                m_Delta = value
            End Set
        End Property

        Private m_DirEnd As Double
        Public Property DirEnd() As Double
            Get
                Return m_DirEnd
            End Get
            Set(ByVal value As Double)
                m_DirEnd = value
            End Set
        End Property

        Private m_DirStart As Double
        Public Property DirStart() As Double
            Get
                Return m_DirStart
            End Get
            Set(ByVal value As Double)
                m_DirStart = value
            End Set
        End Property

        Private m_External As Double
        Public Property External() As Double
            Get
                Return m_External
            End Get
            Set(ByVal value As Double)
                m_External = value
            End Set
        End Property

        Private m_Length As Double
        Public Property Length() As Double
            Get
                Return m_Length
            End Get
            Set(ByVal value As Double)
                m_Length = value
            End Set
        End Property

        Private m_MidOrd As Double
        Public Property MidOrd() As Double
            Get
                Return m_MidOrd
            End Get
            Set(ByVal value As Double)
                m_MidOrd = value
            End Set
        End Property

        Private m_Radius As Double
        Public Property Radius() As Double
            Get
                Return m_Radius
            End Get
            Set(ByVal value As Double)
                m_Radius = value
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

        Private m_Tangent As Double
        Public Property Tangent() As Double
            Get
                Return m_Tangent
            End Get
            Set(ByVal value As Double)
                m_Tangent = value
            End Set
        End Property

        Private m_OID As String
        Public Property OID() As String
            Get
                Return m_OID
            End Get
            Set(ByVal value As String)
                m_OID = value
            End Set
        End Property

        Private m_Note As String
        Public Property Note() As String
            Get
                Return m_Note
            End Get
            Set(ByVal value As String)
                m_Note = value
            End Set
        End Property

        ''' <summary>
        ''' Created with the object, like CenterP and EndP, so ReadCurve can fill it in place and
        ''' callers can read it even when the file has no Start element; its coordinates then stay
        ''' at 0.
        ''' </summary>
        Private m_StartP As New Point
        Public Property StartP() As Point
            Get
                Return m_StartP
            End Get
            Set(ByVal value As Point)
                m_StartP = value
            End Set
        End Property

        Private m_CenterP As New Point
        Public Property CenterP() As Point
            Get
                Return m_CenterP
            End Get
            Set(ByVal value As Point)
                m_CenterP = value
            End Set
        End Property

        Private m_EndP As New Point
        Public Property EndP() As Point
            Get
                Return m_EndP
            End Get
            Set(ByVal value As Point)
                m_EndP = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the other three points, PI starts as Nothing and is only created when a PI child
        ''' element is read, so callers must check it before use.
        ''' </summary>
        Private m_PI As Point
        Public Property PI() As Point
            Get
                Return m_PI
            End Get
            Set(ByVal value As Point)
                m_PI = value
            End Set
        End Property
#End Region

#Region "Sub-routines"
        ''' <summary>
        ''' Sets the inherited PartType to Curve, the value that marks this subclass among
        ''' CoordGeomPart objects.
        ''' </summary>
        Public Sub New()
            Me.PartType = CoordGeomPartType.Curve
        End Sub

        ''' <summary>
        ''' Expects the reader on the Curve start element, since the attribute reads below look at
        ''' the current node; once the child loop moves the reader away, the attributes can no
        ''' longer be read.
        ''' </summary>
        Public Sub ReadCurve(ByVal reader As System.Xml.XmlReader, ByRef log As ImportLog)
            Me.Name = reader.GetAttribute("name", "")
            Me.Desc = reader.GetAttribute("desc", "")
            Me.State = Helper.GetStateType(reader.GetAttribute("state", ""))
            Me.m_Rot = Helper.GetRotationDirection(reader.GetAttribute("rot", ""))
            Me.m_Chord = Convert.ToDouble(reader.GetAttribute("chord", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_CrvType = Helper.GetCurveType(reader.GetAttribute("crvType", ""))
            Me.m_Delta = Convert.ToDouble(reader.GetAttribute("delta", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_DirEnd = Convert.ToDouble(reader.GetAttribute("dirEnd", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_DirStart = Convert.ToDouble(reader.GetAttribute("dirStart", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_External = Convert.ToDouble(reader.GetAttribute("external", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_Length = Convert.ToDouble(reader.GetAttribute("length", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_MidOrd = Convert.ToDouble(reader.GetAttribute("midOrd", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_Radius = Convert.ToDouble(reader.GetAttribute("radius", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_StaStart = Convert.ToDouble(reader.GetAttribute("staStart", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_Tangent = Convert.ToDouble(reader.GetAttribute("tangent", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_OID = reader.GetAttribute("oID", "")
            Me.m_Note = reader.GetAttribute("note", "")

            ' Each Read advances one node through the Curve's descendants; elements are matched by
            ' name at any depth, and any other element or text is passed over.
            Do While reader.Read
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Select Case reader.Name
                        ' Start, Center and End are filled in place in existing objects, so a
                        ' repeated Start overwrites the first one's attributes, and its
                        ' coordinates only where the new element has text.
                        Case "Start"
                            ' ReadPoint reads the point element up to its end tag.
                            Me.m_StartP.ReadPoint(reader)
                        Case "Center"
                            Me.m_CenterP.ReadPoint(reader)
                        Case "End"
                            Me.m_EndP.ReadPoint(reader)
                        Case "PI"
                            ' A fresh Point is made for each PI element, so a second PI replaces
                            ' the first instead of merging into it.
                            Me.m_PI = New Point
                            Me.m_PI.ReadPoint(reader)
                    End Select
                ElseIf reader.NodeType = Xml.XmlNodeType.EndElement And reader.Name = "Curve" Then
                    Exit Do
                End If
            Loop
        End Sub
#End Region
    End Class
End Namespace
