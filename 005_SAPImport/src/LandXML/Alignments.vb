Imports System.Xml ' Add this to access the XML parser functionality
Imports SAPImport.LineAlignment

Namespace LandXML


#Region "Alignment Classes"

#Region "Profile Stuff"

#Region "Profile Align Part Abstract class"

    ''' <summary>
    ''' This is an MustInherit class that is intended to be the base class for all profile parts
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class ProfilePart

        ''' <summary>
        ''' the part type of the current profile part
        ''' </summary>
        ''' <remarks></remarks>
        Private m_PartType As ProfilePartType

        ''' <summary>
        ''' Gets or Sets the part type of the current Profile part
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property PartType() As ProfilePartType
            Get
                Return m_PartType
            End Get
            Set(ByVal value As ProfilePartType)
                m_PartType = value
            End Set
        End Property

        Private m_Desc As String
        ''' <summary>
        ''' Gets or Sets the textual description of the current part
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Desc() As String
            Get
                Return m_Desc
            End Get
            Set(ByVal value As String)
                m_Desc = value
            End Set
        End Property

        Private m_Station As Double
        ''' <summary>
        ''' Station of a point on the begining of the current feature
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Station() As Double
            Get
                Return m_Station
            End Get
            Set(ByVal value As Double)
                m_Station = value
            End Set
        End Property

        Private m_Elevation As Double
        ''' <summary>
        ''' Elevation of a point on the begining of the current feature
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Elevation() As Double
            Get
                Return m_Elevation
            End Get
            Set(ByVal value As Double)
                m_Elevation = value
            End Set
        End Property
    End Class

#End Region

#Region "UnSymParaCurve"

    ''' <summary>
    ''' Vertical curve whose incoming and outgoing lengths differ. Station and Elevation come from
    ''' the element text; the two lengths and Desc come from attributes.
    ''' </summary>
    Public Class UnsymParaCurve
        Inherits ProfilePart

        Private m_LengthIn As Double
        Public Property LengthIn() As Double
            Get
                Return m_LengthIn
            End Get
            Set(ByVal value As Double)
                m_LengthIn = value
            End Set
        End Property

        Private m_LengthOut As Double

        Public Property LengthOut() As Double
            Get
                Return m_LengthOut
            End Get
            Set(ByVal value As Double)
                m_LengthOut = value
            End Set
        End Property

        Public Sub New()
            Me.PartType = ProfilePartType.UnsymmetricParabolicCurve
        End Sub

        ''' <summary>
        ''' Expects the reader on the curve's start element. All attributes are read before
        ''' ReadString, because that call moves the reader onto the end tag, after which GetAttribute
        ''' no longer sees them.
        ''' </summary>
        Sub ReadUnsymParaCurve(ByVal reader As XmlReader)
            m_LengthIn = Convert.ToDouble(reader.GetAttribute("lengthIn", ""), Globalization.CultureInfo.InvariantCulture)
            m_LengthOut = Convert.ToDouble(reader.GetAttribute("lengthOut", ""), Globalization.CultureInfo.InvariantCulture)
            Desc = reader.GetAttribute("desc", "")
            Dim line As String = reader.ReadString
            ' The text is split on single spaces only, so the first token must be the station and
            ' the second the elevation: "1250.0 312.75" gives Station 1250.0 and Elevation 312.75.
            ' A leading or doubled space yields an empty token that fails conversion, and fewer
            ' than two tokens throws IndexOutOfRangeException.
            Dim data() As String = line.Split(" "c)

            Station = Convert.ToDouble(data(0), Globalization.CultureInfo.InvariantCulture)
            Elevation = Convert.ToDouble(data(1), Globalization.CultureInfo.InvariantCulture)
        End Sub

    End Class

#End Region

#End Region ' Profile Stuff

#Region "StaEquation"

    ''' <summary>
    ''' Station equation read from attributes only: back station, ahead station, internal station
    ''' and the direction in which stationing increases.
    ''' </summary>
    Public Class StaEquation

        Private m_StaAhead As Double
        Public Property StaAhead() As Double
            Get
                Return m_StaAhead
            End Get
            Set(ByVal value As Double)
                m_StaAhead = value
            End Set
        End Property

        Private m_StaBack As Double
        Public Property StaBack() As Double
            Get
                Return m_StaBack
            End Get
            Set(ByVal value As Double)
                m_StaBack = value
            End Set
        End Property

        Private m_StaInternal As Double
        Public Property StaInternal() As Double
            Get
                Return m_StaInternal
            End Get
            Set(ByVal value As Double)
                m_StaInternal = value
            End Set
        End Property

        Private m_StaIncrement As StationIncrementDirectionType

        Public Property StaIncrement() As StationIncrementDirectionType
            Get
                Return m_StaIncrement
            End Get
            Set(ByVal value As StationIncrementDirectionType)
                m_StaIncrement = value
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


        ''' <summary>
        ''' Reads attributes only and never advances the reader, so the caller stays on the
        ''' StaEquation element and handles any move past it. Text that is not a number in staAhead,
        ''' staBack or staInternal makes Convert.ToDouble throw FormatException.
        ''' </summary>
        Sub ReadStaEquation(ByVal reader As XmlReader)
            m_StaAhead = Convert.ToDouble(reader.GetAttribute("staAhead", ""), Globalization.CultureInfo.InvariantCulture)
            m_StaBack = Convert.ToDouble(reader.GetAttribute("staBack", ""), Globalization.CultureInfo.InvariantCulture)
            m_StaInternal = Convert.ToDouble(reader.GetAttribute("staInternal", ""), Globalization.CultureInfo.InvariantCulture)
            m_StaIncrement = Helper.GetStationIncrementDirectionType(reader.GetAttribute("staIncrement", ""))
            m_Desc = reader.GetAttribute("desc", "")
        End Sub


    End Class

#End Region

#End Region

End Namespace
