''' <summary>
''' Reads one deformation component of a named link from the link deformation results and reduces
''' the result rows to one value. Component picks one of the U1 to R3 arrays. Location picks the
''' row. CheckValidity only confirms that the link exists. A failed results call or an unmatched
''' Location raises an exception.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)>
Public Class ConstraintDefTypeLinkDeformation : Inherits ConstraintDefinitionBase

    ''' <summary>
    ''' Constraint type string
    ''' </summary>
    Public Overrides ReadOnly Property Type As String
        Get
            Return "Link Deformation"
        End Get
    End Property

    ''' <summary>
    ''' CheckValidity
    ''' </summary>
    Public Overrides Function CheckValidity(ByRef plugin As cPlugin) As Boolean
        Dim guid As String
        ' The GUID serves only as an existence check, so a nonzero return code marks the link as
        ' absent.
        If plugin.sapModel.LinkObj.GetGUID(Me.Name, guid) <> 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Retrieve constraint value
    ''' </summary>
    Public Overrides Function RetrieveConstraintValue(ByRef plugin As cPlugin) As Double

        Dim objName As String = Me.Name
        Dim objType As SAP2000v16.eItemTypeElm = SAP2000v16.eItemTypeElm.ObjectElm

        Dim Va As Integer
        Dim Obj() As String
        Dim ElmName() As String, LoadCases() As String
        Dim StepNum() As Double, StepType() As String
        Dim U1() As Double, U2() As Double, U3() As Double
        Dim R1() As Double, R2() As Double, R3() As Double

        ' ObjectElm makes objName be read as a link object name. The returned arrays are parallel,
        ' one entry per result row.
        Dim ret As Integer = plugin.sapModel.Results.LinkDeformation(objName, objType, Va, Obj, ElmName, LoadCases, StepType, StepNum, _
                                                                     U1, U2, U3, R1, R2, R3)
        If ret <> 0 Then
            Throw New System.Exception("Unable to retrieve link deformation constraint values.")
        End If

        Dim ptr() As Double
        ' A Component other than these six leaves ptr without an array, and indexing it then
        ' fails.
        Select Case Me.Component
            Case "U1" : ptr = U1
            Case "U2" : ptr = U2
            Case "U3" : ptr = U3
            Case "R1" : ptr = R1
            Case "R2" : ptr = R2
            Case "R3" : ptr = R3
        End Select

        Dim FirstIteration As Boolean = True
        Dim intIndex As Integer = -1
        Dim PMax As Double? = Nothing

        ' EndI, or the empty Location the form stores for this type, takes the first row and stops.
        ' EndJ keeps the last row, and Max or Min keep the first row holding the extreme. Example:
        ' 3, 7, 7, -2 picks rows 0, 3, 1 and 3.
        For stepN As Integer = 0 To StepNum.Length - 1
            ' FirstIteration is never set to False in this loop, so every row reaches the Location
            ' test.
            If FirstIteration = True Or StepNum(stepN) = 0 Then
                Select Case Me.Location
                    Case "EndI", ""
                        intIndex = stepN
                        Exit For
                    Case "EndJ"
                        intIndex = stepN
                    Case "Max"
                        ' The first row sets PMax unconditionally, and after that only a strictly
                        ' larger or smaller value moves intIndex.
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

        ' intIndex remains -1 when there were no rows or when Location matched none of the cases.
        If intIndex >= 0 Then
            Return ptr(intIndex)
        Else
            Throw New System.Exception("Unable to extract link deformation constraint values.")
        End If

    End Function

End Class
