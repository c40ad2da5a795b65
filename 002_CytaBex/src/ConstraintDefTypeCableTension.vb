''' <summary>
''' Reads the axial force P of a named cable from the frame force results and reduces the returned
''' rows to one value chosen by Location. CheckValidity only tests that a cable with that name
''' exists. RetrieveConstraintValue never consults Component, because P is always the source array.
''' It throws when the results call fails or when no row is selected.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)>
Public Class ConstraintDefTypeCableTension : Inherits ConstraintDefinitionBase

    ''' <summary>
    ''' Constraint type string
    ''' </summary>
    Public Overrides ReadOnly Property Type As String
        Get
            Return "Cable Tension"
        End Get
    End Property

    ''' <summary>
    ''' CheckValidity
    ''' </summary>
    Public Overrides Function CheckValidity(ByRef plugin As cPlugin) As Boolean
        Dim guid As String
        ' The GUID is fetched only as an existence test, so a nonzero return code means no cable
        ' has that name.
        If plugin.sapModel.CableObj.GetGUID(Me.Name, guid) <> 0 Then Return False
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

        ' ObjectElm makes elementName be read as an object name. The output arrays are parallel,
        ' with one entry per result row.
        Dim ret As Integer = plugin.sapModel.Results.FrameForce( _
            elementName, elm, NumberResults, Obj, ObjSta, ElmName, ElmSta, LoadCases, StepType, StepNum, _
            P, V2, V3, T, M2, M3)
        If ret <> 0 Then
            Throw New System.Exception("Unable to retrieve cable force constraint values.")
        End If

        Dim ptr() As Double = P
        Dim FirstIteration As Boolean = True
        Dim intIndex As Integer = -1
        Dim PMax As Double? = Nothing

        ' FirstIteration is never cleared in this loop, so every row passes this test whatever its
        ' step number.
        For stepN As Integer = 0 To StepNum.Length - 1
            If FirstIteration = True Or StepNum(stepN) = 0 Then
                ' EndI stops at row 0 and EndJ ends on the last row. Max and Min keep the first
                ' row holding the extreme, because their comparisons are strict. For example, P
                ' values 4, 9, 9, 1 give rows 0, 3, 1 and 3 respectively.
                Select Case Me.Location
                    Case "EndI"
                        intIndex = stepN
                        Exit For
                    Case "EndJ"
                        intIndex = stepN
                    Case "Max"
                        ' PMax is empty until the first row fills it, so the first row always
                        ' seeds the search.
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

        ' intIndex stays -1 when there are no rows or when Location matched none of the four
        ' cases, and both situations end here.
        If intIndex >= 0 Then
            Return ptr(intIndex)
        Else
            Throw New System.Exception("Unable to extract cable force constraint values.")
        End If


    End Function

End Class
