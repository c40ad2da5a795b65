' Groups the enumerations used for LandXML values in their own namespace, so names such as
' TemperatureUnit do not clash with the top-level enumerations. None of them sets explicit values,
' so each first member is 0 and the later members count up by one. That first member is what an
' unassigned field of the type holds, which is Unknown in most of these types.
Namespace LandXML
    ''' <summary>
    ''' AngularUnit and LatLongUnit list the same members in the same order, so casting a value
    ''' between them by its integer keeps its meaning; for example, DecimalDegrees is 3 in both.
    ''' </summary>
    Public Enum AngularUnit
        Unknown
        Radians
        Grads
        DecimalDegrees
        DecimalDegreesMinutesSeconds
    End Enum

    Public Enum AreaUnit
        Unknown
        Acre
        SquareFoot
        SquareInch
        SquareMile
        Hectare
        SquareMeter
        SquareMillimeter
        SquareCentimeter
    End Enum

    ''' <summary>
    ''' This enum has no Unknown member, so an unset CoordGeomPartType field reads as Line (0), and
    ''' a missing value cannot be told apart from a real line.
    ''' </summary>
    Public Enum CoordGeomPartType
        Line
        IrregularLine
        Curve
        Spiral
        Chain
    End Enum

    Public Enum CurveType
        Unknown
        Arc
        Chord
    End Enum

    Public Enum DTMAttributeType
        Unknown
        DetermineByFeature
        DoNotInclude
        Spot
        SpotAndBreak
        [Void]
        DrapeVoid
        BreakVoid
        Island
        Boundary
        Contour
        Feature
        Ground
        XSection
        User
    End Enum

    Public Enum FlowUnit
        Unknown
        USGallonPerDay
        ImperialGallonPerDay
        CubicFeetPerDay
        USGallonPerMinute
        ImperialGallonPerMinute
        AcreFeetPerDay
        CubicFeetPerSecond
        CubicMeterSecond
        LiterPerSecond
        LiterPerMinute
    End Enum

    Public Enum FunctionalClassType
        Unknown
        Arterial
        Collector
        Local
    End Enum

    Public Enum LatLongUnit
        Unknown
        Radians
        Grads
        DecimalDegrees
        DecimalDegreesMinutesSeconds
    End Enum

    Public Enum ObservationStatusType
        Unknown
        Modified
        Deleted
    End Enum

    Public Enum PointGeometryType
        Unknown
        Point
        Curve
    End Enum

    ''' <summary>
    ''' InchHG and InHG are separate members with separate values (1 and 2), as are MmHG and
    ''' MillimeterHG (5 and 6). An equality test against one spelling does not match the other.
    ''' </summary>
    Public Enum PressureUnit
        Unknown
        InchHG
        InHG
        HPA
        MilliBars
        MmHG
        MillimeterHG
    End Enum

    ''' <summary>
    ''' Like CoordGeomPartType, this enum has no Unknown member, so the default value 0 is PVI.
    ''' </summary>
    Public Enum ProfilePartType
        PVI
        ParabolicCurve
        UnsymmetricParabolicCurve
        CircularCurve
    End Enum

    Public Enum RoadTerrainType
        Unknown
        Flat
        Rolling
        Mountainous
    End Enum

    Public Enum RotationDirection
        Unknown
        Clockwise
        CounterClockwise
    End Enum

    Public Enum SpiralType
        Unknown
        Biquadratic
        Bloss
        Clothoid
        Cosine
        Cubic
        Sinusoid
        ReverseBiquadratic
        ReverseBloss
        ReverseCosine
        ReverseSinusoid
        SineHalfwave
        BiquadraticParabola
        CubicParabola
        JapaneseCubic
        Radioid
        WeinerBogen
    End Enum

    Public Enum StateType
        Unknown
        Abandoned
        Destroyed
        Existing
        Proposed
    End Enum

    Public Enum StationIncrementDirectionType
        Unknown
        Increasing
        Decreasing
    End Enum

    Public Enum SurveyPointType
        Unknown
        Monument
        Control
        Sideshot
        Boundary
        NaturalBoundary
        Traverse
        Reference
        Administrative
    End Enum

    Public Enum SurveyRoleType
        Unknown
        Measured
        ToStakeOut
        StakedOut
        Calculated
        AssistancePoint
        UserEnteredPoint
        ControlPoint
    End Enum

    ''' <summary>
    ''' This is a different type from the top-level TemperatureUnit, which starts Fahrenheit at 1
    ''' and has no Unknown. Here Unknown is 0, and Fahrenheit, Celsius and Kelvin take 1, 2 and 3,
    ''' which match the top-level Fahrenheit, Centigrade and Kelvin by number.
    ''' </summary>
    Public Enum TemperatureUnit
        Unknown
        Fahrenheit
        Celsius
        Kelvin
    End Enum

    Public Enum UnitSystem
        Unknown
        Imperial
        Metric
    End Enum

    Public Enum VelocityUnit
        Unknown
        FeetPerSecond
        MilesPerHour
        MetersPerSecond
        KilometersPerHour
    End Enum

    Public Enum VolumeUnit
        Unknown
        USGallon
        ImperialGallon
        CubicInch
        CubicFoot
        CubicYard
        AcreFoot
        CubicMeter
        Liter
        HectareMeter
    End Enum
End Namespace
