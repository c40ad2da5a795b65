' Loads one LandXML Alignment element, covering its attributes, its Start point, coordinate
' geometry, AlignPI list, station equations and profiles. ReadAlignment is called on the Alignment
' start tag and reads the attributes first, while the reader is still there. It then moves through
' the content node by node, handing each recognised child to its own reader class, with the import
' log where that reader takes one. The collections are created with the object and only appended
' to, so repeated elements accumulate. Reading stops at the Alignment end tag.
Imports System.Xml
Imports System.Windows.Forms
Imports System.Globalization

Namespace LandXML
Public Class Alignment
    Private m_Name As String
    Private m_Length As Double
    Private m_StaStart As Double
    Private m_Desc As String
    Private m_OID As String
    Private m_State As StateType
    ''' <summary>
    ''' Stays Nothing unless a Start element is read.
    ''' </summary>
    Private m_Start As Point
    ''' <summary>
    ''' Created up front and reused: every CoordGeom child is read into this one object, so parts
    ''' from several CoordGeom elements end up in a single Parts list.
    ''' </summary>
    Private m_CoordGeom As New CoordGeom
    Private m_AlignPIs As New List(Of AlignPI)
    Private m_StaEquations As New List(Of StaEquation)
    Private m_Profiles As New List(Of Profile)

#Region "Properties"
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property

    Public Property Length() As Double
        Get
            Return m_Length
        End Get
        Set(ByVal value As Double)
            m_Length = value
        End Set
    End Property

    Public Property StaStart() As Double
        Get
            Return m_StaStart
        End Get
        Set(ByVal value As Double)
            m_StaStart = value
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

    Public Property OID() As String
        Get
            Return m_OID
        End Get
        Set(ByVal value As String)
            m_OID = value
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

    Public Property Start() As Point
        Get
            Return m_Start
        End Get
        Set(ByVal value As Point)
            m_Start = value
        End Set
    End Property

    Public Property CoordGeom() As CoordGeom
        Get
            Return m_CoordGeom
        End Get
        Set(ByVal value As CoordGeom)
            m_CoordGeom = value
        End Set
    End Property

    Public Property AlignPIs() As List(Of AlignPI)
        Get
            Return m_AlignPIs
        End Get
        Set(ByVal value As List(Of AlignPI))
            m_AlignPIs = value
        End Set
    End Property

    Public Property StaEquations() As List(Of StaEquation)
        Get
            Return m_StaEquations
        End Get
        Set(ByVal value As List(Of StaEquation))
            m_StaEquations = value
        End Set
    End Property

    Public Property Profiles() As List(Of Profile)
        Get
            Return m_Profiles
        End Get
        Set(ByVal value As List(Of Profile))
            m_Profiles = value
        End Set
    End Property
#End Region

    Public Sub ReadAlignment(ByVal reader As XmlReader, ByRef log As ImportLog)
        m_Name = reader.GetAttribute("name", "")
        ' length and staStart convert to Double, so a value that is not a number throws
        ' here.
        m_Length = Convert.ToDouble(reader.GetAttribute("length", ""), CultureInfo.InvariantCulture)
        m_StaStart = Convert.ToDouble(reader.GetAttribute("staStart", ""), CultureInfo.InvariantCulture)
        m_Desc = reader.GetAttribute("desc", "")
        m_OID = reader.GetAttribute("oID", "")
        m_State = Helper.GetStateType(reader.GetAttribute("state", ""))

        While reader.Read
            If reader.NodeType = XmlNodeType.Element Then
                Select Case reader.Name
                    Case "Start"
                        m_Start = New Point
                        m_Start.ReadPoint(reader)
                    Case "CoordGeom"
                        m_CoordGeom.ReadCoordGeom(reader, log)
                    Case "AlignPIs"
                        'Needs to loop through AlignPI items
                        Dim emptyAlignPIs As Boolean = reader.IsEmptyElement
                        While Not emptyAlignPIs AndAlso reader.Read
                            If reader.NodeType = XmlNodeType.Element Then
                                ' Only AlignPI children are kept; any other element inside
                                ' AlignPIs is passed over.
                                If reader.Name = "AlignPI" Then
                                    Dim alignPI As New AlignPI
                                    alignPI.ReadAlignPI(reader, log)
                                    m_AlignPIs.Add(alignPI)
                                End If
                            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "AlignPIs" Then
                                Exit While
                            End If
                        End While
                    ' Cant, CrossSects and Superelevation are matched but nothing is stored. The
                    ' loop still walks their content node by node rather than skipping it in one
                    ' step.
                    Case "Cant"
                    Case "StaEquation"
                        Dim staEquation As New StaEquation
                        staEquation.ReadStaEquation(reader)
                        m_StaEquations.Add(staEquation)
                    Case "Profile"
                        'Profiles
                        Dim profile As New Profile
                        profile.ReadProfile(reader, log)
                        m_Profiles.Add(profile)
                    Case "CrossSects"
                    Case "Superelevation"
                End Select
            ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "Alignment" Then
                Exit While
            End If
        End While
    End Sub

    ''' <summary>
    ''' Gives the alignment's name as its text form; this is Nothing when the name attribute was
    ''' absent.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_Name
    End Function
End Class
End Namespace
