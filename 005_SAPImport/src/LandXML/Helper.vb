' Converts attribute strings into the LandXML enum values used elsewhere, and parses numeric text
' that may hold an infinity marker. Each Get function is a stateless Shared lookup: it compares
' the input against fixed tokens and returns the matching enum member. Nothing, an empty string,
' padded text or any unlisted token falls through to the enum's Unknown member instead of failing.
' CheckForInfinityValue is the only member here that can throw.
Namespace LandXML
''' <summary>
''' There is no instance state; every member is Shared and is called through the class name.
''' </summary>
Public NotInheritable Class Helper

#Region "Helper Functions - StringToEnum"
    ''' <summary>
    ''' Maps a state attribute. For example, "existing" gives StateType.Existing, but "existing "
    ''' with a trailing space gives StateType.Unknown because the input is not trimmed.
    ''' </summary>
    Public Shared Function GetStateType(ByVal input As String) As StateType
        Select Case input
            Case "abandoned"
                Return StateType.Abandoned
            Case "destroyed"
                Return StateType.Destroyed
            Case "existing"
                Return StateType.Existing
            Case "proposed"
                Return StateType.Proposed
            Case Else
                Return StateType.Unknown
        End Select
    End Function


    ''' <summary>
    ''' Only the two tokens "point" and "curve" are recognised; everything else, including Nothing,
    ''' yields PointGeometryType.Unknown.
    ''' </summary>
    Public Shared Function GetPointGeometryType(ByVal input As String) As PointGeometryType
        Select Case input
            Case "point"
                Return PointGeometryType.Point
            Case "curve"
                Return PointGeometryType.Curve
            Case Else
                Return PointGeometryType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Fourteen tokens map one to one onto DTMAttributeType members. GetSurveyPointType also
    ''' accepts the token "boundary", but each function maps it into its own enum independently.
    ''' </summary>
    Public Shared Function GetDTMAttributeType(ByVal input As String) As DTMAttributeType
        Select Case input
            Case "determinebyfeature"
                Return DTMAttributeType.DetermineByFeature
            Case "donotinclude"
                Return DTMAttributeType.DoNotInclude
            Case "spot"
                Return DTMAttributeType.Spot
            Case "spotandbreak"
                Return DTMAttributeType.SpotAndBreak
            Case "void"
                Return DTMAttributeType.Void
            Case "drapevoid"
                Return DTMAttributeType.DrapeVoid
            Case "breakvoid"
                Return DTMAttributeType.BreakVoid
            Case "island"
                Return DTMAttributeType.Island
            Case "boundary"
                Return DTMAttributeType.Boundary
            Case "contour"
                Return DTMAttributeType.Contour
            Case "feature"
                Return DTMAttributeType.Feature
            Case "ground"
                Return DTMAttributeType.Ground
            Case "xsection"
                Return DTMAttributeType.XSection
            Case "user"
                Return DTMAttributeType.User
            Case Else
                Return DTMAttributeType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Several tokens contain single spaces, so "control point" maps to ControlPoint while "control
    ''' point" or "controlpoint" returns Unknown.
    ''' </summary>
    Public Shared Function GetSurveyRoleType(ByVal input As String) As SurveyRoleType
        Select Case input
            Case "measured"
                Return SurveyRoleType.Measured
            Case "to stake out"
                Return SurveyRoleType.ToStakeOut
            Case "staked out"
                Return SurveyRoleType.StakedOut
            Case "calculated"
                Return SurveyRoleType.Calculated
            Case "assistance point"
                Return SurveyRoleType.AssistancePoint
            Case "user entered point"
                Return SurveyRoleType.UserEnteredPoint
            Case "control point"
                Return SurveyRoleType.ControlPoint
            Case Else
                Return SurveyRoleType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Accepts the abbreviations "cw" and "ccw"; spelled-out forms such as "clockwise" are not
    ''' listed and yield Unknown.
    ''' </summary>
    Public Shared Function GetRotationDirection(ByVal input As String) As RotationDirection
        Select Case input
            Case "cw"
                Return RotationDirection.Clockwise
            Case "ccw"
                Return RotationDirection.CounterClockwise
            Case Else
                Return RotationDirection.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Distinguishes arc and chord curve definitions; any other text gives CurveType.Unknown.
    ''' </summary>
    Public Shared Function GetCurveType(ByVal input As String) As CurveType
        Select Case input
            Case "arc"
                Return CurveType.Arc
            Case "chord"
                Return CurveType.Chord
            Case Else
                Return CurveType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Several tokens here are mixed-case, such as "revBloss" and "weinerBogen". The "rev" prefix
    ''' selects the matching Reverse member.
    ''' </summary>
    Public Shared Function GetSpiralType(ByVal input As String) As SpiralType
        Select Case input
            Case "biquadratic"
                Return SpiralType.Biquadratic
            Case "bloss"
                Return SpiralType.Bloss
            Case "clothoid"
                Return SpiralType.Clothoid
            Case "cosine"
                Return SpiralType.Cosine
            Case "cubic"
                Return SpiralType.Cubic
            Case "sinusoid"
                Return SpiralType.Sinusoid
            Case "revBiquadratic"
                Return SpiralType.ReverseBiquadratic
            Case "revBloss"
                Return SpiralType.ReverseBloss
            Case "revCosine"
                Return SpiralType.ReverseCosine
            Case "revSinusoid"
                Return SpiralType.ReverseSinusoid
            Case "sineHalfWave"
                Return SpiralType.SineHalfwave
            Case "biquadraticParabola"
                Return SpiralType.BiquadraticParabola
            Case "cubicParabola"
                Return SpiralType.CubicParabola
            Case "japaneseCubic"
                Return SpiralType.JapaneseCubic
            Case "radioid"
                Return SpiralType.Radioid
            Case "weinerBogen"
                Return SpiralType.WeinerBogen
            Case Else
                Return SpiralType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Only the modified and deleted statuses are named; any other status text maps to Unknown
    ''' rather than to a default status.
    ''' </summary>
    Public Shared Function GetObservationStatusType(ByVal input As String) As ObservationStatusType
        Select Case input
            Case "modified"
                Return ObservationStatusType.Modified
            Case "deleted"
                Return ObservationStatusType.Deleted
            Case Else
                Return ObservationStatusType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Station direction is either "increasing" or "decreasing"; anything else, including an absent
    ''' attribute passed as Nothing, gives Unknown.
    ''' </summary>
    Public Shared Function GetStationIncrementDirectionType(ByVal input As String) As StationIncrementDirectionType
        Select Case input
            Case "increasing"
                Return StationIncrementDirectionType.Increasing
            Case "decreasing"
                Return StationIncrementDirectionType.Decreasing
            Case Else
                Return StationIncrementDirectionType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Eight point categories are recognised. "natural boundary" needs its space, while plain
    ''' "boundary" maps to SurveyPointType.Boundary.
    ''' </summary>
    Public Shared Function GetSurveyPointType(ByVal input As String) As SurveyPointType
        Select Case input
            Case "monument"
                Return SurveyPointType.Monument
            Case "control"
                Return SurveyPointType.Control
            Case "sideshot"
                Return SurveyPointType.Sideshot
            Case "boundary"
                Return SurveyPointType.Boundary
            Case "natural boundary"
                Return SurveyPointType.NaturalBoundary
            Case "traverse"
                Return SurveyPointType.Traverse
            Case "reference"
                Return SurveyPointType.Reference
            Case "administrative"
                Return SurveyPointType.Administrative
            Case Else
                Return SurveyPointType.Unknown
        End Select
    End Function


    ''' <summary>
    ''' Terrain class for road design, with three tokens; anything else gives Unknown.
    ''' </summary>
    Public Shared Function GetRoadTerrainType(ByVal input As String) As RoadTerrainType
        Select Case input
            Case "flat"
                Return RoadTerrainType.Flat
            Case "rolling"
                Return RoadTerrainType.Rolling
            Case "mountainous"
                Return RoadTerrainType.Mountainous
            Case Else
                Return RoadTerrainType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Functional road class, with three tokens; anything else gives Unknown.
    ''' </summary>
    Public Shared Function GetFunctionalClassType(ByVal input As String) As FunctionalClassType
        Select Case input
            Case "arterial"
                Return FunctionalClassType.Arterial
            Case "collector"
                Return FunctionalClassType.Collector
            Case "local"
                Return FunctionalClassType.Local
            Case Else
                Return FunctionalClassType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' Converts numeric attribute text to Double and turns "INF" into the sentinel -1.0. A literal
    ''' "-1" also returns -1.0, so the result alone cannot tell the two apart.
    ''' </summary>
    Public Shared Function CheckForInfinityValue(ByVal input As String) As Double
        If input = "INF" Then
            Return -1.0
        Else
            ' The text is parsed with the invariant culture's number format, so "1.5" reads the same
            ' on every machine. Text that is not a number throws
            ' InvalidCastException.
            Try
                ' If supplies "0" when input is Nothing, so a missing value returns 0.0. Float
                ' plus AllowThousands accepts surrounding spaces, signs, decimals, exponents and
                ' comma group separators; for example, " 1,234.5e1 " parses to 12345.
                Return Double.Parse(If(input, "0"), Globalization.NumberStyles.Float Or Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture)
            Catch ex As FormatException
                ' An empty string is not replaced by "0", so it also reaches this path. Wrapping
                ' keeps the original FormatException as the InnerException.
                Throw New InvalidCastException(ex.Message, ex)
            End Try
        End If
    End Function

#End Region
End Class
End Namespace
