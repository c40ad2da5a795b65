' Describes a surveyed point. PointType carries the descriptive attributes a point element may
' have. Point adds north, east and elevation coordinates and ReadPoint, which fills both from an
' XmlReader. ReadPoint takes the attributes first: enumerated values go through Helper, timestamps
' through Visual Basic's implicit string-to-Date conversion, and numbers are parsed with the
' invariant culture. It then parses the element's text as space-separated coordinates. Point
' objects are filled in place, so the timestamps and coordinates that ReadPoint skips keep
' whatever the object held before.
Namespace LandXML
    ''' <summary>
    ''' Cannot be created on its own; Point inherits these properties. Strings start as Nothing,
    ''' numbers as 0 and dates as Date.MinValue.
    ''' </summary>
    Public MustInherit Class PointType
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

        Private m_Code As String
        Public Property Code() As String
            Get
                Return m_Code
            End Get
            Set(ByVal value As String)
                m_Code = value
            End Set
        End Property

        ''' <summary>
        ''' PntRef holds the attribute text as given; ReadPoint does not resolve it, and when the
        ''' element has no text the coordinates are left as they were.
        ''' </summary>
        Private m_PntRef As String
        Public Property PntRef() As String
            Get
                Return m_PntRef
            End Get
            Set(ByVal value As String)
                m_PntRef = value
            End Set
        End Property

        Private m_FeatureRef As String
        Public Property FeatureRef() As String
            Get
                Return m_FeatureRef
            End Get
            Set(ByVal value As String)
                m_FeatureRef = value
            End Set
        End Property

        Private m_PointGeometry As PointGeometryType
        Public Property PointGeometry() As PointGeometryType
            Get
                Return m_PointGeometry
            End Get
            Set(ByVal value As PointGeometryType)
                m_PointGeometry = value
            End Set
        End Property

        Private m_DTMAttribute As DTMAttributeType
        Public Property DTMAttribute() As DTMAttributeType
            Get
                Return m_DTMAttribute
            End Get
            Set(ByVal value As DTMAttributeType)
                m_DTMAttribute = value
            End Set
        End Property

        Private m_TimeStamp As Date
        Public Property TimeStamp() As Date
            Get
                Return m_TimeStamp
            End Get
            Set(ByVal value As Date)
                m_TimeStamp = value
            End Set
        End Property

        Private m_Role As SurveyRoleType
        Public Property Role() As SurveyRoleType
            Get
                Return m_Role
            End Get
            Set(ByVal value As SurveyRoleType)
                m_Role = value
            End Set
        End Property

        Private m_DeterminedTimeStamp As Date
        Public Property DeterminedTimeStamp() As Date
            Get
                Return m_DeterminedTimeStamp
            End Get
            Set(ByVal value As Date)
                m_DeterminedTimeStamp = value
            End Set
        End Property

        Private m_EllipsoidHeight As Double
        Public Property EllipsoidHeight() As Double
            Get
                Return m_EllipsoidHeight
            End Get
            Set(ByVal value As Double)
                m_EllipsoidHeight = value
            End Set
        End Property

        Private m_Latitude As Double
        Public Property Latitude() As Double
            Get
                Return m_Latitude
            End Get
            Set(ByVal value As Double)
                m_Latitude = value
            End Set
        End Property

        Private m_Longitude As Double
        Public Property Longitude() As Double
            Get
                Return m_Longitude
            End Get
            Set(ByVal value As Double)
                m_Longitude = value
            End Set
        End Property

        Private m_Zone As String
        Public Property Zone() As String
            Get
                Return m_Zone
            End Get
            Set(ByVal value As String)
                m_Zone = value
            End Set
        End Property

        Private m_NorthingStdError As Double
        Public Property NorthingStdError() As Double
            Get
                Return m_NorthingStdError
            End Get
            Set(ByVal value As Double)
                m_NorthingStdError = value
            End Set
        End Property

        Private m_EastingStdError As Double
        Public Property EastingStdError() As Double
            Get
                Return m_EastingStdError
            End Get
            Set(ByVal value As Double)
                m_EastingStdError = value
            End Set
        End Property

        Private m_ElevationStdError As Double
        Public Property ElevationStdError() As Double
            Get
                Return m_ElevationStdError
            End Get
            Set(ByVal value As Double)
                m_ElevationStdError = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds the coordinates, which come from the element's text rather than its attributes.
    ''' </summary>
    Public Class Point
        Inherits PointType

        Private m_North As Double
        Public Property North() As Double
            Get
                Return m_North
            End Get
            Set(ByVal value As Double)
                m_North = value
            End Set
        End Property

        Private m_East As Double
        Public Property East() As Double
            Get
                Return m_East
            End Get
            Set(ByVal value As Double)
                m_East = value
            End Set
        End Property

        Private m_Elevation As Double
        Public Property Elevation() As Double
            Get
                Return m_Elevation
            End Get
            Set(ByVal value As Double)
                m_Elevation = value
            End Set
        End Property

#Region "Sub-routines"
        ''' <summary>
        ''' Expects the reader on the point's start element. Every attribute is read before
        ''' ReadString, because that call moves the reader onto the end tag and the attributes are
        ''' gone. On return the reader is on the end tag (or still on an empty element), so the
        ''' caller's next Read reaches the node after it.
        ''' </summary>
        Public Sub ReadPoint(ByVal reader As System.Xml.XmlReader)
            ' GetAttribute returns Nothing for an absent attribute, so each string property is
            ' Nothing, not an empty string, when the file leaves it out.
            Me.Name = reader.GetAttribute("name", "")
            Me.Desc = reader.GetAttribute("desc", "")
            Me.Code = reader.GetAttribute("code", "")
            Me.State = Helper.GetStateType(reader.GetAttribute("state", ""))
            Me.PntRef = reader.GetAttribute("pntRef", "")
            Me.FeatureRef = reader.GetAttribute("featureRef", "")
            Me.PointGeometry = Helper.GetPointGeometryType(reader.GetAttribute("pointGeometry", ""))
            Me.DTMAttribute = Helper.GetDTMAttributeType(reader.GetAttribute("DTMAttribute", ""))
            ' In Visual Basic a string compared with Nothing by <> is treated as empty, so this
            ' test skips both a missing and an empty timeStamp; when it passes, the text is
            ' converted to Date implicitly and throws if it is not a date.
            If reader.GetAttribute("timeStamp", "") <> Nothing Then _
                Me.TimeStamp = reader.GetAttribute("timeStamp", "")
            ' Role, like State, PointGeometry and DTMAttribute above, is passed to Helper as raw
            ' attribute text, including Nothing when the attribute is missing.
            Me.Role = Helper.GetSurveyRoleType(reader.GetAttribute("role", ""))
            ' Same rule as timeStamp: without the attribute the property keeps its earlier value,
            ' which is Date.MinValue on a new point.
            If reader.GetAttribute("determinedTimeStamp", "") <> Nothing Then
                Me.DeterminedTimeStamp = reader.GetAttribute("determinedTimeStamp", "")
            End If
            ' Numeric attributes are parsed with the invariant culture, since XML numbers do not
            ' follow the current culture's number format. Text that does not parse throws.
            Me.EllipsoidHeight = Convert.ToDouble(reader.GetAttribute("ellipsoidHeight", ""), Globalization.CultureInfo.InvariantCulture)
            Me.Latitude = Convert.ToDouble(reader.GetAttribute("latitude", ""), Globalization.CultureInfo.InvariantCulture)
            Me.Longitude = Convert.ToDouble(reader.GetAttribute("longitude", ""), Globalization.CultureInfo.InvariantCulture)
            Me.Zone = reader.GetAttribute("zone", "")
            Me.NorthingStdError = Convert.ToDouble(reader.GetAttribute("northingStdError", ""), Globalization.CultureInfo.InvariantCulture)
            Me.EastingStdError = Convert.ToDouble(reader.GetAttribute("eastingStdError", ""), Globalization.CultureInfo.InvariantCulture)
            Me.ElevationStdError = Convert.ToDouble(reader.GetAttribute("elevationStdError", ""), Globalization.CultureInfo.InvariantCulture)

            Dim coord As String = reader.ReadString
            ' A point given only by pntRef has no text; ImportLandXML looks it up by name.
            If Trim(coord) = "" Then Return
            Dim temp() As String = coord.Split(" ")
            ' Only temp(0) and temp(1) are required; a single value with no blank makes temp(1)
            ' throw IndexOutOfRangeException.
            Me.m_North = Convert.ToDouble(temp(0), Globalization.CultureInfo.InvariantCulture)
            Me.m_East = Convert.ToDouble(temp(1), Globalization.CultureInfo.InvariantCulture)
            ' Elevation is set only for exactly three values; with two it keeps its previous
            ' value, 0 on a new point, and a fourth value also leaves it untouched.
            If temp.Count = 3 Then
                Me.m_Elevation = Convert.ToDouble(temp(2), Globalization.CultureInfo.InvariantCulture)
            End If
        End Sub
#End Region
    End Class
End Namespace
