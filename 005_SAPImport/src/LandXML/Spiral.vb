' Holds one spiral transition element of the coordinate geometry read from LandXML: its scalar
' attributes, its rotation and spiral kind, and three points. ReadSpiral is the single entry
' point. It expects an XmlReader on the Spiral start tag and copies every attribute into the
' fields first. It then walks the child elements and hands the Start, PI and End elements to the
' matching Point objects that the constructor allocated. The properties expose the fields directly
' with no checks, so any value set after reading overwrites what came from the file.
Namespace LandXML
    ''' <summary>
    ''' Adds to the members inherited from CoordGeomPart, whose Name, Desc and State are filled by
    ''' ReadSpiral alongside this class's own fields.
    ''' </summary>
    Public Class Spiral
        Inherits CoordGeomPart
        Private m_Length As Double
        Private m_RadiusEnd As Double
        Private m_RadiusStart As Double
        Private m_Rot As RotationDirection
        Private m_SpiType As SpiralType
        Private m_Chord As Double
        Private m_Constant As Double
        Private m_DirEnd As Double
        Private m_DirStart As Double
        Private m_Theta As Double
        Private m_TotalY As Double
        Private m_TotalX As Double
        Private m_StaStart As Double
        Private m_TanLong As Double
        Private m_TanShort As Double
        Private m_OID As String
        Private m_StartP As Point
        Private m_EndP As Point
        Private m_PI As Point

        ''' <summary>
        ''' PartType is fixed here so code holding a CoordGeomPart can tell a spiral from other
        ''' parts. The three points are allocated up front because ReadSpiral calls ReadPoint on
        ''' them in place rather than creating new ones.
        ''' </summary>
        Public Sub New()
            Me.PartType = CoordGeomPartType.Spiral
            m_StartP = New Point
            m_EndP = New Point
            m_PI = New Point
        End Sub


        Property Length() As Double
            Get
                Return m_Length
            End Get
            Set(ByVal Value As Double)
                m_Length = Value
            End Set
        End Property
        Property RadiusEnd() As Double
            Get
                Return m_RadiusEnd
            End Get
            Set(ByVal Value As Double)
                m_RadiusEnd = Value
            End Set
        End Property
        Property RadiusStart() As Double
            Get
                Return m_RadiusStart
            End Get
            Set(ByVal Value As Double)
                m_RadiusStart = Value
            End Set
        End Property
        Property Rot() As RotationDirection
            Get
                Return m_Rot
            End Get
            Set(ByVal Value As RotationDirection)
                m_Rot = Value
            End Set
        End Property
        Property SpiType() As SpiralType
            Get
                Return m_SpiType
            End Get
            Set(ByVal Value As SpiralType)
                m_SpiType = Value
            End Set
        End Property
        Property Chord() As Double
            Get
                Return m_Chord
            End Get
            Set(ByVal Value As Double)
                m_Chord = Value
            End Set
        End Property
        Property Constant() As Double
            Get
                Return m_Constant
            End Get
            Set(ByVal Value As Double)
                m_Constant = Value
            End Set
        End Property
        Property DirEnd() As Double
            Get
                Return m_DirEnd
            End Get
            Set(ByVal Value As Double)
                m_DirEnd = Value
            End Set
        End Property
        Property DirStart() As Double
            Get
                Return m_DirStart
            End Get
            Set(ByVal Value As Double)
                m_DirStart = Value
            End Set
        End Property
        Property Theta() As Double
            Get
                Return m_Theta
            End Get
            Set(ByVal Value As Double)
                m_Theta = Value
            End Set
        End Property
        Property TotalY() As Double
            Get
                Return m_TotalY
            End Get
            Set(ByVal Value As Double)
                m_TotalY = Value
            End Set
        End Property
        Property TotalX() As Double
            Get
                Return m_TotalX
            End Get
            Set(ByVal Value As Double)
                m_TotalX = Value
            End Set
        End Property
        Property StaStart() As Double
            Get
                Return m_StaStart
            End Get
            Set(ByVal Value As Double)
                m_StaStart = Value
            End Set
        End Property
        Property TanLong() As Double
            Get
                Return m_TanLong
            End Get
            Set(ByVal Value As Double)
                m_TanLong = Value
            End Set
        End Property
        Property TanShort() As Double
            Get
                Return m_TanShort
            End Get
            Set(ByVal Value As Double)
                m_TanShort = Value
            End Set
        End Property
        Property OID() As String
            Get
                Return m_OID
            End Get
            Set(ByVal Value As String)
                m_OID = Value
            End Set
        End Property
        ''' <summary>
        ''' The setter swaps the whole Point object, and ReadSpiral reads into whichever objects
        ''' StartP, PI and EndP hold at that moment, so they must not be Nothing when it runs.
        ''' </summary>
        Property StartP() As Point
            Get
                Return m_StartP
            End Get
            Set(ByVal Value As Point)
                m_StartP = Value
            End Set
        End Property
        Property EndP() As Point
            Get
                Return m_EndP
            End Get
            Set(ByVal Value As Point)
                m_EndP = Value
            End Set
        End Property
        Property PI() As Point
            Get
                Return m_PI
            End Get
            Set(ByVal Value As Point)
                m_PI = Value
            End Set
        End Property

        ''' <summary>
        ''' Precondition: the reader sits on the Spiral start tag, because GetAttribute only sees
        ''' that element's attributes while positioned there, which is why all attributes are read
        ''' before the first Read call. On return the reader is on the Spiral end tag, or at end of
        ''' input if none was found.
        ''' </summary>
        Public Sub ReadSpiral(ByVal reader As Xml.XmlReader, ByRef log As ImportLog)
            Name = reader.GetAttribute("name", "")
            Desc = reader.GetAttribute("desc", "")
            State = Helper.GetStateType(reader.GetAttribute("state", ""))
            m_Length = Convert.ToDouble(reader.GetAttribute("length", ""), Globalization.CultureInfo.InvariantCulture)
            ' Radii are passed to Helper.CheckForInfinityValue rather than converted directly
            ' like the other values, since a spiral end that joins a tangent has no finite radius.
            m_RadiusEnd = Helper.CheckForInfinityValue(reader.GetAttribute("radiusEnd", ""))
            m_RadiusStart = Helper.CheckForInfinityValue(reader.GetAttribute("radiusStart", ""))
            m_Rot = Helper.GetRotationDirection(reader.GetAttribute("rot", ""))
            m_SpiType = Helper.GetSpiralType(reader.GetAttribute("spiType", ""))
            ' Each conversion throws FormatException on text that is not a number,
            ' which stops the whole read.
            m_Chord = Convert.ToDouble(reader.GetAttribute("chord", ""), Globalization.CultureInfo.InvariantCulture)
            m_Constant = Convert.ToDouble(reader.GetAttribute("constant", ""), Globalization.CultureInfo.InvariantCulture)
            m_DirEnd = Convert.ToDouble(reader.GetAttribute("dirEnd", ""), Globalization.CultureInfo.InvariantCulture)
            m_DirStart = Convert.ToDouble(reader.GetAttribute("dirStart", ""), Globalization.CultureInfo.InvariantCulture)
            m_Theta = Convert.ToDouble(reader.GetAttribute("theta", ""), Globalization.CultureInfo.InvariantCulture)
            m_TotalY = Convert.ToDouble(reader.GetAttribute("totalY", ""), Globalization.CultureInfo.InvariantCulture)
            m_TotalX = Convert.ToDouble(reader.GetAttribute("totalX", ""), Globalization.CultureInfo.InvariantCulture)
            m_StaStart = Convert.ToDouble(reader.GetAttribute("staStart", ""), Globalization.CultureInfo.InvariantCulture)
            m_TanLong = Convert.ToDouble(reader.GetAttribute("tanLong", ""), Globalization.CultureInfo.InvariantCulture)
            m_TanShort = Convert.ToDouble(reader.GetAttribute("tanShort", ""), Globalization.CultureInfo.InvariantCulture)
            ' oID is kept as text and stays Nothing when the attribute is absent.
            m_OID = reader.GetAttribute("oID", "")

            ' Child elements other than Start, PI and End match no Case and are skipped, and the
            ' end tags of those children fall through both branches, so only the Spiral end tag
            ' stops the loop. If Read reaches end of input first, the loop simply ends.
            While reader.Read()
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    Select Case reader.Name
                        Case "Start"
                            StartP.ReadPoint(reader)

                        Case "PI"
                            PI.ReadPoint(reader)

                        Case "End"
                            EndP.ReadPoint(reader)

                    End Select
                ElseIf reader.NodeType = Xml.XmlNodeType.EndElement And reader.Name = "Spiral" Then
                    ' Returning here leaves the reader on the Spiral end tag, so the caller's next
                    ' Read moves to whatever follows the spiral.
                    Exit Sub

                End If


            End While
        End Sub

    End Class
End Namespace
