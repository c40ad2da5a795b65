' Holds mutable records that callers fill field by field: a solid group keyed by id with material
' values, solid elements with joint lists, a reference temperature with steel and concrete
' coefficients, unit settings and several weight records. Only Uniti has logic. Its constructor
' loads the "U" unit set, DefaultUnits reloads a whole set, and each per-quantity unit setter
' ignores a zero value. Several classes expose a fixed-size array through a Default indexed
' property, so an instance can be indexed directly; an index outside the array throws
' IndexOutOfRangeException. The indexers on WghtConc, WghtUnif and Wghtin take and return Double
' but store Int32, so written values are rounded.
Namespace StruCAD3D
    ''' <summary>
    ''' Sgrup is a record keyed by SolidGroupId; Solid carries a SolidGroupId of the same String
    ''' type, which is the only link shown between the two classes. Nothing here checks ranges, and
    ''' the String members stay Nothing until set.
    ''' </summary>
    Public Class Sgrup
        Private m_solidGroupId As String
        Public Property SolidGroupId() As String
            Get
                Return m_solidGroupId
            End Get
            Set(ByVal value As String)
                m_solidGroupId = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing ties this value to the twenty joint slots in Solid, so a value above 20 is
        ''' stored as given.
        ''' </summary>
        Private m_numberOfNodes As Int32
        Public Property NumberOfNodes() As Int32
            Get
                Return m_numberOfNodes
            End Get
            Set(ByVal value As Int32)
                m_numberOfNodes = value
            End Set
        End Property

        Private m_integrationScheme As Int32
        Public Property IntegrationScheme() As Int32
            Get
                Return m_integrationScheme
            End Get
            Set(ByVal value As Int32)
                m_integrationScheme = value
            End Set
        End Property

        ''' <summary>
        ''' The numeric material values default to 0.0 and are stored as given; this class records
        ''' no unit for them.
        ''' </summary>
        Private m_elasticModulus As Double
        Public Property ElasticModulus() As Double
            Get
                Return m_elasticModulus
            End Get
            Set(ByVal value As Double)
                m_elasticModulus = value
            End Set
        End Property

        Private m_poissonsRatio As Double
        Public Property PoissonsRatio() As Double
            Get
                Return m_poissonsRatio
            End Get
            Set(ByVal value As Double)
                m_poissonsRatio = value
            End Set
        End Property

        Private m_minYieldStress As Double
        Public Property MinYieldStress() As Double
            Get
                Return m_minYieldStress
            End Get
            Set(ByVal value As Double)
                m_minYieldStress = value
            End Set
        End Property

        Private m_weightDensity As Double
        Public Property WeightDensity() As Double
            Get
                Return m_weightDensity
            End Get
            Set(ByVal value As Double)
                m_weightDensity = value
            End Set
        End Property

        Private m_thermalCoefficient As Double
        Public Property ThermalCoefficient() As Double
            Get
                Return m_thermalCoefficient
            End Get
            Set(ByVal value As Double)
                m_thermalCoefficient = value
            End Set
        End Property

        ''' <summary>
        ''' ReportSkip and AnalysisMaterial are free-form strings, and no value is checked or
        ''' restricted.
        ''' </summary>
        Private m_reportSkip As String
        Public Property ReportSkip() As String
            Get
                Return m_reportSkip
            End Get
            Set(ByVal value As String)
                m_reportSkip = value
            End Set
        End Property

        Private m_analysisMaterial As String
        Public Property AnalysisMaterial() As String
            Get
                Return m_analysisMaterial
            End Get
            Set(ByVal value As String)
                m_analysisMaterial = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' A named element that lists up to twenty joint ids through its Default indexer, so solid(0)
    ''' through solid(19) are the valid slots.
    ''' </summary>
    Public Class Solid
        Private m_name As String
        Public Property Name() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                m_name = value
            End Set
        End Property

        Private m_solidGroupId As String
        Public Property SolidGroupId() As String
            Get
                Return m_solidGroupId
            End Get
            Set(ByVal value As String)
                m_solidGroupId = value
            End Set
        End Property

        ''' <summary>
        ''' New String(19) allocates indices 0 through 19, which is twenty slots, each Nothing until
        ''' set. Unused slots read as Nothing rather than as empty strings, and an index of 20 or a
        ''' negative index throws IndexOutOfRangeException.
        ''' </summary>
        Private m_joints As String() = New String(19) {}
        ''' <summary>
        ''' Because this is the Default property, s(3) = "J4" writes slot 3 without naming Joints.
        ''' </summary>
        Default Public Property Joints(ByVal i As Int32) As String
            Get
                Return m_joints(i)
            End Get
            Set(ByVal value As String)
                m_joints(i) = value
            End Set
        End Property

        Private m_analysisId As String
        Public Property AnalysisId() As String
            Get
                Return m_analysisId
            End Get
            Set(ByVal value As String)
                m_analysisId = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' Three Double values with no logic. All default to 0.0, so an unset reference temperature
    ''' reads as zero and cannot be told apart from a real zero.
    ''' </summary>
    Public Class Tmpopt
        Private m_referenceTemperature As Double
        Public Property ReferenceTemperature() As Double
            Get
                Return m_referenceTemperature
            End Get
            Set(ByVal value As Double)
                m_referenceTemperature = value
            End Set
        End Property

        ''' <summary>
        ''' Steel and concrete each have their own coefficient field, and setting one does not
        ''' affect the other.
        ''' </summary>
        Private m_coefficientSteel As Double
        Public Property CoefficientSteel() As Double
            Get
                Return m_coefficientSteel
            End Get
            Set(ByVal value As Double)
                m_coefficientSteel = value
            End Set
        End Property

        Private m_coefficientConcrete As Double
        Public Property CoefficientConcrete() As Double
            Get
                Return m_coefficientConcrete
            End Get
            Set(ByVal value As Double)
                m_coefficientConcrete = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' Holds a unit for each quantity. The constructor loads the "U" set, DefaultUnits switches the
    ''' whole set, and each per-quantity setter overrides one unit. Setting DefaultUnits to "U", "M"
    ''' or "S" rewrites every unit field, so any earlier per-quantity overrides are lost.
    ''' </summary>
    Public Class Uniti
        ''' <summary>
        ''' Holds the last char given to DefaultUnits, which need not match the set in effect when
        ''' the char was unrecognized.
        ''' </summary>
        Private m_defaultUnits As Char
        Public Property DefaultUnits() As Char
            Get
                Return m_defaultUnits
            End Get
            Set(ByVal value As Char)
                m_defaultUnits = value
                ' Every value reaches InitializeUnits, so "U" brings the US set back as well.
                ' Any char other than "U", "M" or "S", including lowercase letters, matches no
                ' Case. The units then stay as they were while DefaultUnits reports the new
                ' char.
                InitializeUnits(value.ToString)
            End Set
        End Property

        ''' <summary>
        ''' This field starts at 0 like every enum field, but the constructor replaces it before any
        ''' caller can read it.
        ''' </summary>
        Private m_jointCoordinate As LengthUnit
        Public Property JointCoordinate() As LengthUnit
            Get
                Return m_jointCoordinate
            End Get
            Set(ByVal value As LengthUnit)
                ' For an enum, Nothing compares as 0, and every unit enum here starts at 1, so
                ' this test rejects only 0. Any other integer cast to LengthUnit, such as 99, is
                ' stored even though it names no member.
                If value <> Nothing Then
                    m_jointCoordinate = value
                End If
            End Set
        End Property

        Private m_jointTranslation As LengthUnit
        Public Property JointTranslation() As LengthUnit
            Get
                Return m_jointTranslation
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_jointTranslation = value
                End If
            End Set
        End Property

        Private m_lengthHeight As LengthUnit
        Public Property LengthHeight() As LengthUnit
            Get
                Return m_lengthHeight
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_lengthHeight = value
                End If
            End Set
        End Property

        Private m_memberOffset As LengthUnit
        Public Property MemberOffset() As LengthUnit
            Get
                Return m_memberOffset
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_memberOffset = value
                End If
            End Set
        End Property

        Private m_memberProperty As LengthUnit
        Public Property MemberProperty() As LengthUnit
            Get
                Return m_memberProperty
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_memberProperty = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Modulus, stress, density, spring, moment, pressure and velocity each split into two
        ''' independent fields, a force or length unit plus a second unit. Changing one field of a
        ''' pair leaves the other unchanged.
        ''' </summary>
        Private m_modulusForce As ForceUnit
        Public Property ModulusForce() As ForceUnit
            Get
                Return m_modulusForce
            End Get
            Set(ByVal value As ForceUnit)
                ' Assigning Nothing, which is 0 here, leaves the previous force unit in place
                ' instead of clearing it, so no unit can be unset through these properties.
                If value <> Nothing Then
                    m_modulusForce = value
                End If
            End Set
        End Property

        Private m_modulusArea As LengthUnit
        Public Property ModulusArea() As LengthUnit
            Get
                Return m_modulusArea
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_modulusArea = value
                End If
            End Set
        End Property

        Private m_stressForce As ForceUnit
        Public Property StressForce() As ForceUnit
            Get
                Return m_stressForce
            End Get
            Set(ByVal value As ForceUnit)
                If value <> Nothing Then
                    m_stressForce = value
                End If
            End Set
        End Property

        Private m_stressArea As LengthUnit
        Public Property StressArea() As LengthUnit
            Get
                Return m_stressArea
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_stressArea = value
                End If
            End Set
        End Property

        Private m_densityForce As ForceUnit
        Public Property DensityForce() As ForceUnit
            Get
                Return m_densityForce
            End Get
            Set(ByVal value As ForceUnit)
                If value <> Nothing Then
                    m_densityForce = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This is a LengthUnit, not a volume unit: the "U" set loads Foot, and the "M" and "S"
        ''' sets load Meter.
        ''' </summary>
        Private m_densityVolume As LengthUnit
        Public Property DensityVolume() As LengthUnit
            Get
                Return m_densityVolume
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_densityVolume = value
                End If
            End Set
        End Property

        Private m_springForce As ForceUnit
        Public Property SpringForce() As ForceUnit
            Get
                Return m_springForce
            End Get
            Set(ByVal value As ForceUnit)
                If value <> Nothing Then
                    m_springForce = value
                End If
            End Set
        End Property

        Private m_springTranslation As LengthUnit
        Public Property SpringTranslation() As LengthUnit
            Get
                Return m_springTranslation
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_springTranslation = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' RotationUnit has only Radian (1) and Degree (2). All three sets load Radian, so Degree
        ''' can only come from this setter.
        ''' </summary>
        Private m_rotation As RotationUnit
        Public Property Rotation() As RotationUnit
            Get
                Return m_rotation
            End Get
            Set(ByVal value As RotationUnit)
                If value <> Nothing Then
                    m_rotation = value
                End If
            End Set
        End Property

        Private m_loadForce As ForceUnit
        Public Property LoadForce() As ForceUnit
            Get
                Return m_loadForce
            End Get
            Set(ByVal value As ForceUnit)
                If value <> Nothing Then
                    m_loadForce = value
                End If
            End Set
        End Property

        Private m_momentForce As ForceUnit
        Public Property MomentForce() As ForceUnit
            Get
                Return m_momentForce
            End Get
            Set(ByVal value As ForceUnit)
                If value <> Nothing Then
                    m_momentForce = value
                End If
            End Set
        End Property

        Private m_momentArm As LengthUnit
        Public Property MomentArm() As LengthUnit
            Get
                Return m_momentArm
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_momentArm = value
                End If
            End Set
        End Property

        Private m_loadDistance As LengthUnit
        Public Property LoadDistance() As LengthUnit
            Get
                Return m_loadDistance
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_loadDistance = value
                End If
            End Set
        End Property

        Private m_pressureForce As ForceUnit
        Public Property PressureForce() As ForceUnit
            Get
                Return m_pressureForce
            End Get
            Set(ByVal value As ForceUnit)
                If value <> Nothing Then
                    m_pressureForce = value
                End If
            End Set
        End Property

        Private m_pressureArea As LengthUnit
        Public Property PressureArea() As LengthUnit
            Get
                Return m_pressureArea
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_pressureArea = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This uses the top-level TemperatureUnit, not LandXML.TemperatureUnit. The "U" set loads
        ''' Fahrenheit, and both "M" and "S" load Centigrade.
        ''' </summary>
        Private m_temperature As TemperatureUnit
        Public Property Temperature() As TemperatureUnit
            Get
                Return m_temperature
            End Get
            Set(ByVal value As TemperatureUnit)
                If value <> Nothing Then
                    m_temperature = value
                End If
            End Set
        End Property

        Private m_velocityDistance As LengthUnit
        Public Property VelocityDistance() As LengthUnit
            Get
                Return m_velocityDistance
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_velocityDistance = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' The "U" set pairs USNauticalMile with Hour, while "M" and "S" pair Meter with Second.
        ''' </summary>
        Private m_velocityTime As TimeUnit
        Public Property VelocityTime() As TimeUnit
            Get
                Return m_velocityTime
            End Get
            Set(ByVal value As TimeUnit)
                If value <> Nothing Then
                    m_velocityTime = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This stays Centimeter in both "M" and "S", even though "S" switches MemberProperty,
        ''' ModulusArea, StressArea, SpringTranslation and MomentArm to Millimeter.
        ''' </summary>
        Private m_responseCurveDimension As LengthUnit
        Public Property ResponseCurveDimension() As LengthUnit
            Get
                Return m_responseCurveDimension
            End Get
            Set(ByVal value As LengthUnit)
                If value <> Nothing Then
                    m_responseCurveDimension = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Loading "U" here means every unit field is non-zero from the start. Because the setters
        ''' ignore 0, no field can later fall back to its 0 default.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InitializeUnits("U")
        End Sub

        ''' <summary>
        ''' Rewrites every unit field for a recognized system string. For example, "M" sets
        ''' JointCoordinate to Meter and StressForce to Kilogram. An empty string matches no Case,
        ''' and the method returns with nothing changed.
        ''' </summary>
        Private Sub InitializeUnits(ByVal system As String)
            ' The empty Catch swallows any exception, so a failure partway through would leave the
            ' fields already written in this call changed and the rest as they were.
            Try
                Select Case system
                    Case "U"
                        ' Only this branch writes m_defaultUnits. The constructor needs it,
                        ' because it calls InitializeUnits with "U" before any setter has run. The
                        ' "M" and "S" branches rely on the DefaultUnits setter having already
                        ' stored the char.
                        m_defaultUnits = "U"c
                        m_jointCoordinate = LengthUnit.Foot
                        m_jointTranslation = LengthUnit.Inch
                        m_lengthHeight = LengthUnit.Foot
                        m_memberOffset = LengthUnit.Inch
                        m_memberProperty = LengthUnit.Inch
                        m_modulusForce = ForceUnit.ThousandKip
                        m_modulusArea = LengthUnit.Inch
                        m_stressForce = ForceUnit.Kip
                        m_stressArea = LengthUnit.Inch
                        m_densityForce = ForceUnit.Pound
                        m_densityVolume = LengthUnit.Foot
                        m_springForce = ForceUnit.Kip
                        m_springTranslation = LengthUnit.Inch
                        m_rotation = RotationUnit.Radian
                        m_loadForce = ForceUnit.Kip
                        m_momentForce = ForceUnit.Kip
                        m_momentArm = LengthUnit.Inch
                        m_loadDistance = LengthUnit.Foot
                        m_pressureForce = ForceUnit.Pound
                        m_pressureArea = LengthUnit.Foot
                        m_temperature = TemperatureUnit.Fahrenheit
                        m_velocityDistance = LengthUnit.USNauticalMile
                        m_velocityTime = TimeUnit.Hour
                        m_responseCurveDimension = LengthUnit.Inch
                    ' A kilogram-based set: ModulusForce is MegaKilogram and StressForce is
                    ' Kilogram, and both are paired with Centimeter areas.
                    Case "M"
                        m_jointCoordinate = LengthUnit.Meter
                        m_jointTranslation = LengthUnit.Centimeter
                        m_lengthHeight = LengthUnit.Meter
                        m_memberOffset = LengthUnit.Centimeter
                        m_memberProperty = LengthUnit.Centimeter
                        m_modulusForce = ForceUnit.MegaKilogram
                        m_modulusArea = LengthUnit.Centimeter
                        m_stressForce = ForceUnit.Kilogram
                        m_stressArea = LengthUnit.Centimeter
                        m_densityForce = ForceUnit.Kilogram
                        m_densityVolume = LengthUnit.Meter
                        m_springForce = ForceUnit.Kilogram
                        m_springTranslation = LengthUnit.Centimeter
                        m_rotation = RotationUnit.Radian
                        m_loadForce = ForceUnit.Kilogram
                        m_momentForce = ForceUnit.Kilogram
                        m_momentArm = LengthUnit.Centimeter
                        m_loadDistance = LengthUnit.Meter
                        m_pressureForce = ForceUnit.Kilogram
                        m_pressureArea = LengthUnit.Meter
                        m_temperature = TemperatureUnit.Centigrade
                        m_velocityDistance = LengthUnit.Meter
                        m_velocityTime = TimeUnit.Second
                        m_responseCurveDimension = LengthUnit.Centimeter
                    ' A newton-based set: forces are Newton or Kilonewton, and section-level
                    ' lengths drop to Millimeter while JointTranslation and MemberOffset stay
                    ' Centimeter.
                    Case "S"
                        m_jointCoordinate = LengthUnit.Meter
                        m_jointTranslation = LengthUnit.Centimeter
                        m_lengthHeight = LengthUnit.Meter
                        m_memberOffset = LengthUnit.Centimeter
                        m_memberProperty = LengthUnit.Millimeter
                        m_modulusForce = ForceUnit.Kilonewton
                        m_modulusArea = LengthUnit.Millimeter
                        m_stressForce = ForceUnit.Newton
                        m_stressArea = LengthUnit.Millimeter
                        m_densityForce = ForceUnit.Kilonewton
                        m_densityVolume = LengthUnit.Meter
                        m_springForce = ForceUnit.Newton
                        m_springTranslation = LengthUnit.Millimeter
                        m_rotation = RotationUnit.Radian
                        m_loadForce = ForceUnit.Kilonewton
                        m_momentForce = ForceUnit.Kilonewton
                        m_momentArm = LengthUnit.Millimeter
                        m_loadDistance = LengthUnit.Meter
                        m_pressureForce = ForceUnit.Newton
                        m_pressureArea = LengthUnit.Meter
                        m_temperature = TemperatureUnit.Centigrade
                        m_velocityDistance = LengthUnit.Meter
                        m_velocityTime = TimeUnit.Second
                        m_responseCurveDimension = LengthUnit.Centimeter
                End Select
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' A record between two joints with one distance and one weight, three eliminate slots, a
    ''' comment and a condition number. Its only logic is the conversion in the Eliminate indexer.
    ''' </summary>
    Public Class WghtConc
        Private m_jointI As String
        Public Property JointI() As String
            Get
                Return m_jointI
            End Get
            Set(ByVal value As String)
                m_jointI = value
            End Set
        End Property

        Private m_jointJ As String
        Public Property JointJ() As String
            Get
                Return m_jointJ
            End Get
            Set(ByVal value As String)
                m_jointJ = value
            End Set
        End Property

        Private m_distance As Double
        Public Property Distance() As Double
            Get
                Return m_distance
            End Get
            Set(ByVal value As Double)
                m_distance = value
            End Set
        End Property

        Private m_weight As Double
        Public Property Weight() As Double
            Get
                Return m_weight
            End Get
            Set(ByVal value As Double)
                m_weight = value
            End Set
        End Property

        ''' <summary>
        ''' New Int32(2) gives three slots, indices 0 to 2, which start at 0.
        ''' </summary>
        Private m_eliminate As Int32() = New Int32(2) {}
        ''' <summary>
        ''' The indexer is typed Double but stores Int32. CInt rounds to the nearest integer with
        ''' ties to even, so 1.4 stores 1, 2.5 stores 2 and 3.5 stores 4, and a value beyond the
        ''' Int32 range throws OverflowException. Reading returns the stored integer widened back to
        ''' Double.
        ''' </summary>
        Default Public Property Eliminate(ByVal i As Int32) As Double
            Get
                Return m_eliminate(i)
            End Get
            Set(ByVal value As Double)
                m_eliminate(i) = CInt(value)
            End Set
        End Property

        Private m_comment As String
        Public Property Comment() As String
            Get
                Return m_comment
            End Get
            Set(ByVal value As String)
                m_comment = value
            End Set
        End Property

        ''' <summary>
        ''' A plain Int32 that defaults to 0. Nothing in this class checks it against the
        ''' twenty-four slots in Wghtin.
        ''' </summary>
        Private m_condition As Int32
        Public Property Condition() As Int32
            Get
                Return m_condition
            End Get
            Set(ByVal value As Int32)
                m_condition = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' A single array of twenty-four integer slots exposed through a Double Default indexer.
    ''' </summary>
    Public Class Wghtin
        ''' <summary>
        ''' New Int32(23) gives indices 0 through 23, so index 24 throws IndexOutOfRangeException.
        ''' </summary>
        Private m_weightConditions As Int32() = New Int32(23) {}
        ''' <summary>
        ''' Uses the same CInt rounding as Eliminate: writing 0.5 stores 0, and writing 1.5 stores
        ''' 2.
        ''' </summary>
        Default Public Property WeightConditions(ByVal i As Int32) As Double
            Get
                Return m_weightConditions(i)
            End Get
            Set(ByVal value As Double)
                m_weightConditions(i) = CInt(value)
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' A per-joint record whose six weights keep full Double precision, unlike the integer-backed
    ''' indexers in WghtConc, WghtUnif and Wghtin.
    ''' </summary>
    Public Class WghtJoin
        Private m_jointId As String
        Public Property JointId() As String
            Get
                Return m_jointId
            End Get
            Set(ByVal value As String)
                m_jointId = value
            End Set
        End Property

        ''' <summary>
        ''' New Double(5) gives six slots, indices 0 to 5, each initialized to 0.0.
        ''' </summary>
        Private m_weights As Double() = New Double(5) {}
        Default Public Property Weights(ByVal i As Int32) As Double
            Get
                Return m_weights(i)
            End Get
            Set(ByVal value As Double)
                m_weights(i) = value
            End Set
        End Property

        Private m_comment As String
        Public Property Comment() As String
            Get
                Return m_comment
            End Get
            Set(ByVal value As String)
                m_comment = value
            End Set
        End Property

        ''' <summary>
        ''' Like WghtConc.Condition, this is an unchecked Int32 that defaults to 0.
        ''' </summary>
        Private m_condition As Int32
        Public Property Condition() As Int32
            Get
                Return m_condition
            End Get
            Set(ByVal value As Int32)
                m_condition = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' Like WghtConc, but it holds a start distance, a start weight, a length and an end weight
    ''' instead of a single distance and weight. No check makes these values agree; for example, a
    ''' negative WeightLength is stored as given.
    ''' </summary>
    Public Class WghtUnif
        Private m_jointI As String
        Public Property JointI() As String
            Get
                Return m_jointI
            End Get
            Set(ByVal value As String)
                m_jointI = value
            End Set
        End Property

        Private m_jointJ As String
        Public Property JointJ() As String
            Get
                Return m_jointJ
            End Get
            Set(ByVal value As String)
                m_jointJ = value
            End Set
        End Property

        Private m_startDistance As Double
        Public Property StartDistance() As Double
            Get
                Return m_startDistance
            End Get
            Set(ByVal value As Double)
                m_startDistance = value
            End Set
        End Property

        Private m_startWeight As Double
        Public Property StartWeight() As Double
            Get
                Return m_startWeight
            End Get
            Set(ByVal value As Double)
                m_startWeight = value
            End Set
        End Property

        Private m_weightLength As Double
        Public Property WeightLength() As Double
            Get
                Return m_weightLength
            End Get
            Set(ByVal value As Double)
                m_weightLength = value
            End Set
        End Property

        Private m_endWeight As Double
        Public Property EndWeight() As Double
            Get
                Return m_endWeight
            End Get
            Set(ByVal value As Double)
                m_endWeight = value
            End Set
        End Property

        ''' <summary>
        ''' Three integer slots, indices 0 to 2, with the same rounding on write as
        ''' WghtConc.Eliminate, so wu(3) throws IndexOutOfRangeException.
        ''' </summary>
        Private m_eliminate As Int32() = New Int32(2) {}
        Default Public Property Eliminate(ByVal i As Int32) As Double
            Get
                Return m_eliminate(i)
            End Get
            Set(ByVal value As Double)
                m_eliminate(i) = CInt(value)
            End Set
        End Property

        Private m_comment As String
        Public Property Comment() As String
            Get
                Return m_comment
            End Get
            Set(ByVal value As String)
                m_comment = value
            End Set
        End Property

        Private m_condition As Int32
        Public Property Condition() As Int32
            Get
                Return m_condition
            End Get
            Set(ByVal value As Int32)
                m_condition = value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
    End Class
End Namespace
