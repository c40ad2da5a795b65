''' <summary>
''' Reads the value of a named generalized displacement from the analysis results. CheckValidity
''' treats a successful type lookup as proof that the definition exists.
''' </summary>
<Serializable(), System.Runtime.InteropServices.ComVisible(False)>
Public Class ConstraintDefTypeGeneralizedDisplacement : Inherits ConstraintDefinitionBase

    ''' <summary>
    ''' Constraint type string
    ''' </summary>
    Public Overrides ReadOnly Property Type As String
        Get
            Return "Generalized Displacement"
        End Get
    End Property

    ''' <summary>
    ''' CheckValidity
    ''' </summary>
    Public Overrides Function CheckValidity(ByRef plugin As cPlugin) As Boolean
        Dim tmp As Integer
        ' tmp receives the type, but only the return code is used.
        If plugin.sapModel.GDispl.GetType(Me.Name, tmp) <> 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Retrieve constraint value
    ''' </summary>
    Public Overrides Function RetrieveConstraintValue(ByRef plugin As cPlugin) As Double

        Dim gdName As String = Me.Name
        Dim NumberResults As Integer
        Dim Obj(), LoadCases(), StepType(), DType() As String
        Dim StepNum(), GDispl() As Double
        Dim ret As Integer = plugin.sapModel.Results.GeneralizedDispl(gdName, NumberResults, Obj, LoadCases, StepType, StepNum, DType, GDispl)
        If ret <> 0 Then
            Throw New System.Exception("Unable to retrieve generalized displacement constraint values.")
        End If
        ' IndexOf takes the first row whose Obj equals the name, regardless of load case or step.
        ' If nothing matches it gives -1, and indexing GDispl then throws.
        Dim intIndex As Integer = Array.IndexOf(Obj, gdName)
        Dim ptr() As Double = GDispl
        Return ptr(intIndex)

    End Function

End Class
