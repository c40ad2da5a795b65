''' <summary>
''' Reads one frame force component for a named frame object and reduces the result rows to one
''' value. Component chooses among the P, V2, V3, T, M2 and M3 arrays. Location then chooses which
''' row: the first, the last, the largest or the smallest. CheckValidity only confirms the frame
''' exists. Retrieval throws when the results call fails or when no row is selected.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)>
Public Class ConstraintDefTypeFrameForce : Inherits ConstraintDefinitionBase

    ''' <summary>
    ''' Constraint type string
    ''' </summary>
    Public Overrides ReadOnly Property Type As String
        Get
            Return "Frame Force"
        End Get
    End Property

    ''' <summary>
    ''' CheckValidity
    ''' </summary>
    Public Overrides Function CheckValidity(ByRef plugin As cPlugin) As Boolean
        Dim guid As String
        ' Only the return code of the GUID lookup decides validity, and the GUID itself is
        ' discarded.
        If plugin.sapModel.FrameObj.GetGUID(Me.Name, guid) <> 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Retrieve constraint value
    ''' </summary>
    Public Overrides Function RetrieveConstraintValue(ByRef plugin As cPlugin) As Double

        Dim elementName As String = Me.Name
        Dim Obj() As String = Nothing
        Dim ObjSta() As Double = Nothing
        Dim elm As SAP2000v16.eItemTypeElm = SAP2000v16.eItemTypeElm.ObjectElm
        Dim NumberResults As Integer
        Dim ElmName() As String = Nothing
        Dim ElmSta() As Double = Nothing
        Dim LoadCases() As String = Nothing
        Dim StepNum() As Double = Nothing
        Dim StepType() As String = Nothing
        Dim P() As Double = Nothing
        Dim V2() As Double = Nothing
        Dim V3() As Double = Nothing
        Dim T() As Double = Nothing
        Dim M2() As Double = Nothing
        Dim M3() As Double = Nothing

        ' ObjectElm makes elementName be read as an object name. All output arrays share one index
        ' per result row.
        Dim ret As Integer = plugin.sapModel.Results.FrameForce( _
            elementName, elm, NumberResults, Obj, ObjSta, ElmName, ElmSta, LoadCases, StepType, StepNum, _
            P, V2, V3, T, M2, M3)
        If ret <> 0 Then
            Throw New System.Exception("Unable to retrieve frame force constraint values.")
        End If

        Dim ptr() As Double
        ' A Component outside these six leaves ptr unset, so any later indexing of it fails.
        Select Case Me.Component
            Case "P"
                ptr = P
            Case "V2"
                ptr = V2
            Case "V3"
                ptr = V3
            Case "T"
                ptr = T
            Case "M2"
                ptr = M2
            Case "M3"
                ptr = M3
        End Select

        Dim FirstIteration As Boolean = True
        Dim intIndex As Integer = -1
        Dim PMax As Double? = Nothing

        ' FirstIteration keeps its initial True throughout, so the condition below holds for every
        ' row.
        For stepN As Integer = 0 To StepNum.Length - 1
            If FirstIteration = True Or StepNum(stepN) = 0 Then
                ' As an example, take M3 values -3, 5, -8, 5. EndI returns -3 from row 0, and EndJ
                ' returns 5 from row 3. Max returns 5 from row 1, because the tie at row 3 is not
                ' strictly greater. Min returns -8 from row 2.
                Select Case Me.Location
                    Case "EndI"
                        intIndex = stepN
                        Exit For
                    Case "EndJ"
                        intIndex = stepN
                    Case "Max"
                        ' The first row seeds PMax, and only a strictly better value replaces it
                        ' afterwards.
                        If PMax.HasValue Then
                            If Not (ptr(stepN) > PMax) Then Continue For
                        End If
                        PMax = ptr(stepN)
                        intIndex = stepN
                    Case "Min"
                        If PMax.HasValue Then
                            If Not (ptr(stepN) < PMax) Then Continue For
                        End If
                        PMax = ptr(stepN)
                        intIndex = stepN
                End Select
            End If
        Next

        ' An empty result or an unknown Location leaves intIndex at -1 and raises this exception.
        If intIndex >= 0 Then
            Return ptr(intIndex)
        Else
            Throw New System.Exception("Unable to extract frame force constraint values.")
        End If

    End Function

End Class
