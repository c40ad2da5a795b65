''' <summary>
''' Reads one force component of a named link from the link force results and reduces the rows to
''' one value. Component chooses among P, V2, V3, T, M2 and M3. Location then picks the first row,
''' the last row, or the first row holding the maximum or minimum. CheckValidity only confirms that
''' the link exists. Failures throw.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)>
Public Class ConstraintDefTypeLinkForce : Inherits ConstraintDefinitionBase

    ''' <summary>
    ''' Constraint type string
    ''' </summary>
    Public Overrides ReadOnly Property Type As String
        Get
            Return "Link Force"
        End Get
    End Property

    ''' <summary>
    ''' CheckValidity
    ''' </summary>
    Public Overrides Function CheckValidity(ByRef plugin As cPlugin) As Boolean
        Dim guid As String
        ' The GUID is discarded, and only a zero return code counts as valid.
        If plugin.sapModel.LinkObj.GetGUID(Me.Name, guid) <> 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Retrieve constraint value
    ''' </summary>
    Public Overrides Function RetrieveConstraintValue(ByRef plugin As cPlugin) As Double

        Dim objName As String = Me.Name
        Dim objType As SAP2000v16.eItemTypeElm = SAP2000v16.eItemTypeElm.ObjectElm

        Dim Obj() As String
        Dim ElmName() As String, PointElm() As String, LoadCases() As String, StepType() As String
        Dim StepNum() As Double
        Dim P() As Double, V2() As Double, V3() As Double, T() As Double, M2() As Double, M3() As Double
        Dim NumberResults As Integer

        ' ObjectElm makes objName be read as a link object name. PointElm and the other
        ' descriptive arrays are filled but not read afterwards.
        Dim ret As Integer = plugin.sapModel.Results.LinkForce(objName, objType, NumberResults, Obj, ElmName, PointElm, LoadCases, StepType, StepNum, _
                                                               P, V2, V3, T, M2, M3)
        If ret <> 0 Then
            Throw New System.Exception("Unable to retrieve link force constraint values.")
        End If

        Dim ptr() As Double
        ' An unmatched Component leaves ptr unset, so the later indexing fails.
        Select Case Me.Component
            Case "P" : ptr = P
            Case "V2" : ptr = V2
            Case "V3" : ptr = V3
            Case "T" : ptr = T
            Case "M2" : ptr = M2
            Case "M3" : ptr = M3
        End Select

        Dim FirstIteration As Boolean = True, intIndex As Integer = -1
        Dim PMax As Double? = Nothing

        For stepN As Integer = 0 To StepNum.Length - 1
            ' FirstIteration stays True for the whole loop, so every row is considered.
            If FirstIteration = True Or StepNum(stepN) = 0 Then
                Select Case Me.Location
                    ' For example, with values 2, -6, 8, -6, EndI gives row 0 and EndJ gives row
                    ' 3. Max gives row 2. Min gives row 1, because the strict comparison keeps the
                    ' earlier tie.
                    Case "EndI"
                        intIndex = stepN
                        Exit For
                    Case "EndJ"
                        intIndex = stepN
                    Case "Max"
                        ' PMax begins empty, so the first row always seeds Max and Min.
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

        ' No rows, or a Location other than these four, leaves intIndex at -1 and leads here.
        If intIndex >= 0 Then
            Return ptr(intIndex)
        Else
            Throw New System.Exception("Unable to extract link force constraint values.")
        End If

    End Function

End Class
