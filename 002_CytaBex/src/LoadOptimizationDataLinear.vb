' Adapts the load-optimization data to linear static analysis cases through plugin.sapModel.
' RetrieveLoadCases lists the model's linear static cases and makes the first one BaseLoadCaseName
' when no base case is set. RetrieveLoadAssignments reads that case's loads into a
' LoadAssignmentCollection, one entry per load in API order. CopyLoadCase clones a case, and
' UpdateScaleFactors writes edited factors back by position. CheckLoadAssignsValidity compares a
' fresh read with the stored LoadAssignments and refreshes their factors while the two still
' match.
Option Explicit On
Option Strict Off
Imports System.Runtime.InteropServices


<Serializable(), ComVisible(False)> Public Class LoadOptimizationDataLinear
    Inherits LoadOptimizationDataBase

    Public Overrides ReadOnly Property BaseLoadCaseType() As String
        Get
            BaseLoadCaseType = LINEAR_STATIC
        End Get
    End Property

    Public Overrides Function RetrieveLoadCases(ByRef plugin As cPlugin) As String()

        Dim loadCaseNames() As String
        Dim loadCaseCount As Integer
        Dim linStaticLoadCasenames() As String

        Dim ret As Integer

        ' Only linear static cases are requested; loadCaseCount and loadCaseNames are filled by
        ' reference.
        ret = plugin.sapModel.LoadCases.GetNameList(loadCaseCount, loadCaseNames, SAP2000v16.eLoadCaseType.LinearStatic)

        If loadCaseCount > 0 Then
            linStaticLoadCasenames = loadCaseNames

            If linStaticLoadCasenames.Length > 0 Then
                ' The first listed case becomes the base only when none is set yet, so an earlier
                ' choice survives a refresh. RetrieveLoadAssignments and CopyLoadCase read this
                ' name.
                If Me.BaseLoadCaseName Is Nothing Then Me.BaseLoadCaseName = linStaticLoadCasenames(0)
            End If
        Else
            ' ReDim to -1 yields a zero-length array, so callers get an empty array rather than
            ' Nothing when the model has no linear static case.
            ReDim linStaticLoadCasenames(-1)
        End If

        RetrieveLoadCases = linStaticLoadCasenames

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

        ' Reads the loads of the current base case. RetrieveLoadCases fills BaseLoadCaseName when
        ' it is Nothing.
        ret = plugin.sapModel.LoadCases.StaticLinear.GetLoads(Me.BaseLoadCaseName, loadCount, loadTypes, loadNames, scaleFactor)

        If loadCount > 0 Then
            For i = 0 To loadCount - 1
                loadAssign = New LoadAssignment
                With loadAssign
                    ' Stage and OperationType of -1 and the empty object fields fill slots that
                    ' only the staged class sets from model data; staged stage numbers start at 1.
                    ' Each load starts as Variable with cost 1.0 and perturbation 0.001.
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

        Dim ret As Integer
        Dim initialCase As String

        Dim loadCount As Integer
        Dim loadTypes() As String
        Dim loadNames() As String
        Dim scaleFactor() As Double

        ' An empty source means the base case, so CopyLoadCase(plugin, "X") clones
        ' BaseLoadCaseName into X.
        If sourceLoadCase = "" Then sourceLoadCase = Me.BaseLoadCaseName

        'Copy the base loadcase to a new linear static loadcase
        ret = plugin.sapModel.LoadCases.StaticLinear.SetCase(destinationLoadCase)

        ' The initial case is read from the source and set on the destination defined just above,
        ' and the loads follow the same way.
        ret = plugin.sapModel.LoadCases.StaticLinear.GetInitialCase(sourceLoadCase, initialCase)
        ret = plugin.sapModel.LoadCases.StaticLinear.SetInitialCase(destinationLoadCase, initialCase)


        ret = plugin.sapModel.LoadCases.StaticLinear.GetLoads(sourceLoadCase, loadCount, loadTypes, loadNames, scaleFactor)

        ret = plugin.sapModel.LoadCases.StaticLinear.SetLoads(destinationLoadCase, loadCount, loadTypes, loadNames, scaleFactor)


    End Sub

    Public Overrides Sub UpdateScaleFactors(ByRef plugin As cPlugin, ByVal loadCaseName As String, ByVal loadAssigns As LoadAssignmentCollection)

        Dim loadNames() As String
        Dim loadTypes() As String
        Dim loadCount As Integer

        Dim j As Integer
        Dim ret As Integer

        Dim scaleFactor() As Double

        ' The existing arrays are fetched so that load types and names stay as they are and only
        ' factors change. Position j in loadAssigns must match position j in the case's load list,
        ' which is the order RetrieveLoadAssignments produces.
        ret = plugin.sapModel.LoadCases.StaticLinear.GetLoads(loadCaseName, loadCount, loadTypes, loadNames, scaleFactor)

        'update scale factors
        For j = 0 To loadAssigns.Data.Length - 1
            scaleFactor(j) = loadAssigns(j).ScaleFactor
        Next j

        ret = plugin.sapModel.LoadCases.StaticLinear.SetLoads(loadCaseName, loadCount, loadTypes, loadNames, scaleFactor)

    End Sub

    Public Overrides Function CheckLoadAssignsValidity(ByRef plugin As cPlugin) As Boolean

        Dim i As Integer
        Dim loadAssigns As LoadAssignmentCollection

        CheckLoadAssignsValidity = False

        'check if base loadcase has changed
        loadAssigns = RetrieveLoadAssignments(plugin)
        ' A different count means loads were added or removed, so False is returned at once.
        If loadAssigns.Data.Length <> Me.LoadAssignments.Data.Length Then Exit Function

        For i = 0 To loadAssigns.Data.Length - 1
            If loadAssigns(i).LoadType = LoadAssignments(i).LoadType And _
                loadAssigns(i).LoadName = LoadAssignments(i).LoadName Then

                ' A matching entry takes the model's current factor. Entries before a mismatch are
                ' already updated when False is returned. E.g. stored (Load, A), (Load, B) against
                ' read (Load, A), (Load, C): the first factor is refreshed, then the second check
                ' fails.
                LoadAssignments(i).ScaleFactor = loadAssigns(i).ScaleFactor
            Else
                Exit Function
            End If
        Next

        ' True also results when both collections are empty.
        CheckLoadAssignsValidity = True

    End Function

End Class
