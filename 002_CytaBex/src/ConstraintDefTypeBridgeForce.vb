''' <summary>
''' Reads one force component at a bridge superstructure section cut from the analysis results,
''' using Name for the bridge and Location for the cut index. CheckValidity must pass first, because
''' it confirms the bridge has cuts and that Location is within range. RetrieveConstraintValue then
''' requests the chosen Component and reduces the returned rows to a single value. Failed result
''' calls throw instead of returning a flag.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)>
Public Class ConstraintDefTypeBridgeForce : Inherits ConstraintDefinitionBase

    ''' <summary>
    ''' Constraint type string
    ''' </summary>
    Public Overrides ReadOnly Property Type As String
        Get
            Return "Bridge Force"
        End Get
    End Property

    ''' <summary>
    ''' CheckValidity
    ''' </summary>
    Public Overrides Function CheckValidity(ByRef plugin As cPlugin) As Boolean
        Dim tmp As Integer
        ' A zero return code means success, and the call writes the cut count into tmp. Any other
        ' code makes the constraint invalid.
        Dim ret As Integer = plugin.sapModel.BridgeAdvancedSuper.CountSuperCut(Me.Name, tmp)
        If ret <> 0 Then
            Return False
        End If
        If tmp <= 0 Then
            Return False
        End If
        ' Location is treated as a zero-based cut index. With 5 cuts, "4" passes and "5" fails.
        If CInt(Me.Location) >= tmp Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Retrieve constraint value
    ''' </summary>
    Public Overrides Function RetrieveConstraintValue(ByRef plugin As cPlugin) As Double

        Dim bName As String = Me.Name
        Dim segNum As Integer = Me.Location

        Dim P(), V2(), V3(), T(), M2(), M3() As Double

        Dim Va As Integer
        Dim LoadCases(), StepType() As String
        Dim StepNum() As Double

        Dim getP As Boolean = False
        Dim getV2 As Boolean = False
        Dim getV3 As Boolean = False
        Dim getT As Boolean = False
        Dim getM2 As Boolean = False
        Dim getM3 As Boolean = False

        ' Only the requested component's flag is raised. An unrecognised Component leaves all six
        ' False.
        Select Case Me.Component

            Case "P" : getP = True
            Case "V2" : getV2 = True
            Case "V3" : getV3 = True
            Case "T" : getT = True
            Case "M2" : getM2 = True
            Case "M3" : getM3 = True

        End Select

        Dim NumberResults As Integer = 1

        Dim ret As Integer = plugin.sapModel.Results.BridgeSuperCutForces( _
            bName, segNum, _
            getP, getV2, getV3, getT, getM2, getM3, _
            NumberResults, Va, LoadCases, StepType, StepNum, _
            P, V2, V3, T, M2, M3)
        If ret <> 0 Then
            Throw New System.Exception("Unable to retrieve bridge force constraint values.")
        End If

        Dim ptr() As Double

        ' Component must match one of these six names, or ptr is left without an array.
        Select Case Me.Component

            Case "P" : ptr = P
            Case "V2" : ptr = V2
            Case "V3" : ptr = V3
            Case "T" : ptr = T
            Case "M2" : ptr = M2
            Case "M3" : ptr = M3

        End Select

        Dim FirstIteration As Boolean = True
        Dim intIndex As Integer = -1

        ' The first row is taken, and a row with step number zero replaces it.
        For stepN As Integer = 0 To StepNum.Length - 1
            If FirstIteration = True Or StepNum(stepN) = 0 Then
                intIndex = stepN
            End If
            FirstIteration = False
        Next

        ' intIndex can stay -1 only when StepNum is empty, because any non-empty result sets it to
        ' at least 0.
        If intIndex >= 0 Then
            ' M2 alone is returned with its sign flipped. For example, a result of 12.5 comes back
            ' as -12.5.
            If Me.Component = "M2" Then
                Return -(ptr(intIndex))
            Else
                Return ptr(intIndex)
            End If
        Else
            Throw New System.Exception("Unable to extract bridge force constraint values.")
        End If

    End Function

End Class
