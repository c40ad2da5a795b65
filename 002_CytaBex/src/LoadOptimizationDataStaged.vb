' Adapts the load-optimization data to staged construction cases, which the model lists among
' nonlinear static cases with subtype 2. RetrieveLoadCases collects those cases and defaults
' BaseLoadCaseName to the first one. RetrieveLoadAssignments walks the stages from 1 upward and
' emits one LoadAssignment per stage operation, grouped by stage in ascending order.
' UpdateScaleFactors relies on that grouping to write factors back position by position within
' each stage. CopyLoadCase clones analysis settings, stage definitions and per-stage data.
' CheckLoadAssignsValidity compares all identifying fields of a fresh read with the stored
' collection.
Option Explicit On
Option Strict Off
Imports System.Runtime.InteropServices


<Serializable(), ComVisible(False)> Public Class LoadOptimizationDataStaged
    Inherits LoadOptimizationDataBase

    Public Overrides ReadOnly Property BaseLoadCaseType() As String
        Get
            BaseLoadCaseType = STAGED_CONSTRUCTION
        End Get
    End Property

    Public Overrides Function RetrieveLoadCases(ByRef plugin As cPlugin) As String()

        Dim loadNames() As String
        Dim loadCount As Integer
        Dim nonlinStaticLoadCasenames() As String
        Dim nonlinStaticLoadCasenameList As ArrayList

        Dim ret As Integer
        Dim loadType As SAP2000v16.eLoadCaseType
        Dim designType As SAP2000v16.eLoadPatternType
        Dim autoType As Integer
        Dim runCase As Integer
        Dim nonlinStaticI As Integer

        ' Staged cases are requested as nonlinear static; the subtype check in the loop separates
        ' them from ordinary nonlinear static cases.
        ret = plugin.sapModel.LoadCases.GetNameList(loadCount, loadNames, SAP2000v16.eLoadCaseType.NonlinearStatic)
        nonlinStaticLoadCasenameList = New ArrayList()

        If loadCount > 0 Then
            ' Only names whose GetType_1 subtype is 2 are kept. The nonlinear class keeps subtype
            ' 1 from the same list, so each case appears in at most one of the two.
            For Each loadName As String In loadNames
                'get loadcase type
                ret = plugin.sapModel.LoadCases.GetType_1(loadName, loadType, nonlinStaticI, designType, autoType, runCase)

                'verify if static nonlinear staged
                If nonlinStaticI = 2 Then
                    'collected nonlinear staged loadcasenames
                    nonlinStaticLoadCasenameList.Add(loadName)
                End If
            Next

            ' ToArray(Type) returns an Array that Option Strict Off assigns to String(). If no
            ' case has subtype 2, the result is empty and the base name is left as it was.
            nonlinStaticLoadCasenames = nonlinStaticLoadCasenameList.ToArray(GetType(String))

            If nonlinStaticLoadCasenames.Length > 0 Then
                ' The first staged case becomes the base only when none is chosen yet.
                If Me.BaseLoadCaseName Is Nothing Then Me.BaseLoadCaseName = nonlinStaticLoadCasenames(0)
            End If

        Else
            ' A zero-length array, not Nothing, is returned when the model lists no nonlinear
            ' static case.
            ReDim nonlinStaticLoadCasenames(-1)
        End If

        'results 
        RetrieveLoadCases = nonlinStaticLoadCasenames

    End Function

    Public Overrides Function RetrieveLoadAssignments(ByRef plugin As cPlugin) As LoadAssignmentCollection

        'get loadcase stage definitions
        'for every stage S
        'get stage data 
        'store loadassigns 

        Dim ret As Integer

        Dim stagedCount As Integer
        Dim stageNames() As String
        Dim stageIDs() As Integer
        Dim stageRunCases() As Boolean
        Dim stageOutputNames() As String

        Dim stagedLoadCount As Integer
        Dim stagedLoadCasenames() As String
        Dim stagedLoadTypes() As String
        Dim stagedOperations() As Integer
        Dim stagedObjectTypes() As String
        Dim stagedObjectNames() As String
        Dim stagedAgeAtAdd() As Integer
        Dim stagedScaleFactors() As Double

        Dim loadAssign As LoadAssignment

        Dim i, j As Integer

        RetrieveLoadAssignments = New LoadAssignmentCollection

        ' Reads how many stages the base case has. Stage data are then requested by stage number,
        ' from 1 to stagedCount.
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetStageDefinitions_1(Me.BaseLoadCaseName, stagedCount, stageIDs, stageRunCases, stageOutputNames, stageNames)

        If stagedCount > 0 Then
            For i = 1 To stagedCount
                ' The staged arrays are refilled on each pass, so each stage's stagedLoadCount
                ' entries must be copied out before the next call overwrites them.
                ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetStageData_1(Me.BaseLoadCaseName, i, stagedLoadCount, stagedOperations, stagedObjectTypes, stagedObjectNames, stagedAgeAtAdd, stagedLoadTypes, stagedLoadCasenames, stagedScaleFactors)

                If stagedLoadCount > 0 Then
                    For j = 0 To stagedLoadCount - 1
                        'store load assignment
                        loadAssign = New LoadAssignment
                        With loadAssign
                            ' Entries are appended stage by stage and, within a stage, in API
                            ' order. UpdateScaleFactors and CheckLoadAssignsValidity both depend
                            ' on this ordering.
                            .Stage = i
                            .OperationType = stagedOperations(j)
                            .ObjectType = stagedObjectTypes(j)
                            .ObjectName = stagedObjectNames(j)
                            .LoadType = stagedLoadTypes(j)
                            .LoadName = stagedLoadCasenames(j)
                            .ScaleFactor = stagedScaleFactors(j)

                            ' Only entries with operation 3 or 4 start as Variable; every other
                            ' operation starts as Fixed.
                            If (.OperationType = 3 Or .OperationType = 4) Then
                                .Variable = "Variable"
                            Else
                                .Variable = "Fixed"
                            End If

                            .Sign = "+/-"
                            .Cost = 1.0
                            .PerturbationFactor = 0.001
                        End With
                        RetrieveLoadAssignments.Add(loadAssign)
                    Next
                End If
            Next

        End If

    End Function

    Public Overrides Sub CopyLoadCase(ByRef plugin As cPlugin, ByVal destinationLoadCase As String, Optional ByVal sourceLoadCase As String = "")

        Dim ret As Integer

        Dim stagedCount As Integer
        Dim stageIDs() As Integer
        Dim stageNames() As String
        Dim stageRunCases() As Boolean
        Dim stageOutputNames() As String

        Dim i As Integer

        Dim maxTotalSteps, maxFailedSubSteps, maxIterCS, maxIterNR, maxLineSearchPerIter As Integer
        Dim tolConvD, tolEventD, tolLineSearch, lineSearchStepFact As Double
        Dim useEventStepping As Boolean

        Dim initialCase As String

        Dim stagedSaveOption, stagedMinSteps, stagedMinStepsTD As Integer

        Dim tolConvF, accelFact As Double
        Dim maxIter As Integer
        Dim noStop As Boolean

        Dim geomNL, hingeUnloading As Integer
        Dim matNL As Boolean

        ' An empty source means the base case.
        If sourceLoadCase = "" Then sourceLoadCase = Me.BaseLoadCaseName

        'Copy the base loadcase to a new static staged after deleting the existing stages
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetCase(destinationLoadCase)
        'set geometric nonlinearity
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetGeometricNonlinearity(sourceLoadCase, geomNL)
        ' Each Get/Set pair reads one settings group from the source into locals and writes it
        ' unchanged to the destination defined by SetCase just above.
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetGeometricNonlinearity(destinationLoadCase, geomNL)

        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetHingeUnloading(sourceLoadCase, hingeUnloading)
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetHingeUnloading(destinationLoadCase, hingeUnloading)

        'get the new initial condition
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetInitialCase(sourceLoadCase, initialCase)
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetInitialCase(destinationLoadCase, initialCase)

        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetMaterialNonlinearity(sourceLoadCase, matNL)
        ' Here material nonlinearity is a Boolean flag, while geometric nonlinearity and hinge
        ' unloading are integers.
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetMaterialNonlinearity(destinationLoadCase, matNL)

        ' Staged saved-results settings are three integers, unlike the four-value form in the
        ' nonlinear class.
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetResultsSaved(sourceLoadCase, stagedSaveOption, stagedMinSteps, stagedMinStepsTD)
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetResultsSaved(destinationLoadCase, stagedSaveOption, stagedMinSteps, stagedMinStepsTD)

        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetSolControlParameters(sourceLoadCase, maxTotalSteps, maxFailedSubSteps, maxIterCS, maxIterNR, tolConvD, useEventStepping, tolEventD, maxLineSearchPerIter, tolLineSearch, lineSearchStepFact)
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetSolControlParameters(destinationLoadCase, maxTotalSteps, maxFailedSubSteps, maxIterCS, maxIterNR, tolConvD, useEventStepping, tolEventD, maxLineSearchPerIter, tolLineSearch, lineSearchStepFact)

        'obtain the staging definitions 
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetStageDefinitions_1(sourceLoadCase, stagedCount, stageIDs, stageRunCases, stageOutputNames, stageNames)
        ' Definitions are written before any stage data, so the destination has stages 1 to
        ' stagedCount when SetStageData_1 addresses them by number.
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetStageDefinitions_1(destinationLoadCase, stagedCount, stageIDs, stageRunCases, stageOutputNames, stageNames)

        'stage data
        Dim stagedLoadCount As Integer
        Dim stagedLoadCasenames() As String
        Dim stagedLoadTypes() As String
        Dim stagedOperations() As Integer
        Dim stagedObjectTypes() As String
        Dim stagedObjectNames() As String
        Dim stagedAgeAtAdd() As Integer
        Dim stagedScaleFactors() As Double

        ' With zero stages the loop is skipped and only the settings above are copied.
        If stagedCount > 0 Then
            For i = 1 To stagedCount
                ' Each stage is read and written back in the same pass, since the next
                ' GetStageData_1 call overwrites the shared arrays. Scale factors are copied as
                ' well, so the copy starts from the source's factors.
                ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetStageData_1(sourceLoadCase, i, stagedLoadCount, stagedOperations, stagedObjectTypes, stagedObjectNames, stagedAgeAtAdd, stagedLoadTypes, stagedLoadCasenames, stagedScaleFactors)
                ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetStageData_1(destinationLoadCase, i, stagedLoadCount, stagedOperations, stagedObjectTypes, stagedObjectNames, stagedAgeAtAdd, stagedLoadTypes, stagedLoadCasenames, stagedScaleFactors)
            Next
        End If

        ' Target-force parameters are copied last, unchanged.
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetTargetForceParameters(sourceLoadCase, tolConvF, maxIter, accelFact, noStop)
        ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetTargetForceParameters(destinationLoadCase, tolConvF, maxIter, accelFact, noStop)

    End Sub

    Public Overrides Sub UpdateScaleFactors(ByRef plugin As cPlugin, ByVal loadCaseName As String, ByVal loadAssigns As LoadAssignmentCollection)

        Dim ret As Integer

        Dim stagedLoadCount As Integer
        Dim stagedLoadCasenames() As String
        Dim stagedLoadTypes() As String
        Dim stagedOperations() As Integer
        Dim stagedObjectTypes() As String
        Dim stagedObjectNames() As String
        Dim stagedAgeAtAdd() As Integer
        Dim stagedScaleFactors() As Double

        Dim i, j, k As Integer

        ' Stage numbers run from 1 to loadAssigns.GetLastStage(). A stage in that range with no
        ' entries in loadAssigns is read and written back unchanged.
        For i = 1 To loadAssigns.GetLastStage()
            ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.GetStageData_1(loadCaseName, i, stagedLoadCount, stagedOperations, stagedObjectTypes, stagedObjectNames, stagedAgeAtAdd, stagedLoadTypes, stagedLoadCasenames, stagedScaleFactors)
            'update stage
            j = 0

            ' j counts the entries of stage i seen so far, which maps collection order onto the
            ' stage's array positions. E.g. stages (1, 1, 2) with factors (0.5, 0.8, 1.2): stage 1
            ' sets positions 0 and 1 to 0.5 and 0.8, and stage 2 sets position 0 to 1.2.
            For k = 0 To loadAssigns.Data.Length - 1
                If loadAssigns(k).Stage = i Then
                    stagedScaleFactors(j) = loadAssigns(k).ScaleFactor
                    j += 1
                End If
            Next k

            ' All arrays go back as read, with only the scale factors replaced, so operations,
            ' objects, ages and load names stay intact.
            ret = plugin.sapModel.LoadCases.StaticNonlinearStaged.SetStageData_1(loadCaseName, i, stagedLoadCount, stagedOperations, stagedObjectTypes, stagedObjectNames, stagedAgeAtAdd, stagedLoadTypes, stagedLoadCasenames, stagedScaleFactors)
        Next i

    End Sub

    Public Overrides Function CheckLoadAssignsValidity(ByRef plugin As cPlugin) As Boolean

        Dim i As Integer
        Dim loadAssigns As LoadAssignmentCollection

        CheckLoadAssignsValidity = False

        'check if base loadcase stage data has changed
        loadAssigns = RetrieveLoadAssignments(plugin)
        ' A different total count means stage operations were added or removed, so False is
        ' returned at once.
        If loadAssigns.Data.Length <> Me.LoadAssignments.Data.Length Then Exit Function

        For i = 0 To loadAssigns.Data.Length - 1
            ' All six identifying fields must match at the same position. The scale factor is
            ' excluded because it is the value being refreshed.
            If loadAssigns(i).Stage = LoadAssignments(i).Stage And _
                loadAssigns(i).OperationType = LoadAssignments(i).OperationType And _
                loadAssigns(i).ObjectType = LoadAssignments(i).ObjectType And _
                loadAssigns(i).ObjectName = LoadAssignments(i).ObjectName And _
                loadAssigns(i).LoadType = LoadAssignments(i).LoadType And _
                loadAssigns(i).LoadName = LoadAssignments(i).LoadName Then

                ' A matching entry takes the model's current factor. Entries before a mismatch are
                ' already refreshed when False is returned.
                LoadAssignments(i).ScaleFactor = loadAssigns(i).ScaleFactor
            Else
                Exit Function
            End If
        Next

        ' True only after every position matched, which includes the case where both collections
        ' are empty.
        CheckLoadAssignsValidity = True

    End Function

End Class
