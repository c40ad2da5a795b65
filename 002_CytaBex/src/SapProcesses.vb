' Runs an iterative optimization of load scale factors against a SAP2000 model through the
' plugin's sapModel API. Execute copies a base load case, writes headers to a log file and a
' report file, runs the case, and measures constraint values and errors. CalculateInfluenceMatrix
' then perturbs each variable load in turn to build a matrix of constraint change per unit scale
' factor. Each loop iteration asks a solver for scale-factor deltas, applies them, reruns the
' analysis and lets CheckTolerancesMet decide whether to stop. RunOneLoadCase sets the shared
' _TERMINATE_FLAG after every analysis, and each caller checks it right after the run to jump to
' cleanup.
Imports SAP2000v16

''' <summary>
''' Not exposed to COM. Execute recreates both output files and changes the ScaleFactor values held
''' in _LOD's load assignments in place, so those factors carry over to any later call.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class SapProcesses

#Region " Fields "

    Private _plugin As cPlugin
    ''' <summary>
    ''' Holds the output path and file name, tolerances, iteration cap, load assignments and
    ''' constraint definitions; the load assignments' ScaleFactor values are updated in place during
    ''' the run.
    ''' </summary>
    Private _LOD As LoadOptimizationDataBase

    ''' <summary>
    ''' Receives the detailed per-iteration trace of vectors, matrices and solver output; created in
    ''' Execute and closed at CleanupAndExit.
    ''' </summary>
    Private _logWriter As IO.StreamWriter
    ''' <summary>
    ''' Receives only headers and the final summary. Both writers are created inside Execute, so
    ''' every method that writes to them must run after that point.
    ''' </summary>
    Private _reportWriter As IO.StreamWriter
    Private _ProgramName As String
    Private _ProgramVersion As String
    Private _ProgramFileVersion As String
    Private _Units As String

    ''' <summary>
    ''' Set by RunOneLoadCase after each analysis; True means the last run did not finish, and
    ''' callers check it at once so no constraint values are read from a failed analysis.
    ''' </summary>
    Private _TERMINATE_FLAG As Boolean = False

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Only stores the inputs; no model access happens until Execute.
    ''' </summary>
    Public Sub New(ByRef plugin As cPlugin, ByVal loadOptimizationData As LoadOptimizationDataBase, _
                   ByVal programName As String, ByVal programVersion As String, _
                   ByVal programFileVersion As String, ByVal units As String)
        _plugin = plugin
        _LOD = loadOptimizationData

        _ProgramName = programName
        _ProgramVersion = programVersion
        _ProgramFileVersion = programFileVersion
        _Units = units

    End Sub

#End Region

    Public Sub Execute()

        Dim ModelStartTime As Date = Now
        Dim ModelStartTimeFileName As String = ModelStartTime.ToString.Replace(" ", "_").Replace("/", "_").Replace(":", "_")

        '*****Create or retrieve load case from which to base subsequent runs for which
        'optimized solution will be determined.
        Dim baseLoadCase As String = _LOD.BaseLoadCaseName & "_" & _LOD.Name
        ' The working case name joins the base case name and the optimization name with an
        ' underscore, e.g. "DEAD" and "Opt1" give "DEAD_Opt1"; every later analysis, scale-factor
        ' update and result read targets this name.
        _LOD.CopyLoadCase(_plugin, baseLoadCase, "")

        '*****Open print and log files and write basic stuff there.
        Dim LOGFilePathName As String = _LOD.OutputPath & Util.sep & _LOD.OutputFileName & ".LoadOptLog"
        ' Both files go in the output folder with the same base name and different extensions;
        ' CreateText overwrites any existing file of that name.
        _logWriter = IO.File.CreateText(LOGFilePathName)
        Dim reportFilePathName As String = _LOD.OutputPath & Util.sep & _LOD.OutputFileName & ".LoadOptReport"
        _reportWriter = IO.File.CreateText(reportFilePathName)

        _logWriter.WriteLine(_ProgramName & " v" & _ProgramVersion)
        _logWriter.WriteLine()
        _logWriter.WriteLine("Model Name: " & _LOD.PhysicalModelNameOnly)
        _logWriter.WriteLine()
        _logWriter.WriteLine("Units: " & _Units)

        _reportWriter.WriteLine(_ProgramName & " v" & _ProgramVersion)
        _reportWriter.WriteLine()
        _reportWriter.WriteLine("Model Name: " & _LOD.PhysicalModelNameOnly)
        _reportWriter.WriteLine()
        _reportWriter.WriteLine("Units: " & _Units)

        ' The same data dump is written to both files so each starts with the full input
        ' description.
        _LOD.Write(_logWriter)
        _LOD.Write(_reportWriter)

        '*****Run the base run load case and obtain and apply the scale factors and constraint values.
        Dim IsMinimumCostProblem As Boolean = _LOD.LoadAssignments.GetNumVariables > _LOD.ConstraintDefinitions.GetGoals.Data.Length
        Dim IsDeterminate As Boolean = _LOD.LoadAssignments.GetNumVariables = _LOD.ConstraintDefinitions.GetGoals.Data.Length

        _logWriter.WriteLine()
        _logWriter.WriteLine()
        _reportWriter.WriteLine()
        _reportWriter.WriteLine()

        ' The problem type comes only from counting variables against goals: 4 variables and 3
        ' goals is minimum cost, 3 and 3 is determinate, 2 and 3 is best fit. Only the
        ' minimum-cost case uses limits, which is why the limit count is printed only for it.
        If IsMinimumCostProblem Then
            _logWriter.WriteLine("Optimization (Minimum Cost) Problem; Objective Function Type: " & _LOD.ObjectiveFunctionType)
            _reportWriter.WriteLine("Optimization (Minimum Cost) Problem; Objective Function Type: " & _LOD.ObjectiveFunctionType)
        ElseIf IsDeterminate Then
            _logWriter.WriteLine("Determinate Problem; Only Goals will be utilized")
            _reportWriter.WriteLine("Determinate Problem; Only Goals will be utilized")
        Else
            _logWriter.WriteLine("Best Fit (Maximum Benefit) Problem; Only Goals will be utilized")
            _reportWriter.WriteLine("Best Fit (Maximum Benefit) Problem; Only Goals will be utilized")
        End If
        _logWriter.WriteLine()
        _reportWriter.WriteLine()

        _logWriter.WriteLine("Number of Variables: " & _LOD.LoadAssignments.GetNumVariables)
        _reportWriter.WriteLine("Number of Variables: " & _LOD.LoadAssignments.GetNumVariables)
        _logWriter.WriteLine("Number of Goals: " & _LOD.ConstraintDefinitions.GetGoals.Data.Length)
        _reportWriter.WriteLine("Number of Goals: " & _LOD.ConstraintDefinitions.GetGoals.Data.Length)
        If IsMinimumCostProblem Then
            _logWriter.WriteLine("Number of Limits: " & _LOD.ConstraintDefinitions.GetLimits.Data.Length)
            _reportWriter.WriteLine("Number of Limits: " & _LOD.ConstraintDefinitions.GetLimits.Data.Length)
        End If

        ' First analysis of the working case with the starting scale factors; its constraint
        ' values are the reference point for the initial tolerance check and the influence matrix.
        RunOneLoadCase(baseLoadCase)
        If _TERMINATE_FLAG Then GoTo CleanupAndExit

        '*****Decide which constraints we'll employ for the optimization, i.e. goals and limits
        '     or just goals.  Get their labels and initial values.
        Dim constraintDefs As ConstraintDefinitionCollection
        Dim constraintNamesShortForm As String
        ' Minimum-cost problems give goals and limits, with their senses, to the LP solver; the
        ' other two types use goals alone. Labels, values and errors below therefore share one
        ' index per selected constraint.
        If IsMinimumCostProblem Then
            constraintDefs = _LOD.ConstraintDefinitions
            constraintNamesShortForm = "Goal and Limit"
        Else
            constraintDefs = _LOD.ConstraintDefinitions.GetGoals
            constraintNamesShortForm = "Goal"
        End If
        Dim constraintLabels() As String = constraintDefs.GetLabels(16)
        Dim baseConstraintValues() As Double = constraintDefs.RetrieveConstraintValues(_plugin, baseLoadCase)
        Util.PrintVectwLabels(_logWriter, baseConstraintValues, constraintLabels, "Initial " & constraintNamesShortForm & " Values")
        Dim baseErrors() As Double = constraintDefs.CalculateConstraintErrors(baseConstraintValues)
        Util.PrintVectwLabels(_logWriter, baseErrors, constraintLabels, "Initial " & constraintNamesShortForm & " Errors")

        '*****Check if tolerances are met
        Dim iterationNumber As Integer = 0
        ' With iterationNumber 0 and Nothing, only the sense and relative tests run: the stall
        ' test needs iterationNumber above 1, and previous values are stored only above 0. If this
        ' returns 1 and the case is not Linear Static, the loop body never runs, although the
        ' matrix below is still built.
        Dim isFound As Integer = CheckTolerancesMet(_LOD.CONVERGENCE_TOLERANCE, constraintDefs, baseConstraintValues, baseErrors, _
                                                     Nothing, iterationNumber)

        '*****Then, calculate and write out the initial scale factor influence matrix.
        Dim scaleFactorInfluMatrix(,) As Double = CalculateInfluenceMatrix(baseLoadCase, _LOD.LoadAssignments, constraintDefs, baseConstraintValues)
        ' The matrix is built once from the base run and reused unchanged in every iteration; only
        ' targets and scale factors change afterwards. Each perturbation runs its own analysis, so
        ' a failure inside it is caught here.
        If _TERMINATE_FLAG Then GoTo CleanupAndExit

        '*****Write m0 to the text log file.
        Util.PrintMatrix(_logWriter, scaleFactorInfluMatrix, "Initial Influence Matrix")

        '*****Now that there's a reasonable base-run influence matrix, begin the major 
        '     iteration loop to determine the influence matrices for the subsequent runs.
        Dim scaleFactorLabels() As String = _LOD.LoadAssignments.GetLabelsForVariable
        iterationNumber = 1
        _logWriter.Flush()
        _reportWriter.Flush()
        ' Starts empty; the first check inside the loop stores that iteration's values through the
        ' ByRef parameter, so the stall comparison begins at iteration 2.
        Dim previousConstraintVals() As Double = Nothing
        ' The loop keeps going while any of these holds: the case type equals "Linear Static" and
        ' this is the first iteration, the problem is not yet solved, the iteration cap is not
        ' passed, and no analysis has failed. A minimum-cost problem stops only when isFound = 1,
        ' so a stall (2) does not end it. The other problem types stop on either 1 or 2.
        Do While  _
           (_LOD.BaseLoadCaseType = "Linear Static" And iterationNumber <= 1) Or _
           ((IsMinimumCostProblem And (Not isFound = 1)) Or (Not IsMinimumCostProblem And isFound < 1)) And _
           iterationNumber <= _LOD.MAXIMUM_ITERATIONS And _
           Not _TERMINATE_FLAG

            ' Because And binds tighter than Or in Visual Basic, the loop condition reads (Linear
            ' Static and first iteration) Or (unsolved And under the cap And not terminated); a
            ' Linear Static case therefore always gets one solver step, even if the initial check
            ' already returned 1.
            _logWriter.WriteLine()
            _logWriter.WriteLine()
            _logWriter.WriteLine("*************** Iteration " & iterationNumber & " ***************")

            '*****Calculate vector of desired changes DeltaP (ト P in theory manual) to employ
            '     as target for next iteration.
            Dim scaledErrors() As Double = Util.ScaleVector(baseErrors, _LOD.ACCELERATION_FACTOR)
            Util.PrintVectwLabels(_logWriter, scaledErrors, constraintLabels, "Current Target Vector")

            '*****Call the least squares solver with the latest and greatest influence matrix, M(j)
            '     and the target vector, and obtain resulting DeltaX (ト X in theory manual).
            Dim solver As New ExtremeSolver(_LOD.OutputPath, _LOD.OutputFileName & "_Iteration_" & iterationNumber & "_", _logWriter)
            ' Stays False unless the minimum-cost solve changes it; if it is True after the solve,
            ' the run jumps to cleanup and writes no final summary.
            Dim softConstraint As Boolean = False
            Dim scaleFactorScalars As Double()

            If IsMinimumCostProblem Then
                Select Case _LOD.ObjectiveFunctionType

                    Case "Sum of Squares"
                        scaleFactorScalars = solver.SolveLPSumOfSquares1(_LOD.LoadAssignments.GetCostsForVariable(), scaleFactorInfluMatrix, _
                                                                        scaledErrors, constraintDefs.GetSenses, softConstraint)

                End Select
            Else
                ' Both sides are weighted by goal benefits, so a goal's residual counts more in
                ' the least-squares solve when its benefit is larger; e.g. benefits [2, 1] and
                ' target [0.5, -1] give a right side of [1, -1], and matrix row i is multiplied by
                ' benefit i.
                Dim goalBenefits() As Double = _LOD.ConstraintDefinitions.GetGoals.GetBenefits
                Dim benefitTimesScaledDelta() As Double = Util.ElementMultiplyVectors(goalBenefits, scaledErrors)
                Dim benefitsLHS(,) As Double = ApplyBenefitsLHS(goalBenefits, scaleFactorInfluMatrix)
                Util.PrintVectwLabels(_logWriter, benefitTimesScaledDelta, constraintLabels, "Benefits Current Target Vector")
                scaleFactorScalars = solver.SolveLeastSquare(benefitsLHS, benefitTimesScaledDelta, 0)
            End If

            If softConstraint Then
                MsgBox("Optimal solution could not be found. Please check for redundant variables or overly restrictive goals or limits.")
                GoTo CleanupAndExit
            End If

            '*****Present the LPSolve output, and multiply the result output by the 
            '     current scale factors and realize the new scale factors.
            Util.PrintVectwLabels(_logWriter, scaleFactorScalars, scaleFactorLabels, "Resultant Scale Factor Deltas")

            ' Deltas come back in influence-matrix column order, which is the order of "Variable"
            ' assignments in LoadAssignments.Data, and index advances only on those. With
            ' assignments [Variable, fixed, Variable] and deltas [0.1, -0.2], 0.1 is added to the
            ' first and -0.2 to the third; results are added, not assigned.
            Dim index As Integer = 0
            For Each LoadingSpec As LoadAssignment In _LOD.LoadAssignments.Data
                If LoadingSpec.Variable = "Variable" Then
                    LoadingSpec.ScaleFactor += scaleFactorScalars(index)
                    index += 1
                End If
            Next

            Util.PrintVectwLabels(_logWriter, _LOD.LoadAssignments.GetScaleFactors, scaleFactorLabels, "Resultant Scale Factors")

            ' Pushes the new factors into the working case so the rerun below uses them.
            _LOD.UpdateScaleFactors(_plugin, baseLoadCase, _LOD.LoadAssignments)

            '*****Run the model, get the responses for the control nodes, freedom directions, 
            '     and appropriate load cases.
            RunOneLoadCase(baseLoadCase)
            If _TERMINATE_FLAG Then GoTo CleanupAndExit

            '*****Recalculate and present the base constraint values.
            baseConstraintValues = constraintDefs.RetrieveConstraintValues(_plugin, baseLoadCase)
            Util.PrintVectwLabels(_logWriter, baseConstraintValues, constraintLabels, constraintNamesShortForm & " Values")

            '*****Check if tolerances are met
            baseErrors = constraintDefs.CalculateConstraintErrors(baseConstraintValues)
            Util.PrintVectwLabels(_logWriter, baseErrors, constraintLabels, constraintNamesShortForm & " Errors")
            ' The errors recomputed from this run are also the basis for the next iteration's
            ' target vector.
            isFound = CheckTolerancesMet(_LOD.CONVERGENCE_TOLERANCE, constraintDefs, baseConstraintValues, baseErrors, _
                                         previousConstraintVals, iterationNumber)

            ' Incremented after the check, so leaving on the cap leaves iterationNumber at
            ' MAXIMUM_ITERATIONS + 1, which the final message test relies on.
            iterationNumber += 1
            _logWriter.Flush()
        Loop

        _logWriter.WriteLine()
        _logWriter.WriteLine()
        _logWriter.WriteLine("********************************************")
        _logWriter.WriteLine()

        _reportWriter.WriteLine()
        _reportWriter.WriteLine()
        _reportWriter.WriteLine("********************************************")
        _reportWriter.WriteLine()

        ' On the normal path the tests run in this order: a Linear Static case always reports a
        ' linear solution; 1 means converged; 2 means values stopped changing, reported as a best
        ' fit only when there are fewer variables than goals. The cap message is reached only when
        ' isFound is 0.
        If _LOD.BaseLoadCaseType = "Linear Static" Then
            _logWriter.WriteLine("Linear solution found.")
            _reportWriter.WriteLine("Linear solution found.")

            MsgBox("Linear solution found. See log for details.")

        ElseIf isFound = 1 Then
            _logWriter.WriteLine("Optimal solution found.")
            _reportWriter.WriteLine("Optimal solution found.")

            MsgBox("Optimal solution found. See log for details.")

        ElseIf isFound = 2 Then
            If (IsMinimumCostProblem Or IsDeterminate) Then
                _logWriter.WriteLine("Optimal solution not found; no further improvement of solution possible.")
                _reportWriter.WriteLine("Optimal solution not found; no further improvement of solution possible.")

                MsgBox("Optimal solution not found; no further improvement of solution possible. See log for details.")
            Else
                _logWriter.WriteLine("Best-Fit solution found.")
                _reportWriter.WriteLine("Best-Fit solution found.")

                MsgBox("Best-Fit solution found. See log for details.")
            End If
        ElseIf iterationNumber > _LOD.MAXIMUM_ITERATIONS Then
            _logWriter.WriteLine("Maximum number of iterations exceeded!")
            _reportWriter.WriteLine("Maximum number of iterations exceeded!")

            MsgBox("Maximum number of iterations exceeded! See log for details.")
        End If
        ' The final factors are the values held in LoadAssignments after the last applied delta.
        Util.PrintVectwLabels(_logWriter, _LOD.LoadAssignments.GetScaleFactors, scaleFactorLabels, "Final Scale Factors")
        _logWriter.WriteLine()
        _logWriter.Write("Total time: ")
        _logWriter.WriteLine(Now - ModelStartTime)
        _logWriter.WriteLine()

        '''''''''''''''REPORT FILE
        Util.PrintVectwLabels(_reportWriter, _LOD.LoadAssignments.GetScaleFactors, scaleFactorLabels, "Final Scale Factors")
        Util.PrintVectwLabels(_reportWriter, baseConstraintValues, constraintLabels, constraintNamesShortForm & " Values")
        Util.PrintVectwLabels(_reportWriter, baseErrors, constraintLabels, constraintNamesShortForm & " Errors")
        _reportWriter.WriteLine()
        _reportWriter.Write("Total time: ")
        _reportWriter.WriteLine(Now - ModelStartTime)
        _reportWriter.WriteLine()

' Reached by falling through after the summary, or by GoTo after a failed analysis or an
' unsolvable minimum-cost solve; the GoTo paths skip the summary but still close both files.
' Exceptions from writing or closing are swallowed.
CleanupAndExit:

        Try
            '*****Close the log and report files.
            _logWriter.WriteLine()
            _logWriter.Close()

            _reportWriter.WriteLine()
            _reportWriter.Close()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' SetRunCaseFlag with its third argument True applies to every case and ignores the name, so
    ''' the first call clears all run flags and the second enables only the given case; each
    ''' analysis therefore runs just that case.
    ''' </summary>
    Private Sub RunOneLoadCase(ByVal loadCaseName As String)
        Dim ret As Integer
        ret = _plugin.sapModel.Analyze.SetRunCaseFlag("Ignored", False, True)
        ret = _plugin.sapModel.Analyze.SetRunCaseFlag(loadCaseName, True, False)
        ret = _plugin.sapModel.Analyze.RunAnalysis

        ' Overwritten on every run, so a later successful run clears an earlier failure; callers
        ' must check it before the next run.
        _TERMINATE_FLAG = Not CheckAnalysisSuccessful(loadCaseName)

        If _TERMINATE_FLAG Then
            MsgBox("Analysis was canceled or failed to complete.")
        End If

    End Sub

    ''' <summary>
    ''' Finds the named case in the arrays filled by GetCaseStatus and accepts only status code 4,
    ''' returning False for any other code. The name must appear in the returned list, since IndexOf
    ''' gives -1 otherwise.
    ''' </summary>
    Private Function CheckAnalysisSuccessful(ByVal loadCaseName As String) As Boolean

        Dim LoadCasesList() As String
        Dim loadCaseNumber As Integer
        Dim myLoadCaseStatusCode As Integer
        Dim LoadCaseNumSpecified As Integer
        Dim LoadCaseStatus() As Integer
        Dim returnVal As Integer

        returnVal = _plugin.sapModel.Analyze.GetCaseStatus(LoadCaseNumSpecified, LoadCasesList, LoadCaseStatus)

        loadCaseNumber = Array.IndexOf(LoadCasesList, loadCaseName)

        myLoadCaseStatusCode = LoadCaseStatus(loadCaseNumber)

        If myLoadCaseStatusCode = 4 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns 1 when every constraint passes; 2 when some fail but, from iteration 2 on, every
    ''' value moved no more than its absolute tolerance since the previous call; otherwise 0. Throws
    ''' ArgumentException when the value or error count differs from the constraint count, and
    ''' updates previousConstraintVals for the next call.
    ''' </summary>
    Private Function CheckTolerancesMet( _
    ByVal relativeTolerance As Double, _
    ByVal constraintDefs As ConstraintDefinitionCollection, _
    ByVal constraintVals() As Double, _
    ByVal errors() As Double, _
    ByRef previousConstraintVals() As Double, _
    ByVal iterationNumber As Integer) As Integer

        Dim RelativeToleranceMet As Boolean = True
        Dim AbsoluteToleranceMet As Boolean = False
        Dim absoluteValueReference As Double

        If errors.Length = constraintDefs.Data.Length And _
           constraintVals.Length = constraintDefs.Data.Length Then

            For index As Integer = 0 To errors.Length - 1
                Dim TestSatisfied As Boolean = False
                ' ">=" passes any value at or above target minus |tolerance|; e.g. with target 10
                ' and tolerance 0.5, 9.6 passes and 9.4 does not. "<=" mirrors this, and "=" needs
                ' |value - target| within |tolerance|. Any other sense leaves TestSatisfied False
                ' and falls through to the error tests.
                Select Case constraintDefs(index).Sense
                    Case ">="
                        ' This condition is satisfied much above the target value.
                        If constraintVals(index) >= constraintDefs(index).TargetValue - Math.Abs(constraintDefs(index).AbsoluteTolerance) Then
                            TestSatisfied = True
                        End If
                    Case "="
                        If Math.Abs(constraintVals(index) - constraintDefs(index).TargetValue) <= Math.Abs(constraintDefs(index).AbsoluteTolerance) Then
                            TestSatisfied = True
                        End If
                    Case "<="
                        If constraintVals(index) <= constraintDefs(index).TargetValue + Math.Abs(constraintDefs(index).AbsoluteTolerance) Then
                            TestSatisfied = True
                        End If
                End Select

                ' A failed sense test still counts as met when |error| is within the absolute
                ' tolerance or the relative error is within relativeTolerance.
                If Not TestSatisfied Then
                    If Math.Abs(errors(index)) > constraintDefs(index).AbsoluteTolerance Then

                        ' The relative error is measured against the mean magnitude of target and
                        ' value: target 100, value 96 and error 4 give a reference of 98 and a
                        ' ratio of about 0.041, which passes a tolerance of 0.05. When both are
                        ' zero the reference is 0 and the constraint fails instead of dividing.
                        absoluteValueReference = (Math.Abs(constraintDefs(index).TargetValue) + Math.Abs(constraintVals(index))) / 2

                        If absoluteValueReference > 0 Then
                            If Math.Abs(errors(index) / absoluteValueReference) > relativeTolerance Then
                                RelativeToleranceMet = False
                                ' One failing constraint decides the result, so the rest are not
                                ' checked.
                                Exit For
                            End If
                        Else
                            RelativeToleranceMet = False
                            Exit For
                        End If
                    End If
                End If

            Next

        Else
            Throw New ArgumentException("SapProcesses.CheckRelativeToleranceMet; ArgumentException Occurred")
        End If

        ' The stall test runs only from iteration 2 and only when the relative test failed,
        ' comparing each value with the previous iteration's value against that constraint's
        ' absolute tolerance.
        If iterationNumber > 1 And Not RelativeToleranceMet Then
            AbsoluteToleranceMet = True
            If previousConstraintVals.Length = constraintVals.Length Then
                For index As Integer = 0 To errors.Length - 1
                    If Math.Abs(constraintVals(index) - previousConstraintVals(index)) > constraintDefs(index).AbsoluteTolerance Then
                        AbsoluteToleranceMet = False
                        Exit For
                    End If
                Next
            Else
                Throw New ArgumentException("SapProcesses.CheckRelativeToleranceMet; ArgumentException Occurred")
            End If

        End If

        ' Stores the current array for the next call; skipped at iteration 0 so the check before
        ' the loop does not seed it.
        If iterationNumber > 0 Then previousConstraintVals = constraintVals

        If RelativeToleranceMet Then
            Return 1
        ElseIf AbsoluteToleranceMet Then
            Return 2
        Else : Return 0
        End If

    End Function

    ''' <summary>
    ''' Builds a forward-difference influence matrix: for each "Variable" assignment it adds
    ''' PerturbationFactor to the scale factor, reruns, subtracts the base constraint values and
    ''' divides by the perturbation. A perturbation of 0.1 that moves a constraint from 50 to 52
    ''' gives an entry of 20. Rows follow constraints; columns follow variables in assignment order.
    ''' </summary>
    Private Function CalculateInfluenceMatrix(ByVal loadCaseName As String, _
                                              ByVal loadAssigns As LoadAssignmentCollection, _
                                              ByVal constraintDefs As ConstraintDefinitionCollection, _
                                              ByVal baseConstraintValues() As Double) As Double(,)

        _logWriter.WriteLine()
        _logWriter.WriteLine("Perturbing Objective Function Variables Data")

        ' An upper bound of -1 in the second dimension gives a row for every constraint and zero
        ' columns.
        Dim influenceMatrix(constraintDefs.Data.Length - 1, -1) As Double

        For index As Integer = 0 To loadAssigns.Data.Length - 1
            If loadAssigns(index).Variable = "Variable" Then
                _logWriter.WriteLine()
                _logWriter.WriteLine("Perturbing " & loadAssigns(index).LoadName)
                _logWriter.WriteLine()
                _logWriter.WriteLine("Original Scale Factor: " & loadAssigns(index).ScaleFactor)
                _logWriter.WriteLine()
                _logWriter.WriteLine("Perturbation Factor: " & loadAssigns(index).PerturbationFactor)
                _logWriter.WriteLine()

                ' Get the load data for the perturbation in question.
                Dim currentScaleFactor As Double = loadAssigns(index).ScaleFactor
                Dim perturbedScaleFactor As Double = currentScaleFactor + loadAssigns(index).PerturbationFactor
                _logWriter.WriteLine("Perturbed Scale Factor: " & perturbedScaleFactor)
                _logWriter.WriteLine()
                loadAssigns(index).ScaleFactor = perturbedScaleFactor

                ' The whole assignment set is sent to the model, so only the one perturbed factor
                ' differs from the base state.
                _LOD.UpdateScaleFactors(_plugin, loadCaseName, loadAssigns)
                RunOneLoadCase(loadCaseName)

                If _TERMINATE_FLAG Then
                    ' On an analysis failure the function returns Nothing, and Execute exits on
                    ' the flag before using the result.
                    Exit Function
                End If

                '*****Retrieve the changes in the constraints given the unit load condition.
                Dim perturbedConstraintValues() As Double = constraintDefs.RetrieveConstraintValues(_plugin, loadCaseName)
                Dim unitConstraintValues() As Double = Util.SubtractVectors(perturbedConstraintValues, baseConstraintValues)

                '*****Divide those values by the scale factor to obtain the change per unit load, and write 
                '     that value to the Influence Matrix.
                Dim normalConstraintValues() As Double = Util.ScaleVector(unitConstraintValues, 1 / loadAssigns(index).PerturbationFactor)
                ' ReDim Preserve can grow only the last dimension, which is why one column, not
                ' one row, is added per variable before it is filled.
                ReDim Preserve influenceMatrix(constraintDefs.Data.Length - 1, influenceMatrix.GetLength(1))

                For index3 As Integer = 0 To normalConstraintValues.Length - 1
                    influenceMatrix(index3, influenceMatrix.GetLength(1) - 1) = normalConstraintValues(index3)
                Next index3

                '*****Now that we're finished with that keep cycle, reset the scale factor.
                loadAssigns(index).ScaleFactor = currentScaleFactor
                ' Restores the factor in both the collection and the model so the next column is
                ' measured from the base state.
                _LOD.UpdateScaleFactors(_plugin, loadCaseName, loadAssigns)

            End If
        Next index

        Return influenceMatrix

    End Function

    Private Function ApplyBenefitsLHS(ByVal benefitVector() As Double, ByVal influenceMatrix(,) As Double) As Double(,)

        ' Multiplying a diagonal matrix of benefits by the influence matrix scales row i by
        ' benefit i, matching the benefit-weighted right side built in Execute.
        Dim benefitMatrix(,) As Double = Util.DiagonalMatrixFromVector(benefitVector)
        Dim benefitTimesMInfluMatrix(,) As Double = Util.MatrixMultiply(benefitMatrix, influenceMatrix)

        Return benefitTimesMInfluMatrix

    End Function

End Class
