''' <summary>
''' Reads one translation or rotation component of a named joint from the joint displacement
''' results. CheckValidity confirms that the point exists. RetrieveConstraintValue picks the U1 to
''' R3 array named by Component and returns the entry from the first row reported for that joint.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)>
Public Class ConstraintDefTypeJointDisplacement : Inherits ConstraintDefinitionBase

    ''' <summary>
    ''' Constraint type string
    ''' </summary>
    Public Overrides ReadOnly Property Type As String
        Get
            Return "Joint Displacement"
        End Get
    End Property

    ''' <summary>
    ''' CheckValidity
    ''' </summary>
    Public Overrides Function CheckValidity(ByRef plugin As cPlugin) As Boolean
        Dim guid As String
        ' The point's GUID is discarded, and a zero return code alone marks the joint as present.
        If plugin.sapModel.PointObj.GetGUID(Me.Name, guid) <> 0 Then Return False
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
        Dim ElmName() As String
        Dim LoadCases() As String
        Dim StepType() As String
        Dim StepNum() As Double

        Dim U1() As Double
        Dim U2() As Double
        Dim U3() As Double
        Dim R1() As Double
        Dim R2() As Double
        Dim R3() As Double

        ' ObjectElm makes objName be read as a point object name. The output arrays are parallel,
        ' one entry per result row.
        Dim ret As Integer = plugin.sapModel.Results.JointDispl(objName, objType, _
                                                                Va, Obj, ElmName, LoadCases, _
                                                                StepType, StepNum, _
                                                                U1, U2, U3, R1, R2, R3)
        If ret <> 0 Then
            Throw New System.Exception("Unable to retrieve displacement constraint values.")
        End If

        ' Only the first row naming this joint is used, so later rows for the same joint are
        ' skipped. With no match, intIndex is -1 and the final indexing throws.
        Dim intIndex As Integer = Array.IndexOf(Obj, objName)
        Dim ptr() As Double

        ' Component must be one of these six, or ptr stays unassigned and the return fails.
        Select Case Me.Component
            Case "U1" : ptr = U1
            Case "U2" : ptr = U2
            Case "U3" : ptr = U3
            Case "R1" : ptr = R1
            Case "R2" : ptr = R2
            Case "R3" : ptr = R3
        End Select

        Return ptr(intIndex)

    End Function

End Class
