' Adapts the load-optimization data to nonlinear static analysis cases that are not staged, using
' the StaticNonlinear part of plugin.sapModel. RetrieveLoadCases lists the model's nonlinear
' static cases, keeps those of subtype 1, and defaults BaseLoadCaseName to the first of them.
' RetrieveLoadAssignments turns the base case's loads into one LoadAssignment each, in API order.
' UpdateScaleFactors and CheckLoadAssignsValidity depend on that order. CopyLoadCase clones every
' setting group of a source case onto a destination through matching Get/Set pairs.
Option Explicit On
Option Strict Off
Imports System.Runtime.InteropServices

<Serializable(), ComVisible(False)> Public Class LoadOptimizationDataNonlinear
    Inherits LoadOptimizationDataBase

    Public Overrides ReadOnly Property BaseLoadCaseType() As String
        Get
            BaseLoadCaseType = NONLINEAR_STATIC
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

        ' Every nonlinear static case is listed here; the loop narrows the list by subtype.
        ret = plugin.sapModel.LoadCases.GetNameList(loadCount, loadNames, SAP2000v16.eLoadCaseType.NonlinearStatic)
        nonlinStaticLoadCasenameList = New ArrayList()

        If loadCount > 0 Then
            ' GetType_1 returns the subtype in nonlinStaticI. Only subtype 1 is kept here, while
            ' the staged class keeps subtype 2 from the same list, so a case is offered by at most
            ' one of the two.
            For Each loadName As String In loadNames
                'get loadcase type
                ret = plugin.sapModel.LoadCases.GetType_1(loadName, loadType, nonlinStaticI, designType, autoType, runCase)

                'verify if nonlinear static
                If nonlinStaticI = 1 Then
                    'collect nonlinear static loadcasenames
                    nonlinStaticLoadCasenameList.Add(loadName)
                End If
            Next

            ' ArrayList.ToArray(Type) returns an Array, which Option Strict Off lets assign to
            ' String(). If no case has subtype 1, the array is empty and BaseLoadCaseName is left
            ' as it was.
            nonlinStaticLoadCasenames = nonlinStaticLoadCasenameList.ToArray(GetType(String))

            If nonlinStaticLoadCasenames.Length > 0 Then
                ' The first qualifying case becomes the base only when none is set, so an existing
                ' choice is kept.
                If Me.BaseLoadCaseName Is Nothing Then Me.BaseLoadCaseName = nonlinStaticLoadCasenames(0)
            End If

        Else
            ' A zero-length array, not Nothing, is returned when the model has no nonlinear static
            ' case.
            ReDim nonlinStaticLoadCasenames(-1)
        End If

        'results 
        RetrieveLoadCases = nonlinStaticLoadCasenames

    End Function

    Public Overrides Function RetrieveLoadAssignments(ByRef plugin As cPlugin) As LoadAssignmentCollection

        Dim loadNames() As String
        Dim loadTypes() As String
        Dim loadCount As Integer

        Dim i As Integer
        Dim ret As Integer
        Dim loadAssign As LoadAssignment

        RetrieveLoadAssignments = New LoadAssignmentCollection

        Dim scaleFactor() As Double

        ' Loads come from the current base case, so BaseLoadCaseName must already name a nonlinear
        ' static case; RetrieveLoadCases sets it when it is Nothing.
        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetLoads(Me.BaseLoadCaseName, loadCount, loadTypes, loadNames, scaleFactor)

        If loadCount > 0 Then
            For i = 0 To loadCount - 1
                loadAssign = New LoadAssignment
                With loadAssign
                    ' -1 and empty strings fill the stage, operation and object fields that only
                    ' staged cases supply. Each load starts as Variable with cost 1.0 and
                    ' perturbation 0.001.
                    .Stage = -1
                    .OperationType = -1
                    .ObjectType = ""
                    .ObjectName = ""
                    .LoadType = loadTypes(i)
                    .LoadName = loadNames(i)
                    .ScaleFactor = scaleFactor(i)
                    .Variable = "Variable"
                    .Sign = "+/-"
                    .Cost = 1.0
                    .PerturbationFactor = 0.001
                End With
                RetrieveLoadAssignments.Add(loadAssign)
            Next i
        End If

    End Function

    Public Overrides Sub CopyLoadCase(ByRef plugin As cPlugin, ByVal destinationLoadCase As String, Optional ByVal sourceLoadCase As String = "")

        Dim loadTypes() As String
        Dim loadNames() As String
        Dim scaleFactor() As Double
        Dim loadCount As Integer

        Dim geomNL As Integer
        Dim hingeUnloading As Integer
        Dim initialCase As String

        Dim loadControl, dispType, monitor, dof As Integer
        Dim displ As Double
        Dim pointName, gDispl As String

        Dim modLC As String

        Dim saveMultipleSteps, positiveOnly As Boolean
        Dim minSavedStates, maxSavedStates As Integer

        Dim maxTotalSteps, maxFailedSubSteps, maxIterCS, maxIterNR, maxLineSearchPerIter As Integer
        Dim tolConvD, tolEventD, tolLineSearch, lineSearchStepFact As Double
        Dim useEventStepping As Boolean

        Dim tolConvF, accelFact As Double
        Dim maxIter As Integer
        Dim noStop As Boolean

        Dim ret As Integer

        ' An empty source means the base case, so the common call clones BaseLoadCaseName.
        If sourceLoadCase = "" Then sourceLoadCase = Me.BaseLoadCaseName

        'Copy the base loadcase to a new static nonlinear loadcase
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetCase(destinationLoadCase)

        'set Geometric nonlinearity 
        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetGeometricNonlinearity(sourceLoadCase, geomNL)
        ' Each Get/Set pair from here on reads one group of settings from the source into locals
        ' and writes it unchanged to the destination defined by SetCase. After the sequence, the
        ' destination matches the source in geometric nonlinearity, hinge unloading, initial case,
        ' load application, loads, modal case, saved results, solution control and target-force
        ' settings.
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetGeometricNonlinearity(destinationLoadCase, geomNL)

        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetHingeUnloading(sourceLoadCase, hingeUnloading)
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetHingeUnloading(destinationLoadCase, hingeUnloading)

        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetInitialCase(sourceLoadCase, initialCase)
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetInitialCase(destinationLoadCase, initialCase)

        ' The control mode, displacement type, displacement, monitor, degree of freedom and point
        ' names are copied as one set, so the destination keeps the same load-application
        ' definition.
        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetLoadApplication(sourceLoadCase, loadControl, dispType, displ, monitor, dof, pointName, gDispl)
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetLoadApplication(destinationLoadCase, loadControl, dispType, displ, monitor, dof, pointName, gDispl)

        ' Loads are copied with their scale factors, so the copy starts from the source's factors
        ' until UpdateScaleFactors changes them.
        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetLoads(sourceLoadCase, loadCount, loadTypes, loadNames, scaleFactor)
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetLoads(destinationLoadCase, loadCount, loadTypes, loadNames, scaleFactor)

        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetModalCase(sourceLoadCase, modLC)
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetModalCase(destinationLoadCase, modLC)

        ' The four saved-results values pass through together; this group has a different shape
        ' from the staged class's three-integer version.
        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetResultsSaved(sourceLoadCase, saveMultipleSteps, minSavedStates, maxSavedStates, positiveOnly)
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetResultsSaved(destinationLoadCase, saveMultipleSteps, minSavedStates, maxSavedStates, positiveOnly)

        ' All ten solution-control values travel as one set, so tolerances, iteration limits and
        ' event stepping stay consistent with the source.
        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetSolControlParameters(sourceLoadCase, maxTotalSteps, maxFailedSubSteps, maxIterCS, maxIterNR, tolConvD, useEventStepping, tolEventD, maxLineSearchPerIter, tolLineSearch, lineSearchStepFact)
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetSolControlParameters(destinationLoadCase, maxTotalSteps, maxFailedSubSteps, maxIterCS, maxIterNR, tolConvD, useEventStepping, tolEventD, maxLineSearchPerIter, tolLineSearch, lineSearchStepFact)

        ' The target-force group is copied last. Its four values pass through unchanged.
        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetTargetForceParameters(sourceLoadCase, tolConvF, maxIter, accelFact, noStop)
        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetTargetForceParameters(destinationLoadCase, tolConvF, maxIter, accelFact, noStop)

    End Sub

    Public Overrides Sub UpdateScaleFactors(ByRef plugin As cPlugin, ByVal loadCaseName As String, ByVal loadAssigns As LoadAssignmentCollection)

        Dim loadNames() As String
        Dim loadTypes() As String
        Dim loadCount As Integer

        Dim j As Integer
        Dim ret As Integer

        Dim scaleFactor() As Double

        ' The case's arrays are fetched so that types and names stay as they are and only factors
        ' change. Position j in loadAssigns must match position j of the case's load list.
        ret = plugin.sapModel.LoadCases.StaticNonlinear.GetLoads(loadCaseName, loadCount, loadTypes, loadNames, scaleFactor)

        'update scale factors
        For j = 0 To loadAssigns.Data.Length - 1
            scaleFactor(j) = loadAssigns(j).ScaleFactor
        Next j

        ret = plugin.sapModel.LoadCases.StaticNonlinear.SetLoads(loadCaseName, loadCount, loadTypes, loadNames, scaleFactor)

    End Sub

    Public Overrides Function CheckLoadAssignsValidity(ByRef plugin As cPlugin) As Boolean

        Dim i As Integer
        Dim loadAssigns As LoadAssignmentCollection

        CheckLoadAssignsValidity = False

        'check if base loadcase has changed
        loadAssigns = RetrieveLoadAssignments(plugin)
        ' A count mismatch means loads were added or removed, so False is returned at once.
        If loadAssigns.Data.Length <> Me.LoadAssignments.Data.Length Then Exit Function

        For i = 0 To loadAssigns.Data.Length - 1
            If loadAssigns(i).LoadType = LoadAssignments(i).LoadType And _
                loadAssigns(i).LoadName = LoadAssignments(i).LoadName Then

                ' A matching entry takes the model's current factor. Entries before a mismatch are
                ' already refreshed when False is returned. E.g. stored (Load, A), (Load, B)
                ' against read (Load, A), (Load, C): A's factor is updated, then the check fails
                ' on the second entry.
                LoadAssignments(i).ScaleFactor = loadAssigns(i).ScaleFactor
            Else
                Exit Function
            End If
        Next

        ' True also results when both collections are empty.
        CheckLoadAssignsValidity = True

    End Function

End Class
