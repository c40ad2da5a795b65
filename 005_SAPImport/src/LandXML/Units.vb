' Holds the measurement units declared by a LandXML Units element and turns their attribute text
' into the program's unit enumerations. ReadUnits expects a reader on the Units start tag or
' before its children. It reads forward until the first Metric or Imperial element, records which
' of the two it was, and maps each unit attribute on that one element through a Select Case of
' exact text values. Properties start from field defaults: radians for angles and directions,
' decimal degrees for latitude and longitude, meter for elevation, and the enum's default value
' otherwise. Any attribute that is missing or not listed leaves its default in place.
Imports System.Xml

Namespace LandXML

    ''' <summary>
    ''' Each unit kind has its own field, so diameter, width, height and elevation can differ from
    ''' the linear unit even though they share the LengthUnit enum.
    ''' </summary>
    Public Class Units
        ''' <summary>
        ''' Has no initializer, so UnitSystem keeps the enum's default value until ReadUnits meets a
        ''' Metric or Imperial element.
        ''' </summary>
        Private m_UnitSystem As UnitSystem

        Public Property UnitSystem() As UnitSystem
            Get
                Return m_UnitSystem
            End Get
            Set(ByVal value As UnitSystem)
                m_UnitSystem = value
            End Set
        End Property

        Private m_AreaUnit As AreaUnit

        Public Property AreaUnit() As AreaUnit
            Get
                Return m_AreaUnit
            End Get
            Set(ByVal value As AreaUnit)
                m_AreaUnit = value
            End Set
        End Property

        ''' <summary>
        ''' LinearUnit, DiameterUnit, WidthUnit and HeightUnit share LengthUnit yet start at its
        ''' default member, while ElevationUnit alone is initialized to Meter.
        ''' </summary>
        Private m_LinearUnit As LengthUnit

        Public Property LinearUnit() As LengthUnit
            Get
                Return m_LinearUnit
            End Get
            Set(ByVal value As LengthUnit)
                m_LinearUnit = value
            End Set
        End Property

        Private m_VolumeUnit As VolumeUnit

        Public Property VolumeUnit() As VolumeUnit
            Get
                Return m_VolumeUnit
            End Get
            Set(ByVal value As VolumeUnit)
                m_VolumeUnit = value
            End Set
        End Property

        Private m_TemperatureUnit As TemperatureUnit

        Public Property TemperatureUnit() As TemperatureUnit
            Get
                Return m_TemperatureUnit
            End Get
            Set(ByVal value As TemperatureUnit)
                m_TemperatureUnit = value
            End Set
        End Property

        Private m_PressureUnit As PressureUnit

        Public Property PressureUnit() As PressureUnit
            Get
                Return m_PressureUnit
            End Get
            Set(ByVal value As PressureUnit)
                m_PressureUnit = value
            End Set
        End Property

        Private m_DiameterUnit As LengthUnit

        Public Property DiameterUnit() As LengthUnit
            Get
                Return m_DiameterUnit
            End Get
            Set(ByVal value As LengthUnit)
                m_DiameterUnit = value
            End Set
        End Property

        Private m_WidthUnit As LengthUnit

        Public Property WidthUnit() As LengthUnit
            Get
                Return m_WidthUnit
            End Get
            Set(ByVal value As LengthUnit)
                m_WidthUnit = value
            End Set
        End Property

        Private m_HeightUnit As LengthUnit

        Public Property HeightUnit() As LengthUnit
            Get
                Return m_HeightUnit
            End Get
            Set(ByVal value As LengthUnit)
                m_HeightUnit = value
            End Set
        End Property

        Private m_VelocityUnit As VelocityUnit

        Public Property VelocityUnit() As VelocityUnit
            Get
                Return m_VelocityUnit
            End Get
            Set(ByVal value As VelocityUnit)
                m_VelocityUnit = value
            End Set
        End Property

        Private m_FlowUnit As FlowUnit

        Public Property FlowUnit() As FlowUnit
            Get
                Return m_FlowUnit
            End Get
            Set(ByVal value As FlowUnit)
                m_FlowUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Initialized to radians so a document whose Metric or Imperial element omits angularUnit,
        ''' or that has no such element at all, still reports a definite angle unit.
        ''' </summary>
        Private m_AngularUnit As AngularUnit = AngularUnit.Radians

        Public Property AngularUnit() As AngularUnit
            Get
                Return m_AngularUnit
            End Get
            Set(ByVal value As AngularUnit)
                m_AngularUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Kept apart from AngularUnit because it is read from its own directionUnit attribute, and
        ''' it defaults to radians on the same terms.
        ''' </summary>
        Private m_DirectionUnit As AngularUnit = AngularUnit.Radians

        Public Property DirectionUnit() As AngularUnit
            Get
                Return m_DirectionUnit
            End Get
            Set(ByVal value As AngularUnit)
                m_DirectionUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Uses the separate LatLongUnit enum and defaults to decimal degrees, unlike the two angle
        ''' fields above, which default to radians.
        ''' </summary>
        Private m_LatLongAngularUnit As LatLongUnit = LatLongUnit.DecimalDegrees

        Public Property LatLongAngularUnit() As LatLongUnit
            Get
                Return m_LatLongAngularUnit
            End Get
            Set(ByVal value As LatLongUnit)
                m_LatLongAngularUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to meter regardless of UnitSystem, so an Imperial element without elevationUnit
        ''' still reports meters.
        ''' </summary>
        Private m_ElevationUnit As LengthUnit = LengthUnit.Meter

        Public Property ElevationUnit() As LengthUnit
            Get
                Return m_ElevationUnit
            End Get
            Set(ByVal value As LengthUnit)
                m_ElevationUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Reads forward node by node rather than jumping to a known position, so it works whether
        ''' the reader starts on the Units start tag or just before its first child. It returns in
        ''' one of three ways: after handling the first Metric or Imperial element, on reaching the
        ''' Units end tag, or when Read reports end of input. Only the first of these changes any
        ''' property.
        ''' </summary>
        Public Sub ReadUnits(ByVal reader As XmlReader, ByRef log As ImportLog)
            While reader.Read
                If reader.NodeType = XmlNodeType.Element Then
                    ' Only these two element names trigger the attribute mapping; any other child
                    ' element of Units is passed over without effect, and its attributes are never
                    ' looked at.
                    If reader.Name = "Metric" Or reader.Name = "Imperial" Then
                        'read units in 
                        If reader.Name = "Metric" Then
                            ' UnitSystem comes from the element name, not from an attribute, and
                            ' is set before any unit attribute is read.
                            Me.UnitSystem = UnitSystem.Metric
                        ElseIf reader.Name = "Imperial" Then
                            Me.UnitSystem = UnitSystem.Imperial
                        Else
                            Me.UnitSystem = UnitSystem.Unknown
                        End If

                        'areaUnit

                        'Can be one of:
                        'hectare(10000 m ^ 2) - hectare
                        'squareMeter (m ^ 2) - square meter
                        'squareMillimeter(mm ^ 2) - square millimeter
                        'squareCentimeter(cm ^ 2) - square centimeter
                        'acre(1 / 640 square miles) - acre
                        'squareFoot(foot ^ 2) - square foot
                        'squareInch(inch ^ 2) - square inch
                        'squareMile( mile ^ 2) - square mile
                        Select Case reader.GetAttribute("areaUnit", "")
                            ' GetAttribute returns Nothing for a missing attribute, which equals
                            ' no Case below. Every Select Case in this method therefore leaves its
                            ' property unchanged for absent or unlisted text; for example,
                            ' areaUnit="are" keeps AreaUnit at its prior value.
                            Case "hectare"
                                Me.AreaUnit = AreaUnit.Hectare
                            Case "squareMeter"
                                Me.AreaUnit = AreaUnit.SquareMeter
                            Case "squareMillimeter"
                                Me.AreaUnit = AreaUnit.SquareMillimeter
                            Case "squareCentimeter"
                                Me.AreaUnit = AreaUnit.SquareCentimeter
                            Case "acre"
                                Me.AreaUnit = AreaUnit.Acre
                            Case "squareFoot"
                                Me.AreaUnit = AreaUnit.SquareFoot
                            Case "squareInch"
                                Me.AreaUnit = AreaUnit.SquareInch
                            Case "squareMiles"
                                Me.AreaUnit = AreaUnit.SquareMile

                        End Select

                        'lenear units
                        'Lengths in millimeter (mm), centimeter (cm), meter (m),
                        'kilometer (km), foot (ft), United States survey foot(USSurveyFoot), inch(in), 
                        'or mile (5280 ft approximately equal to 1.60934 km).
                        Select Case reader.GetAttribute("linearUnit", "")
                            ' Matching is on the exact attribute text, so an abbreviation such as
                            ' "m" or a plural such as "meters" matches no Case and keeps the
                            ' earlier LinearUnit.
                            Case "millimeter"
                                Me.LinearUnit = LengthUnit.Millimeter
                            Case "centimeter"
                                Me.LinearUnit = LengthUnit.Centimeter
                            Case "meter"
                                Me.LinearUnit = LengthUnit.Meter
                            Case "kilometer"
                                Me.LinearUnit = LengthUnit.Kilometer
                            Case "foot"
                                Me.LinearUnit = LengthUnit.Foot
                            ' USSurveyFoot is folded into LengthUnit.Foot, the same value as foot,
                            ' so after reading nothing records which of the two feet the file
                            ' used. The same folding is repeated for diameter, width and height.
                            Case "USSurveyFoot"
                                Me.LinearUnit = LengthUnit.Foot
                            Case "inch"
                                Me.LinearUnit = LengthUnit.Inch
                            Case "mile"
                                Me.LinearUnit = LengthUnit.Mile
                        End Select

                        'volumeUnit
                        Select Case reader.GetAttribute("volumeUnit", "")
                            ' Volume texts map one to one onto VolumeUnit members, with the plural
                            ' texts cubicFeet and acreFeet landing on the singular members
                            ' CubicFoot and AcreFoot.
                            Case "cubicMeter"
                                Me.VolumeUnit = VolumeUnit.CubicMeter
                            Case "liter"
                                Me.VolumeUnit = VolumeUnit.Liter
                            Case "hectareMeter"
                                Me.VolumeUnit = VolumeUnit.HectareMeter
                            Case "US_gallon"
                                Me.VolumeUnit = VolumeUnit.USGallon
                            Case "IMP_gallon"
                                Me.VolumeUnit = VolumeUnit.ImperialGallon
                            Case "cubicInch"
                                Me.VolumeUnit = VolumeUnit.CubicInch
                            Case "cubicFeet"
                                Me.VolumeUnit = VolumeUnit.CubicFoot
                            Case "cubicYard"
                                Me.VolumeUnit = VolumeUnit.CubicYard
                            Case "acreFeet"
                                Me.VolumeUnit = VolumeUnit.AcreFoot
                        End Select

                        'temperatureUnit
                        Select Case reader.GetAttribute("temperatureUnit", "")
                            ' Only the three lower-case temperature names are listed; anything
                            ' else keeps the field's default enum value.
                            Case "celsius"
                                Me.TemperatureUnit = TemperatureUnit.Celsius
                            Case "kelvin"
                                Me.TemperatureUnit = TemperatureUnit.Kelvin
                            Case "fahrenheit"
                                Me.TemperatureUnit = TemperatureUnit.Fahrenheit
                        End Select

                        'pressureUnit
                        Select Case reader.GetAttribute("pressureUnit", "")
                            ' Each of the six texts has its own PressureUnit member, so HPA and
                            ' milliBars, or mmHG and millimeterHG, stay distinct values after
                            ' reading, and code that compares PressureUnit has to treat each pair
                            ' itself.
                            Case "HPA"
                                Me.PressureUnit = PressureUnit.HPA
                            Case "milliBars"
                                Me.PressureUnit = PressureUnit.MilliBars
                            Case "mmHG"
                                Me.PressureUnit = PressureUnit.MmHG
                            Case "millimeterHG"
                                Me.PressureUnit = PressureUnit.MillimeterHG
                            Case "inchHG"
                                Me.PressureUnit = PressureUnit.InchHG
                            Case "inHG"
                                Me.PressureUnit = PressureUnit.InHG

                        End Select

                        'diameterUnit
                        Select Case reader.GetAttribute("diameterUnit", "")
                            ' Diameter accepts the same texts as linearUnit except mile, which
                            ' here matches no Case and leaves DiameterUnit unchanged.
                            Case "millimeter"
                                Me.DiameterUnit = LengthUnit.Millimeter
                            Case "centimeter"
                                Me.DiameterUnit = LengthUnit.Centimeter
                            Case "meter"
                                Me.DiameterUnit = LengthUnit.Meter
                            Case "kilometer"
                                Me.DiameterUnit = LengthUnit.Kilometer
                            Case "foot"
                                Me.DiameterUnit = LengthUnit.Foot
                            Case "USSurveyFoot"
                                Me.DiameterUnit = LengthUnit.Foot
                            Case "inch"
                                Me.DiameterUnit = LengthUnit.Inch
                        End Select

                        'widthUnit
                        Select Case reader.GetAttribute("widthUnit", "")
                            ' Width and height, below, repeat the diameter mapping text for text,
                            ' each writing only its own property.
                            Case "millimeter"
                                Me.WidthUnit = LengthUnit.Millimeter
                            Case "centimeter"
                                Me.WidthUnit = LengthUnit.Centimeter
                            Case "meter"
                                Me.WidthUnit = LengthUnit.Meter
                            Case "kilometer"
                                Me.WidthUnit = LengthUnit.Kilometer
                            Case "foot"
                                Me.WidthUnit = LengthUnit.Foot
                            Case "USSurveyFoot"
                                Me.WidthUnit = LengthUnit.Foot
                            Case "inch"
                                Me.WidthUnit = LengthUnit.Inch
                        End Select

                        'heightUnit
                        Select Case reader.GetAttribute("heightUnit", "")
                            Case "millimeter"
                                Me.HeightUnit = LengthUnit.Millimeter
                            Case "centimeter"
                                Me.HeightUnit = LengthUnit.Centimeter
                            Case "meter"
                                Me.HeightUnit = LengthUnit.Meter
                            Case "kilometer"
                                Me.HeightUnit = LengthUnit.Kilometer
                            Case "foot"
                                Me.HeightUnit = LengthUnit.Foot
                            Case "USSurveyFoot"
                                Me.HeightUnit = LengthUnit.Foot
                            Case "inch"
                                Me.HeightUnit = LengthUnit.Inch
                        End Select

                        'velocityUnit
                        'Can be one of: metersPerSecond(m / sec) – metres per second
                        '               kilometersPerHour (km / hr) – kilometres per hour
                        '               feetPerSecond(ft / sec) – feet per second
                        '               milesPerHour(mile / hr) – miles per hour
                        Select Case reader.GetAttribute("velocityUnit", "")
                            ' Each velocity text selects one member; the value is only stored, and
                            ' nothing in this class converts with it.
                            Case "metersPerSecond"
                                Me.VelocityUnit = VelocityUnit.MetersPerSecond
                            Case "kilometersPerHour"
                                Me.VelocityUnit = VelocityUnit.KilometersPerHour
                            Case "feetPerSecond"
                                Me.VelocityUnit = VelocityUnit.FeetPerSecond
                            Case "milesPerHour"
                                Me.VelocityUnit = VelocityUnit.MilesPerHour
                        End Select

                        'flowUnit
                        'cubicMeterSecond(cubic meters / sec) – cubic meters per second
                        'literPerSecond(liters / sec) – liters per second
                        'literPerMinute(liters / min) – liters per minute
                        'US_gallonPerDay(US_gallon / day) – US gallons per day
                        'IMP_gallonPerDay(IMP_gallon / day) – imperial gallons per day
                        'cubicFeetDay(ft^3 / day) – cubic feet per day
                        'US_gallonPerMinute(US_gallon / min) – US gallons per minute
                        'IMP_gallonPerMinute(IMP_gallon / min) – imperial gallons per minute
                        'acreFeetDay(acre feet / day) – acre feet per day
                        'cubicFeetSecond(ft ^ 3 / sec) – cubic feet per second
                        Select Case reader.GetAttribute("flowUnit", "")
                            ' Flow names mix styles, such as cubicMeterSecond without Per and
                            ' literPerSecond with it, and each must match exactly. The enum
                            ' members all spell out Per; for example, cubicFeetDay becomes
                            ' CubicFeetPerDay.
                            Case "cubicMeterSecond"
                                Me.FlowUnit = FlowUnit.CubicMeterSecond
                            Case "literPerSecond"
                                Me.FlowUnit = FlowUnit.LiterPerSecond
                            Case "literPerMinute"
                                Me.FlowUnit = FlowUnit.LiterPerMinute
                            Case "US_gallonPerDay"
                                Me.FlowUnit = FlowUnit.USGallonPerDay
                            Case "IMP_gallonPerDay"
                                Me.FlowUnit = FlowUnit.ImperialGallonPerDay
                            Case "cubicFeetDay"
                                Me.FlowUnit = FlowUnit.CubicFeetPerDay
                            Case "US_gallonPerMinute"
                                Me.FlowUnit = FlowUnit.USGallonPerMinute
                            Case "IMP_gallonPerMinute"
                                Me.FlowUnit = FlowUnit.ImperialGallonPerMinute
                            Case "acreFeetDay"
                                Me.FlowUnit = FlowUnit.AcreFeetPerDay
                            Case "cubicFeetSecond"
                                Me.FlowUnit = FlowUnit.CubicFeetPerSecond
                        End Select

                        'angularUnit
                        Select Case reader.GetAttribute("angularUnit", "")
                            ' Angle texts contain spaces and must match including the single
                            ' space, as in "decimal degrees"; "decimal dd.mm.ss" selects the
                            ' degrees-minutes-seconds member.
                            Case "radians"
                                Me.AngularUnit = AngularUnit.Radians
                            Case "grads"
                                Me.AngularUnit = AngularUnit.Grads
                            Case "decimal degrees"
                                Me.AngularUnit = AngularUnit.DecimalDegrees
                            Case "decimal dd.mm.ss"
                                Me.AngularUnit = AngularUnit.DecimalDegreesMinutesSeconds
                        End Select

                        'directionUnit
                        Select Case reader.GetAttribute("directionUnit", "")
                            ' Uses the same four texts and the same AngularUnit enum as
                            ' angularUnit but writes DirectionUnit, so a file may give angles and
                            ' directions in different units.
                            Case "radians"
                                Me.DirectionUnit = AngularUnit.Radians
                            Case "grads"
                                Me.DirectionUnit = AngularUnit.Grads
                            Case "decimal degrees"
                                Me.DirectionUnit = AngularUnit.DecimalDegrees
                            Case "decimal dd.mm.ss"
                                Me.DirectionUnit = AngularUnit.DecimalDegreesMinutesSeconds
                        End Select


                        'latLongAngularUnit
                        Select Case reader.GetAttribute("latLongAngularUnit", "")
                            ' The same four texts again, mapped onto LatLongUnit members instead
                            ' of AngularUnit.
                            Case "radians"
                                Me.LatLongAngularUnit = LatLongUnit.Radians
                            Case "grads"
                                Me.LatLongAngularUnit = LatLongUnit.Grads
                            Case "decimal degrees"
                                Me.LatLongAngularUnit = LatLongUnit.DecimalDegrees
                            Case "decimal dd.mm.ss"
                                Me.LatLongAngularUnit = LatLongUnit.DecimalDegreesMinutesSeconds
                        End Select


                        'elevationUnit
                        Select Case reader.GetAttribute("elevationUnit", "")
                            ' The elevation texts are feet and miles, not the foot and mile used
                            ' for linearUnit, so elevationUnit="foot" matches nothing and
                            ' ElevationUnit stays meter. Millimeter, centimeter and inch are also
                            ' absent here.
                            Case "meter"
                                Me.ElevationUnit = LengthUnit.Meter
                            Case "kilometer"
                                Me.ElevationUnit = LengthUnit.Kilometer
                            Case "feet"
                                Me.ElevationUnit = LengthUnit.Foot
                            Case "miles"
                                Me.ElevationUnit = LengthUnit.Mile
                        End Select

                        ' Leaving after the first Metric or Imperial element means a second one is
                        ' never read. The reader is left on that element rather than on the Units
                        ' end tag, so the caller has to skip the rest of Units itself.
                        Exit While
                    End If
                ElseIf reader.NodeType = XmlNodeType.EndElement And reader.Name = "Units" Then
                    ' Reached only when Units has no Metric or Imperial child; every property then
                    ' keeps its field default, including UnitSystem.
                    Exit Sub
                End If
            End While
        End Sub
    End Class
End Namespace
