Imports SAPImport.LandXML.Helper

Namespace LandXML
    ''' <summary>
    ''' Holds one straight segment of coordinate geometry; Name, Desc, State and PartType come from
    ''' CoordGeomPart, and ReadLine fills every other field from a LandXML Line element.
    ''' </summary>
    Public Class Line
        Inherits CoordGeomPart

#Region "Properties"

        Private m_OID As String
        Public Property OID() As String
            Get
                Return m_OID
            End Get
            Set(ByVal value As String)
                m_OID = value
            End Set
        End Property

        ''' <summary>
        ''' Taken as written from the length attribute; it is never recomputed from StartP and EndP,
        ''' so the two can disagree.
        ''' </summary>
        Private m_Length As Double
        Public Property Length() As Double
            Get
                Return m_Length
            End Get
            Set(ByVal value As Double)
                m_Length = value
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


        ''' <summary>
        ''' Stored as the raw number from the dir attribute, with no unit or angle conversion here.
        ''' </summary>
        Private m_Dir As Double
        Public Property Dir() As Double
            Get
                Return m_Dir
            End Get
            Set(ByVal value As Double)
                m_Dir = value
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
        ''' Created at construction, so ReadLine and IrregularLine can call ReadPoint on it
        ''' directly.
        ''' </summary>
        Private m_StartP As New Point
        Public Property StartP() As Point
            Get
                Return m_StartP
            End Get
            Set(ByVal value As Point)
                ' ReadLine calls ReadPoint on this object directly, so setting it to Nothing makes
                ' a later ReadLine throw when it meets a Start child.
                m_StartP = value
            End Set
        End Property


        ''' <summary>
        ''' Like StartP, if no End child is read this stays the Point created at construction.
        ''' </summary>
        Private m_EndP As New Point
        Public Property EndP() As Point
            Get
                Return m_EndP
            End Get
            Set(ByVal value As Point)
                m_EndP = value
            End Set
        End Property


#End Region

#Region "Sub-routines"
        Public Sub New()
            ' Set once here, so code holding only a CoordGeomPart can recognise this instance as a
            ' Line.
            Me.PartType = CoordGeomPartType.Line
        End Sub

        ''' <summary>
        ''' Expects the reader on the Line start element. Attributes are read before the first Read
        ''' moves off it. A missing numeric attribute becomes 0, while an empty or unparsable one
        ''' throws. Returns with the reader on the Line end tag, or at end of input if that tag
        ''' never comes.
        ''' </summary>
        Public Sub ReadLine(ByVal reader As System.Xml.XmlReader, ByRef log As ImportLog)
            ' GetAttribute returns Nothing for an absent attribute, so Name, Desc, OID and Note
            ' stay Nothing rather than empty.
            Me.Name = reader.GetAttribute("name", "")
            Me.Desc = reader.GetAttribute("desc", "")
            Me.State = Helper.GetStateType(reader.GetAttribute("state", ""))

            Me.m_OID = reader.GetAttribute("oID", "")
            ' InvariantCulture makes "12.5" parse as 12.5 even on a machine whose locale uses a
            ' comma as decimal separator.
            Me.m_Length = Convert.ToDouble(reader.GetAttribute("length", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_StaStart = Convert.ToDouble(reader.GetAttribute("staStart", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_Dir = Convert.ToDouble(reader.GetAttribute("dir", ""), Globalization.CultureInfo.InvariantCulture)
            Me.m_Note = reader.GetAttribute("note", "")

            ' Each Read advances one node, so text, comments and any child element other than
            ' Start or End are passed over.
            Do While reader.Read
                If reader.NodeType = Xml.XmlNodeType.Element Then
                    ' reader.Name includes any namespace prefix, so a prefixed element such as
                    ' lx:Start matches neither case.
                    Select Case reader.Name
                        Case "Start"
                            Me.m_StartP.ReadPoint(reader)
                        Case "End"
                            Me.m_EndP.ReadPoint(reader)
                    End Select
                ElseIf reader.NodeType = Xml.XmlNodeType.EndElement And reader.Name = "Line" Then
                    ' Leaving on the end tag lets the caller's next Read move to the node after
                    ' this Line.
                    Exit Do
                End If
            Loop
        End Sub

#End Region
    End Class
End Namespace
