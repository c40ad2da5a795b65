''' <summary>
''' Reads one reaction force or moment at a named joint from the joint reaction results.
''' CheckValidity confirms that the point exists. RetrieveConstraintValue selects the F1 to M3 array
''' named by Component and returns the value from the first row reported for that joint.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)>
Public Class ConstraintDefTypeJointReaction : Inherits ConstraintDefinitionBase

    ''' <summary>
    ''' Constraint type string
    ''' </summary>
    Public Overrides ReadOnly Property Type As String
        Get
            Return "Joint Reaction"
        End Get
    End Property

    ''' <summary>
    ''' CheckValidity
    ''' </summary>
    Public Overrides Function CheckValidity(ByRef plugin As cPlugin) As Boolean
        Dim guid As String
        ' Validity rests only on the lookup's return code, and the GUID itself goes unused.
        If plugin.sapModel.PointObj.GetGUID(Me.Name, guid) <> 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Retrieve constraint value
    ''' </summary>
    Public Overrides Function RetrieveConstraintValue(ByRef plugin As cPlugin) As Double

        Dim objName As String = Me.Name
        Dim objType As SAP2000v16.eItemTypeElm = SAP2000v16.eItemTypeElm.ObjectElm

        Dim F1() As Double
        Dim F2() As Double
        Dim F3() As Double
        Dim M1() As Double
        Dim M2() As Double
        Dim M3() As Double

        Dim Obj() As String
        Dim NumberResults As Integer, ElmName() As String, LoadCases() As String, StepType() As String, StepNum() As Double

        ' ObjectElm makes objName be read as a point object name. Every output array is indexed by
        ' the same result row.
        Dim ret As Integer = plugin.sapModel.Results.JointReact(objName, objType, NumberResults, Obj, ElmName, LoadCases, StepType, StepNum, F1, F2, F3, M1, M2, M3)
        If ret <> 0 Then
            Throw New System.Exception("Unable to retrieve reaction constraint values.")
        End If

        ' The first row whose Obj equals the joint name is chosen, whatever its load case or step.
        ' No match yields -1, and indexing then throws.
        Dim intIndex As Integer = Array.IndexOf(Obj, objName)
        Dim ptr() As Double

        ' Any Component outside F1 to M3 leaves ptr with no array.
        Select Case Me.Component
            Case "F1" : ptr = F1
            Case "F2" : ptr = F2
            Case "F3" : ptr = F3
            Case "M1" : ptr = M1
            Case "M2" : ptr = M2
            Case "M3" : ptr = M3
        End Select

        Return ptr(intIndex)

    End Function

End Class
