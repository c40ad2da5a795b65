''' <summary>
''' Reads fixed-width text fields as strings, characters, integers and doubles, and converts values
''' between units of length, force, rotation, temperature and time. The unit conversions use lookup
''' tables keyed first by the target unit and then by the source unit. Every field reader swallows
''' its own exceptions and returns a default (Nothing, the null character, 0 or -1), so a short or
''' malformed input line never stops an import. ExtractSAP2000DBUnits must run before the public db*
''' fields are read: it asks the model for its database units and fills those fields, which callers
''' can then pass as one side of the Get...Factor functions. GetImportNote builds a time-stamped
''' text note for three recognised source file types.
''' </summary>
Module General
    ''' <summary>
    ''' Raw unit setting returned by the model; only ExtractSAP2000DBUnits writes it, and the
    ''' length, force and temperature fields below are split out from it.
    ''' </summary>
    Public dbUnits As SAP2000v16.eUnits
    ' Input database units are covered in ExtractSAP2000DBUnits() function below
    Public dbLengthUnits As LengthUnit
    ''' <summary>
    ''' Force, length and temperature are set together from one matching case in
    ''' ExtractSAP2000DBUnits; if the model reports a setting with no case, these three keep
    ''' whatever they held before, which is their enum zero value on first use.
    ''' </summary>
    Public dbForceUnits As ForceUnit
    ''' <summary>
    ''' Rotation and time are not looked up from the model; ExtractSAP2000DBUnits assigns fixed
    ''' values each time it runs without an exception, so until that first call they stay at the
    ''' enum zero value.
    ''' </summary>
    Public dbRotationUnits As RotationUnit
    Public dbTemperatureUnits As TemperatureUnit
    Public dbTimeUnits As TimeUnit

    ''''''''''''''
    '' FUNCTIONS 
    ''''''''''''''
    '
    ' GetString 
    ' GetChar 
    ' GetInteger 
    ' GetDouble 
    ' GetLengthFactor 
    ' GetForceFactor 
    ' GetRotationFactor 
    ' GetTemperatureFactor 
    ' GetTimeFactor
    ' GetImportNote


    Function GetString(ByVal inputLine As String, ByVal start As Integer, ByVal length As Integer) As String
        'Gets substring from inputLine character in position "start" to length "length"

        Try
            ' A start at or past the end of the line means the field is absent. A null inputLine
            ' throws here and is caught below, which also gives Nothing.
            If inputLine.Length > start Then
                ' Clamping the length lets a line that stops partway through a field still yield
                ' what is there. Example: inputLine "AB  12" (6 chars), start 4, length 5 gives
                ' Math.Min(5, 2) = 2, so the result is "12". Trim then strips the padding, so an
                ' all-blank field gives an empty string rather than Nothing.
                GetString = Trim(inputLine.Substring(start, Math.Min(length, inputLine.Length - start)))
            Else
                ' Callers compare the result with "", which in Visual Basic also matches Nothing,
                ' so GetInteger and GetDouble treat an absent field and a blank field alike.
                GetString = Nothing
            End If

        Catch ex As Exception
            ' A negative start or length makes Substring throw; the error is swallowed and the
            ' field reads as absent.
            GetString = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns the single character at a zero-based position, untrimmed, so a space in that column
    ''' comes back as a space. When the position is past the end, or the line is null, the result is
    ''' the Char default Chr(0), which callers can test for.
    ''' </summary>
    Function GetChar(ByVal inputLine As String, ByVal start As Integer) As Char
        'Gets substring from inputLine at character in position "start"

        Try
            ' start + 1 is the length a line needs before index start exists; for start 0 the line
            ' must have at least one character.
            If inputLine.Length >= (start + 1) Then
                GetChar = CChar(inputLine.Substring(start, 1))
            Else
                ' Nothing assigned to a Char gives Chr(0), not a space.
                GetChar = Nothing
            End If

        Catch ex As Exception
            ' Reached for a null line or a negative start, giving the same Chr(0) as a short line.
            GetChar = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads a fixed-width integer field through GetString, so padding is trimmed. A missing,
    ''' blank, non-numeric or out-of-range field all come back as 0, and a caller can't tell a real
    ''' zero from an absent field.
    ''' </summary>
    Function GetInteger(ByVal inputLine As String, ByVal start As Integer, ByVal length As Integer) As Integer
        'Gets integer value from inputLine character in position "start" to length "length"

        Try
            Dim value As String
            value = GetString(inputLine, start, length)
            ' An absent field (Nothing) also compares equal to "" here, so both return 0 without
            ' attempting a conversion.
            If value = "" Then
                GetInteger = 0
            Else
                ' CInt converts through a numeric value and rounds ties to the nearest even
                ' integer, so a field holding "2.5" gives 2 and "3.5" gives 4 rather than failing.
                GetInteger = CInt(value)
            End If

        Catch ex As Exception
            ' Covers text that CInt can't read and values outside the Integer range; for example
            ' "3000000000" gives 0.
            GetInteger = 0
        End Try

    End Function

    ''' <summary>
    ''' Works like GetInteger but parses with the invariant culture, so the decimal separator is
    ''' always a dot, and also accepts exponent forms such as "1.5E3". Blank, missing and unparsable
    ''' fields give 0.
    ''' </summary>
    Function GetDouble(ByVal inputLine As String, ByVal start As Integer, ByVal length As Integer) As Double
        'Gets dpuble value from inputLine character in position "start" to length "length"

        Try
            Dim value As String
            value = GetString(inputLine, start, length)
            If value = "" Then
                GetDouble = 0
            Else
                ' Double.Parse's default number style allows a thousands separator, which in the
                ' invariant culture is the comma, so "1,5" parses as 15 and "1,000.5" as 1000.5.
                ' GetString has already trimmed the surrounding spaces.
                GetDouble = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture)
            End If

        Catch ex As Exception
            GetDouble = 0
        End Try

    End Function

    ''' <summary>
    ''' Works like GetDouble, but a blank or absent field returns -1 so the caller can tell it apart
    ''' from a field that holds 0. The sentinel only stays distinct while real values are never -1,
    ''' because a field containing "-1" reads the same as a blank one. Text that doesn't parse still
    ''' returns 0, not -1.
    ''' </summary>
    Function GetDoubleZero(ByVal inputLine As String, ByVal start As Integer, ByVal length As Integer) As Double
        'Gets dpuble value from inputLine character in position "start" to length "length"
        'If the string is blank, set value to -1 and check for 'Start text input

        Try
            Dim value As String
            value = GetString(inputLine, start, length)
            If value = "" Then
                GetDoubleZero = -1
            Else
                ' Same invariant-culture parse as GetDouble: a dot is the decimal point and a
                ' comma is read as a thousands separator.
                GetDoubleZero = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture)
            End If

        Catch ex As Exception
            ' Unparsable text lands here and yields 0, so a garbled field can't be told from an
            ' explicit zero, though it can still be told from a blank one.
            GetDoubleZero = 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the multiplier that turns a length in fromUnits into toUnits; the outer Select picks
    ''' the target unit and the inner one the source. Example: fromUnits Foot, toUnits Centimeter
    ''' gives 30.48, so 2 ft × 30.48 = 60.96 cm. Identical units give 1. A unit with no case here
    ''' leaves the function's default return value of 0, so a caller multiplying by it gets 0
    ''' instead of an error.
    ''' </summary>
    Function GetLengthFactor(ByVal fromUnits As LengthUnit, ByVal toUnits As LengthUnit) As Double
        'Returns conversion factor for Length fromUnits -> toUnits
        Try
            ' Only constants are assigned inside this Select, so a 0 result comes from an
            ' unmatched unit and not from the empty Catch.
            Select Case toUnits

                ' Each target block is one column of a conversion matrix: the entry for fromUnits
                ' is how many target units one fromUnits equals. Here 1 m = 100 cm and 1 in = 2.54
                ' cm.
                Case LengthUnit.Centimeter
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 1
                        Case LengthUnit.Foot
                            GetLengthFactor = 30.48
                        Case LengthUnit.Inch
                            GetLengthFactor = 2.54
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 100000.0
                        Case LengthUnit.Meter
                            GetLengthFactor = 100.0
                        Case LengthUnit.Mile
                            GetLengthFactor = 160934.4
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.1
                        ' This table treats the UK nautical mile as 1853.18528 m and the US one as
                        ' 1852 m, so their entries differ by a factor of 1.00064.
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 185318.528
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 185200.0
                        Case LengthUnit.Yard
                            GetLengthFactor = 91.44
                    End Select

                ' Factors in this block are rounded, so they are only approximately the
                ' reciprocals of the Foot entries in the other blocks: 30.48 × 0.0328084 ≈
                ' 1.000000.
                Case LengthUnit.Foot
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 0.0328084
                        Case LengthUnit.Foot
                            GetLengthFactor = 1.0
                        Case LengthUnit.Inch
                            GetLengthFactor = 0.08333333
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 3280.83989501
                        Case LengthUnit.Meter
                            GetLengthFactor = 3.2808399
                        Case LengthUnit.Mile
                            GetLengthFactor = 5280.0
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.00328084
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 6080.004199470758
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 6076.11548556
                        Case LengthUnit.Yard
                            GetLengthFactor = 3.0
                    End Select

                ' Imperial-to-inch entries are exact (12 per foot, 36 per yard, 63360 per mile).
                ' Metric-to-inch entries derive from 25.4 mm per inch, e.g. 1 / 2.54 ≈ 0.39370079
                ' per cm.
                Case LengthUnit.Inch
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 0.39370079
                        Case LengthUnit.Foot
                            GetLengthFactor = 12.0
                        Case LengthUnit.Inch
                            GetLengthFactor = 1.0
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 39370.07874016
                        Case LengthUnit.Meter
                            GetLengthFactor = 39.37007874
                        Case LengthUnit.Mile
                            GetLengthFactor = 63360.0
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.03937008
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 72960.05039369913
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 72913.38582677
                        Case LengthUnit.Yard
                            GetLengthFactor = 36.0
                    End Select

                ' Kilometer targets are the Meter targets divided by 1000: 0.3048 m per foot
                ' becomes 0.0003048 km.
                Case LengthUnit.Kilometer
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 0.00001
                        Case LengthUnit.Foot
                            GetLengthFactor = 0.0003048
                        Case LengthUnit.Inch
                            GetLengthFactor = 0.0000254
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 1.0
                        Case LengthUnit.Meter
                            GetLengthFactor = 0.001
                        Case LengthUnit.Mile
                            GetLengthFactor = 1.609344
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.000001
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 1.85318528
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 1.852
                        Case LengthUnit.Yard
                            GetLengthFactor = 0.0009144
                    End Select

                ' Meter targets are the base the other metric blocks scale from; e.g. a 12 ft
                ' member gives 12 × 0.3048 = 3.6576 m.
                Case LengthUnit.Meter
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 0.01
                        Case LengthUnit.Foot
                            GetLengthFactor = 0.3048
                        Case LengthUnit.Inch
                            GetLengthFactor = 0.0254
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 1000.0
                        Case LengthUnit.Meter
                            GetLengthFactor = 1.0
                        Case LengthUnit.Mile
                            GetLengthFactor = 1609.344
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.001
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 1853.18528
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 1852.0
                        Case LengthUnit.Yard
                            GetLengthFactor = 0.9144
                    End Select

                ' Mile factors are short decimals, so round trips drift slightly: 1609.344 m per
                ' mile × 0.00062137 mile per m ≈ 0.999998.
                Case LengthUnit.Mile
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 0.00000621
                        Case LengthUnit.Foot
                            GetLengthFactor = 0.00018939
                        Case LengthUnit.Inch
                            GetLengthFactor = 0.00001578
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 0.62137119
                        Case LengthUnit.Meter
                            GetLengthFactor = 0.00062137
                        Case LengthUnit.Mile
                            GetLengthFactor = 1.0
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.00000062
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 1.1515159488479998
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 1.15077945
                        Case LengthUnit.Yard
                            GetLengthFactor = 0.00056818
                    End Select

                ' Millimeter targets are the Meter targets times 1000, so 1 in gives 25.4 mm and 1
                ' UK nautical mile gives 1853185.28 mm.
                Case LengthUnit.Millimeter
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 10.0
                        Case LengthUnit.Foot
                            GetLengthFactor = 304.8
                        Case LengthUnit.Inch
                            GetLengthFactor = 25.4
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 1000000.0
                        Case LengthUnit.Meter
                            GetLengthFactor = 1000.0
                        Case LengthUnit.Mile
                            GetLengthFactor = 1609344.0
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 1.0
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 1853185.28
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 1852000.0
                        Case LengthUnit.Yard
                            GetLengthFactor = 914.4
                    End Select

                ' The UK-to-US nautical mile entries in this block and the next are a reciprocal
                ' pair, 0.99936 and 1.00064 to five decimals.
                Case LengthUnit.UKNauticalMile
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 0.000005396544
                        Case LengthUnit.Foot
                            GetLengthFactor = 0.0001644746688
                        Case LengthUnit.Inch
                            GetLengthFactor = 0.0000137012256
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 0.5396112276480001
                        Case LengthUnit.Meter
                            GetLengthFactor = 0.0005396144256
                        Case LengthUnit.Mile
                            GetLengthFactor = 0.8684200952064
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.0000005396544000000001
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 1.0
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 0.99936
                        Case LengthUnit.Yard
                            GetLengthFactor = 0.0004934240064
                    End Select

                Case LengthUnit.USNauticalMile
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 0.0000054
                        Case LengthUnit.Foot
                            GetLengthFactor = 0.00016458
                        Case LengthUnit.Inch
                            GetLengthFactor = 0.00001371
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 0.5399568
                        Case LengthUnit.Meter
                            GetLengthFactor = 0.00053996
                        Case LengthUnit.Mile
                            GetLengthFactor = 0.86897624
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.00000054
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 1.00064
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 1.0
                        Case LengthUnit.Yard
                            GetLengthFactor = 0.00049374
                    End Select

                ' Yard entries are exact for imperial sources (3 ft, 36 in, 1760 per mile) and are
                ' rounded reciprocals of 0.9144 m per yard for metric ones; e.g. 10 m × 1.0936133
                ' ≈ 10.936 yd.
                Case LengthUnit.Yard
                    Select Case fromUnits
                        Case LengthUnit.Centimeter
                            GetLengthFactor = 0.01093613
                        Case LengthUnit.Foot
                            GetLengthFactor = 0.33333333
                        Case LengthUnit.Inch
                            GetLengthFactor = 0.02777778
                        Case LengthUnit.Kilometer
                            GetLengthFactor = 1093.61329834
                        Case LengthUnit.Meter
                            GetLengthFactor = 1.0936133
                        Case LengthUnit.Mile
                            GetLengthFactor = 1760.0
                        Case LengthUnit.Millimeter
                            GetLengthFactor = 0.00109361
                        Case LengthUnit.UKNauticalMile
                            GetLengthFactor = 2026.6680664902528
                        Case LengthUnit.USNauticalMile
                            GetLengthFactor = 2025.37182852
                        Case LengthUnit.Yard
                            GetLengthFactor = 1.0
                    End Select

            End Select
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the multiplier from a force in fromUnits to toUnits, with the same
    ''' target-then-source lookup as GetLengthFactor and the same 0 result for an unmatched unit.
    ''' The Kilogram units act as force units tied to standard gravity: the Newton block maps 1
    ''' Kilogram to 9.80665 N. Example: 2 kip to kN gives 2 × 4.448221615 = 8.89644323 kN.
    ''' </summary>
    Function GetForceFactor(ByVal fromUnits As ForceUnit, ByVal toUnits As ForceUnit) As Double
        'Returns conversion factor for Force fromUnits -> toUnits
        Try
            Select Case toUnits
                Case ForceUnit.Kilogram
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 1.0
                        Case ForceUnit.Kilonewton
                            ' 1000 N / 9.80665 N per kilogram ≈ 101.971621298, the reciprocal of
                            ' the 0.00980665 entry in the Kilonewton block.
                            GetForceFactor = 101.971621298
                        Case ForceUnit.Kip
                            GetForceFactor = 453.592369999
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 1000000.0
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 101971621.298
                        Case ForceUnit.Meganewton
                            GetForceFactor = 101971.621
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 1000.0
                        Case ForceUnit.Newton
                            GetForceFactor = 0.101971621
                        Case ForceUnit.Pound
                            GetForceFactor = 0.45359237
                        Case ForceUnit.ShortTon
                            GetForceFactor = 907.18474
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 453592.369999
                    End Select

                Case ForceUnit.Kilonewton
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 0.00980665
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 1.0
                        Case ForceUnit.Kip
                            GetForceFactor = 4.448221615
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 9806.65
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 1000000.0
                        Case ForceUnit.Meganewton
                            GetForceFactor = 1000.0
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 9.80665
                        Case ForceUnit.Newton
                            GetForceFactor = 0.001
                        Case ForceUnit.Pound
                            GetForceFactor = 0.004448222
                        Case ForceUnit.ShortTon
                            GetForceFactor = 8.896443231
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 4448.221615
                    End Select

                ' Kip, Pound, ShortTon and ThousandKip are related by exact ratios: 1 kip = 1000
                ' lb, 1 short ton = 2000 lb = 2 kip, and 1 thousand-kip = 1000 kip.
                Case ForceUnit.Kip
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 0.002204623
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 0.224808943
                        Case ForceUnit.Kip
                            GetForceFactor = 1.0
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 2204.623
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 224808.943
                        Case ForceUnit.Meganewton
                            GetForceFactor = 224.809
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 2.204622622
                        Case ForceUnit.Newton
                            GetForceFactor = 0.000224809
                        Case ForceUnit.Pound
                            GetForceFactor = 0.001
                        Case ForceUnit.ShortTon
                            GetForceFactor = 2.0
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 1000.0
                    End Select

                ' The mega units are 10^6 of their base, so 1 metric tonne (1000 kilograms) gives
                ' 0.001 MegaKilogram.
                Case ForceUnit.MegaKilogram
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 0.000001
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 0.00010197162129779283
                        Case ForceUnit.Kip
                            GetForceFactor = 0.00045359229219689716
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 1.0
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 101.97162129779282
                        Case ForceUnit.Meganewton
                            GetForceFactor = 0.10197162129779283
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 0.001
                        Case ForceUnit.Newton
                            GetForceFactor = 0.00000010197162129779283
                        Case ForceUnit.Pound
                            GetForceFactor = 0.00000045359236996888625
                        Case ForceUnit.ShortTon
                            GetForceFactor = 0.0009071849958859161
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 0.4535922921968972
                    End Select

                ' 1 MegaKilonewton is 1000 Meganewton, so the Meganewton source maps to 0.001 here
                ' and the matching entry in the Meganewton block is 1000.
                Case ForceUnit.MegaKilonewton
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 0.000000009806649999980077
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 0.000001
                        Case ForceUnit.Kip
                            GetForceFactor = 0.000004448221617233439
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 0.009806649999980077
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 1.0
                        Case ForceUnit.Meganewton
                            GetForceFactor = 0.001
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 0.00000980665002863885
                        Case ForceUnit.Newton
                            GetForceFactor = 0.000000001
                        Case ForceUnit.Pound
                            GetForceFactor = 0.000000004448221615254771
                        Case ForceUnit.ShortTon
                            GetForceFactor = 0.000008896443194893527
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 0.004448221617233439
                    End Select

                ' The kilonewton and newton entries here are exact powers of ten: 1 kN = 0.001 MN
                ' and 1 N = 0.000001 MN.
                Case ForceUnit.Meganewton
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 0.00000980665002863885
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 0.001
                        Case ForceUnit.Kip
                            GetForceFactor = 0.004448220489393218
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 9.80665002863885
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 1000.0
                        Case ForceUnit.Meganewton
                            GetForceFactor = 1.0
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 0.009806613580198487
                        Case ForceUnit.Newton
                            GetForceFactor = 0.000001
                        Case ForceUnit.Pound
                            GetForceFactor = 0.000004448221617233439
                        Case ForceUnit.ShortTon
                            GetForceFactor = 0.008896480552293513
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 4.4482204893932185
                    End Select

                ' MetricTonne is 1000 kilograms of force, so kilonewton to tonne is 1 / 9.80665 ≈
                ' 0.101971621, while the Kilonewton block maps tonne to kilonewton as 9.80665.
                Case ForceUnit.MetricTonne
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 0.001
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 0.101971621
                        Case ForceUnit.Kip
                            GetForceFactor = 0.45359237
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 1000.0
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 101971.621
                        Case ForceUnit.Meganewton
                            GetForceFactor = 101.972
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 1.0
                        Case ForceUnit.Newton
                            GetForceFactor = 0.000101972
                        Case ForceUnit.Pound
                            GetForceFactor = 0.000453592
                        Case ForceUnit.ShortTon
                            GetForceFactor = 0.90718474
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 453.59237
                    End Select

                ' Newton targets hold the base factors that most other blocks derive from; e.g. 3
                ' metric tonnes × 9806.65 = 29419.95 N.
                Case ForceUnit.Newton
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 9.80665
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 1000.0
                        Case ForceUnit.Kip
                            GetForceFactor = 4448.221615
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 9806650.0
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 1000000000.0
                        Case ForceUnit.Meganewton
                            GetForceFactor = 1000000.0
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 9806.65
                        Case ForceUnit.Newton
                            GetForceFactor = 1.0
                        Case ForceUnit.Pound
                            GetForceFactor = 4.448221615
                        Case ForceUnit.ShortTon
                            GetForceFactor = 8896.443230521
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 4448221.615255
                    End Select

                ' 1 N ≈ 0.224808943 lb, so 10 kN × 224.8089431 ≈ 2248.09 lb.
                Case ForceUnit.Pound
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 2.204622622
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 224.8089431
                        Case ForceUnit.Kip
                            GetForceFactor = 1000.0
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 2204622.622
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 224808943.1
                        Case ForceUnit.Meganewton
                            GetForceFactor = 224808.943
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 2204.622621852
                        Case ForceUnit.Newton
                            GetForceFactor = 0.224808943
                        Case ForceUnit.Pound
                            GetForceFactor = 1.0
                        Case ForceUnit.ShortTon
                            GetForceFactor = 2000.0
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 1000000.0
                    End Select

                ' ShortTon targets are the Pound targets divided by 2000; e.g. 1 kip gives 1000 /
                ' 2000 = 0.5 short ton.
                Case ForceUnit.ShortTon
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 0.001102311
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 0.112404472
                        Case ForceUnit.Kip
                            GetForceFactor = 0.5
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 1102.311
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 112404.472
                        Case ForceUnit.Meganewton
                            GetForceFactor = 112.404
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 1.102311311
                        Case ForceUnit.Newton
                            GetForceFactor = 0.000112404
                        Case ForceUnit.Pound
                            GetForceFactor = 0.0005
                        Case ForceUnit.ShortTon
                            GetForceFactor = 1.0
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 500.0
                    End Select

                ' ThousandKip targets are the Kip targets divided by 1000; e.g. 1 ShortTon gives 2
                ' / 1000 = 0.002.
                Case ForceUnit.ThousandKip
                    Select Case fromUnits
                        Case ForceUnit.Kilogram
                            GetForceFactor = 0.0000022046226218536362
                        Case ForceUnit.Kilonewton
                            GetForceFactor = 0.0002248089431128759
                        Case ForceUnit.Kip
                            GetForceFactor = 0.001
                        Case ForceUnit.MegaKilogram
                            GetForceFactor = 2.204622621853636
                        Case ForceUnit.MegaKilonewton
                            GetForceFactor = 224.80894311287588
                        Case ForceUnit.Meganewton
                            GetForceFactor = 0.22480894309998845
                        Case ForceUnit.MetricTonne
                            GetForceFactor = 0.002204622621848776
                        Case ForceUnit.Newton
                            GetForceFactor = 0.00000022480894309998844
                        Case ForceUnit.Pound
                            GetForceFactor = 0.000001
                        Case ForceUnit.ShortTon
                            GetForceFactor = 0.002
                        Case ForceUnit.ThousandKip
                            GetForceFactor = 1.0
                    End Select

            End Select
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the multiplier between degrees and radians. Only these two units have cases, and any
    ''' other unit returns 0. 57.2957795 is 180/π, so π/2 rad × 57.2957795 ≈ 90°.
    ''' </summary>
    Function GetRotationFactor(ByVal fromUnits As RotationUnit, ByVal toUnits As RotationUnit) As Double
        'Returns conversion factor for Rotation fromUnits -> toUnits
        Try
            Select Case toUnits
                Case RotationUnit.Degree
                    Select Case fromUnits
                        Case RotationUnit.Degree
                            GetRotationFactor = 1.0
                        Case RotationUnit.Radian
                            GetRotationFactor = 57.2957795
                    End Select
                Case RotationUnit.Radian
                    Select Case fromUnits
                        Case RotationUnit.Degree
                            ' This is π/180, so 45° × 0.0174532925 ≈ 0.7854 rad.
                            GetRotationFactor = 0.0174532925
                        Case RotationUnit.Radian
                            GetRotationFactor = 1.0
                    End Select
            End Select
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Temperature scales differ by an offset as well as a scale, so no single multiplier can
    ''' convert between them. Only a unit paired with itself returns 1. Every mixed pair falls
    ''' through all cases and returns the default 0, so callers need to detect those pairs and
    ''' convert them separately.
    ''' </summary>
    Function GetTemperatureFactor(ByVal fromUnits As TemperatureUnit, ByVal toUnits As TemperatureUnit) As Double
        'Returns conversion factor for Temperature fromUnits -> toUnits
        Try
            Select Case toUnits
                Case TemperatureUnit.Centigrade
                    Select Case fromUnits
                        Case TemperatureUnit.Centigrade
                            GetTemperatureFactor = 1.0
                    End Select
                Case TemperatureUnit.Fahrenheit
                    'All temperature conversions need to be handled as special cases
                    Select Case fromUnits
                        Case TemperatureUnit.Fahrenheit
                            GetTemperatureFactor = 1.0

                    End Select
                Case TemperatureUnit.Kelvin
                    'All temperature conversions need to be handled as special cases
                    Select Case fromUnits
                        Case TemperatureUnit.Kelvin
                            GetTemperatureFactor = 1.0
                    End Select
            End Select

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the multiplier from a duration in fromUnits to toUnits, looked up by target unit and
    ''' then source unit, with 0 for an unmatched unit. Example: 90 minutes to hours gives 90 ×
    ''' 0.016666666666666666 = 1.5.
    ''' </summary>
    Function GetTimeFactor(ByVal fromUnits As TimeUnit, ByVal toUnits As TimeUnit) As Double
        'Returns conversion factor for Time fromUnits -> toUnits
        Try
            Select Case toUnits
                Case TimeUnit.Day
                    Select Case fromUnits
                        Case TimeUnit.Day
                            GetTimeFactor = 1.0
                        Case TimeUnit.Hour
                            ' This entry is 1/24 at full Double precision. The next two are 1/1440
                            ' and 1/86400, rounded to fewer digits.
                            GetTimeFactor = 0.041666666666666664
                        Case TimeUnit.Minute
                            GetTimeFactor = 0.000694444444
                        Case TimeUnit.Second
                            GetTimeFactor = 0.0000115740741
                        Case TimeUnit.Week
                            GetTimeFactor = 7.0
                    End Select

                ' Hour targets: 1 week = 7 × 24 = 168 h.
                Case TimeUnit.Hour
                    Select Case fromUnits
                        Case TimeUnit.Day
                            GetTimeFactor = 24.0
                        Case TimeUnit.Hour
                            GetTimeFactor = 1.0
                        Case TimeUnit.Minute
                            GetTimeFactor = 0.016666666666666666
                        Case TimeUnit.Second
                            GetTimeFactor = 0.000277777778
                        Case TimeUnit.Week
                            GetTimeFactor = 168.0
                    End Select

                Case TimeUnit.Minute
                    Select Case fromUnits
                        Case TimeUnit.Day
                            GetTimeFactor = 1440.0
                        Case TimeUnit.Hour
                            GetTimeFactor = 60.0
                        Case TimeUnit.Minute
                            GetTimeFactor = 1.0
                        Case TimeUnit.Second
                            GetTimeFactor = 0.016666666666666666
                        Case TimeUnit.Week
                            GetTimeFactor = 10080.0
                    End Select

                ' Second targets are exact integers; 604800 = 7 × 86400 seconds per week.
                Case TimeUnit.Second
                    Select Case fromUnits
                        Case TimeUnit.Day
                            GetTimeFactor = 86400.0
                        Case TimeUnit.Hour
                            GetTimeFactor = 3600.0
                        Case TimeUnit.Minute
                            GetTimeFactor = 60.0
                        Case TimeUnit.Second
                            GetTimeFactor = 1.0
                        Case TimeUnit.Week
                            GetTimeFactor = 604800.0
                    End Select

                ' Week targets are the reciprocals of 7, 168, 10080 and 604800; e.g. 1/7 ≈
                ' 0.142857 weeks per day.
                Case TimeUnit.Week
                    Select Case fromUnits
                        Case TimeUnit.Day
                            GetTimeFactor = 0.14285714285714285
                        Case TimeUnit.Hour
                            GetTimeFactor = 0.005952380952380952
                        Case TimeUnit.Minute
                            GetTimeFactor = 0.0000992063492063492
                        Case TimeUnit.Second
                            GetTimeFactor = 0.0000016534391534391535
                        Case TimeUnit.Week
                            GetTimeFactor = 1.0
                    End Select

            End Select

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns a note naming the source format, followed by the current date and time. A file type
    ''' without a case gets the empty string assigned before the Select.
    ''' </summary>
    Function GetImportNote(ByVal fileType As FileType) As String
        'Returns the basic import note for the current file type
        GetImportNote = ""

        Select Case fileType
            Case FileType.STRUCAD3D
                ' The & operator turns Date.Now into text in the current culture's date and time
                ' format, so the stamp's layout depends on regional settings.
                GetImportNote = "Imported from StruCAD*3D file - " & Date.Now
            Case FileType.RISA3D
                GetImportNote = "Imported from RISA-3D file - " & Date.Now
            Case FileType.STAAD
                GetImportNote = "Imported from STAAD file - " & Date.Now
        End Select
    End Function

    ''' <summary>
    ''' Fills the module's db* fields from the model's database units. Call it once the model is
    ''' available and before any code reads those fields or passes them to the Get...Factor
    ''' functions. Each recognised setting names force, length and temperature together, so one case
    ''' sets all three. An exception from the model call is swallowed, which leaves every field,
    ''' including rotation and time, at its previous value.
    ''' </summary>
    Public Sub ExtractSAP2000DBUnits(ByVal sapModel As SAP2000v16.cSapModel)

        Try
            ' Obtain database units from model
            dbUnits = sapModel.GetDatabaseUnits

            ' A setting without a case here updates dbUnits only; the three split fields keep
            ' their earlier values.
            Select Case dbUnits
                ' Setting names read force_length_temperature; kgf_cm_C means kilogram force,
                ' centimeter and Centigrade.
                Case SAP2000v16.eUnits.kgf_cm_C
                    dbForceUnits = ForceUnit.Kilogram
                    dbLengthUnits = LengthUnit.Centimeter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.kgf_m_C
                    dbForceUnits = ForceUnit.Kilogram
                    dbLengthUnits = LengthUnit.Meter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.kgf_mm_C
                    dbForceUnits = ForceUnit.Kilogram
                    dbLengthUnits = LengthUnit.Millimeter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                ' In this list only the kip and pound settings use Fahrenheit; every other case
                ' sets Centigrade.
                Case SAP2000v16.eUnits.kip_ft_F
                    dbForceUnits = ForceUnit.Kip
                    dbLengthUnits = LengthUnit.Foot
                    dbTemperatureUnits = TemperatureUnit.Fahrenheit
                Case SAP2000v16.eUnits.kip_in_F
                    dbForceUnits = ForceUnit.Kip
                    dbLengthUnits = LengthUnit.Inch
                    dbTemperatureUnits = TemperatureUnit.Fahrenheit
                Case SAP2000v16.eUnits.kN_cm_C
                    dbForceUnits = ForceUnit.Kilonewton
                    dbLengthUnits = LengthUnit.Centimeter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.kN_m_C
                    dbForceUnits = ForceUnit.Kilonewton
                    dbLengthUnits = LengthUnit.Meter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.kN_mm_C
                    dbForceUnits = ForceUnit.Kilonewton
                    dbLengthUnits = LengthUnit.Millimeter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.lb_ft_F
                    dbForceUnits = ForceUnit.Pound
                    dbLengthUnits = LengthUnit.Foot
                    dbTemperatureUnits = TemperatureUnit.Fahrenheit
                Case SAP2000v16.eUnits.lb_in_F
                    dbForceUnits = ForceUnit.Pound
                    dbLengthUnits = LengthUnit.Inch
                    dbTemperatureUnits = TemperatureUnit.Fahrenheit
                Case SAP2000v16.eUnits.N_cm_C
                    dbForceUnits = ForceUnit.Newton
                    dbLengthUnits = LengthUnit.Centimeter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.N_m_C
                    dbForceUnits = ForceUnit.Newton
                    dbLengthUnits = LengthUnit.Meter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.N_mm_C
                    dbForceUnits = ForceUnit.Newton
                    dbLengthUnits = LengthUnit.Millimeter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                ' Ton in these setting names maps to the MetricTonne force unit, not ShortTon.
                Case SAP2000v16.eUnits.Ton_cm_C
                    dbForceUnits = ForceUnit.MetricTonne
                    dbLengthUnits = LengthUnit.Centimeter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.Ton_m_C
                    dbForceUnits = ForceUnit.MetricTonne
                    dbLengthUnits = LengthUnit.Meter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
                Case SAP2000v16.eUnits.Ton_mm_C
                    dbForceUnits = ForceUnit.MetricTonne
                    dbLengthUnits = LengthUnit.Millimeter
                    dbTemperatureUnits = TemperatureUnit.Centigrade
            End Select

            'The database units do not include Rotation or Time so assuming Radian and Second are default.
            dbRotationUnits = RotationUnit.Radian
            ' Set on every call that gets past the model query, whatever case was taken, so these
            ' two never depend on the model's setting.
            dbTimeUnits = TimeUnit.Second

        Catch ex As Exception
        End Try

    End Sub

End Module
