Imports System.ComponentModel
Imports SAP2000v16

''' <summary>
''' Edits one load optimization data object, _currentLOD, through two grids and a few controls. The
''' load case type handler creates the object and the Fill methods copy it into the grids. Before
''' every save, the StripFromForm methods read the grids back into it, and it is saved to or opened
''' from a binary data file. UpdateProblemType recounts variables, goals and limits after nearly
''' every edit, and it is the only method that enables Run.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class LoadOptimizationDataForm

    ''' <summary>
    ''' UpdateProblemType picks one of these kinds by comparing the number of variable load
    ''' assignments with the number of goals. Each Description matches the text that method writes
    ''' to CurrProbField.
    ''' </summary>
    Private Enum eProblemTypes
        <Description("Optimization (Minimum Cost)")> OPTIMIZATION
        <Description("Determinate")> DETERMINATE
        <Description("Best Fit (Maximum Benefit)")> BEST_FIT
    End Enum

    ''' <summary>
    ''' Member order must match the order in which InitializeConstraintsDataGridView adds columns,
    ''' because the CellLeave and CellValueChanged handlers cast a column index straight to this
    ''' enum. For example, index 5 becomes TARGET_VALUE only while "TargetValue" is the sixth column
    ''' added.
    ''' </summary>
    Private Enum eConstraintsGridViewColumns
        TYPE
        NAME
        LOCATION
        COMPONENT
        SENSE
        TARGET_VALUE
        STAGE
        BENEFIT
        ABSOLUTE_TOLERANCE
    End Enum

    ''' <summary>
    ''' Each member's value is the index of the column added in that position by
    ''' InitializeLoadAssignmentDataGridView. So COST is 9 and PERTURBATION_FACTOR is 10, the same
    ''' cell indices the fill and strip methods use.
    ''' </summary>
    Private Enum eLoadAssignmentsGridViewColumns
        STAGE
        OPERATION_TYPE
        OBJECT_TYPE
        OBJECT_NAME
        LOAD_TYPE
        LOAD_NAME
        SCALE_FACTOR
        VARIABLE
        SIGN
        COST
        PERTURBATION_FACTOR
    End Enum

    'Class-level variables    
    Private _Plugin As cPlugin
    ''' <summary>
    ''' The single data object the form shows and edits. It is replaced outright when the load case
    ''' type changes or a valid file is opened, and every handler reads and writes through this one
    ''' reference.
    ''' </summary>
    Private _currentLOD As LoadOptimizationDataBase
    Private _sapProcesses As SapProcesses

    ''' <summary>
    ''' Holds the units in force when the form opened, so FormClosing can put them back.
    ''' </summary>
    Private _unitsPresent As eUnits
    ''' <summary>
    ''' The model's database units. The form switches the model to these on load, and the disabled
    ''' units box shows them.
    ''' </summary>
    Private _unitsDatabase As eUnits
    ''' <summary>
    ''' Records that the switch to database units succeeded, so closing restores the original units
    ''' only when they were actually changed.
    ''' </summary>
    Private _unitsSet As Boolean = False

    ''' <summary>
    ''' These three counts are rebuilt from zero on each UpdateProblemType call and are read only
    ''' for the labels and the Run decision made there.
    ''' </summary>
    Private _numVariables As Integer = 0
    Private _numGoals As Integer = 0
    Private _numLimits As Integer = 0
    ''' <summary>
    ''' Set by UpdateProblemType from the counts. It keeps its value even when that method then
    ''' shows "Undefined".
    ''' </summary>
    Private _problemType As eProblemTypes

    ''' <summary>
    ''' Toggle state for HideFixedButton; true means rows whose Variable is "Fixed" are currently
    ''' hidden.
    ''' </summary>
    Private _fixedLoadAssignsHidden As Boolean = False
    ''' <summary>
    ''' True only while LoadOutputFile runs FillFormWithData. It keeps the combo box handlers from
    ''' building a new object or reloading load assignments from the model, so the file's contents
    ''' survive.
    ''' </summary>
    Private _loadingDataFile As Boolean = False
    ''' <summary>
    ''' Name and version are written as the first two entries of every data file and must match
    ''' exactly when a file is opened. Changing either one makes files written before the change
    ''' fail the header check in LoadOutputFile.
    ''' </summary>
    Private _ProgramName As String = "CytaBex"
    Private _ProgramVersion As String = "1.0.0"
    ''' <summary>
    ''' Copied from the data object's VersionID just before each save and passed on to SapProcesses
    ''' when running.
    ''' </summary>
    Private _ProgramFileVersion As String
    ''' <summary>
    ''' True once the data has a known output folder and file name, which lets Run save without a
    ''' dialog. Any edit to the name text box clears it.
    ''' </summary>
    Private _isFileNamed As Boolean = False

    ''' <summary>
    ''' Only stores the plugin. All model access and control setup waits for the Load event, where
    ''' the plugin's sapModel is first used.
    ''' </summary>
    Public Sub New(ByVal plugIn As cPlugin)
        InitializeComponent()
        _Plugin = plugIn
    End Sub

#Region "Initialization and form closing methods"

    'Application Window Load method
    Private Sub Me_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Assign custom form icon
        Me.Icon = My.Resources.Sap2k
        ' Order matters here. InitializeLoadCaseTypeComboBox sets SelectedIndex to 2, which fires
        ' LoadCaseTypeComboBox_SelectedIndexChanged and creates _currentLOD, so FillFormWithData
        ' must come after it. InitializeTextBoxes runs after the fill, so the text boxes end up
        ' showing its defaults. Any exception skips the remaining steps and only shows a message.
        Try
            'Change Sap2000 Units To Database Units
            _unitsDatabase = _Plugin.sapModel.GetDatabaseUnits()
            ' The units in force now are kept before the switch below, so they can be restored on
            ' close.
            _unitsPresent = _Plugin.sapModel.GetPresentUnits()
            ' Switching to database units before anything else is read means every value the form
            ' takes from the model, and every value SapProcesses later receives, is in database
            ' units.
            Dim ret As Integer = _Plugin.sapModel.SetPresentUnits(_unitsDatabase)
            ' Set only after the switch returned, so FormClosing does not call SetPresentUnits
            ' when reading or setting units threw.
            _unitsSet = True
            'Add unit options to combo box and set selection to present
            '   SAP units
            InitializeUnitsComboBox()
            'Add column headings and other set-up init stuff to create
            '   load assignments data grid view
            InitializeLoadAssignmentDataGridView()
            'Add column headings and other set-up init stuff to create
            '   constraints data grid view
            InitializeConstraintsDataGridView()
            'Add combo box options by setting them manually
            InitializeLoadCaseTypeComboBox()
            'Fill form with data
            FillFormWithData()
            'Fill Values into Text Boxes
            InitializeTextBoxes()

            ' Runs after FillFormWithData, so the combo box gets its items only now. The selection
            ' made here is the one that is finally shown.
            InitializeObjectiveFunctionTypeComboBox()

            ' FillFormWithData has already called UpdateProblemType, which may have enabled Run.
            ' This disables it again until the next edit triggers a recount.
            RunButton.Enabled = False
            Me.Refresh()
        Catch ex As Exception
            Dim msg As String = String.Format("An error occurred while displaying the form.{0}", Environment.NewLine)
            msg = msg & "Error Message: " & ex.Message
            MsgBox(msg)
        End Try

    End Sub

    'Application window closing method. Deals with all of the ugly little
    '   details that arise upon program exit.
    Private Sub LoadOptimizationDataForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Units are restored only when Load switched them. The host is told the plugin finished on
        ' every close, whether or not loading succeeded.
        If _unitsSet Then
            'Restore the original Sap2000 units
            Dim ret As Integer = _Plugin.sapModel.SetPresentUnits(_unitsPresent)
        End If

        'Let the host program know the plug-in is done
        _Plugin.saplugIn.Finish(0)
    End Sub

    Private Sub InitializeUnitsComboBox()
        ' Each enum name becomes an item with underscores turned into ", ", so kN_m_C shows as
        ' "kN, m, C". RunSapProcesses later hands this display text to SapProcesses as the unit
        ' label.
        Dim strings() As String = System.Enum.GetNames(GetType(SAP2000v16.eUnits))
        For i As Integer = 0 To strings.Length - 1 Step 1
            strings(i) = strings(i).Replace("_", ", ")
        Next
        Me.UnitsComboBox.Items.AddRange(strings)
        ' The index is the database units value minus one, which picks the right name only while
        ' the enum's values start at 1 and follow the order of its names. The box is disabled
        ' because units stay fixed to database units for the whole session.
        Me.UnitsComboBox.SelectedIndex = _unitsDatabase - 1
        Me.UnitsComboBox.Enabled = False
    End Sub

    'Fill in Values into Text Boxes
    Private Sub InitializeTextBoxes()
        ' Setting the name fires TextChanged, which clears _isFileNamed, so the first Run after
        ' start-up always asks for a file name.
        Me.LoadOptimizationDataNameTextBox.Text = "Lopt1"
        ' Numbers are assigned to Text through implicit conversion. With default culture
        ' formatting the boxes read "1", "0.001" and "10".
        Me.AccelerationFactorTextBox.Text = 1.0
        Me.ConvergenceToleranceTextBox.Text = 0.001
        Me.MaximumIterationsTextBox.Text = 10
    End Sub

    'Add consant to combo box
    Private Sub InitializeObjectiveFunctionTypeComboBox()
        Me.ObjectiveFunctionTypeComboBox.Items.AddRange(New String() {"Absolute Value Sum", _
                                                                      "Sum of Squares", _
                                                                      "Max. Absolute Value", _
                                                                      "Algebraic Sum"})
        ' Index 1 is "Sum of Squares", the same entry FillOtherData selects. The box is disabled,
        ' so StripFromFormOtherData always stores that choice.
        Me.ObjectiveFunctionTypeComboBox.SelectedIndex = 1
        Me.ObjectiveFunctionTypeComboBox.Enabled = False
    End Sub

    'Add constants to combo box
    Private Sub InitializeLoadCaseTypeComboBox()
        ' Indices 0, 1 and 2 map to the linear, nonlinear and staged data classes in
        ' LoadCaseTypeComboBox_SelectedIndexChanged, and UpdateColumnVisibility keys on the same
        ' indices. The item order here must therefore not change.
        Me.LoadCaseTypeComboBox.Items.AddRange(New String() {"Linear Static", "Nonlinear Static", "Staged Construction"})
        ' Selecting index 2 fires the type handler at once. That creates the first data object,
        ' and the handler may move the selection to another type if the model has no staged cases.
        Me.LoadCaseTypeComboBox.SelectedIndex = 2
    End Sub

    'Make col and row headers for load assignments data
    Private Sub InitializeLoadAssignmentDataGridView()
        'Add columns to the Load Assignments data grid view
        LoadAssignmentsGridView.Columns.Add("Stage", "Stage")
        LoadAssignmentsGridView.Columns.Add("OperationType", "Operation Type")
        LoadAssignmentsGridView.Columns.Add("ObjectType", "Object Type")
        LoadAssignmentsGridView.Columns.Add("ObjectName", "Object Name")
        LoadAssignmentsGridView.Columns.Add("LoadType", "Load Type")
        LoadAssignmentsGridView.Columns.Add("LoadName", "Load Name")
        LoadAssignmentsGridView.Columns.Add("ScaleFactor", "Scale Factor")

        ' The first seven columns describe the model's load assignments and cannot be edited. Only
        ' Variable, Sign, Relative Cost and Perturbation Factor take user input.
        For i As Integer = 0 To 6 Step 1
            LoadAssignmentsGridView.Columns(i).ReadOnly = True
        Next

        Dim varCol As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn
        varCol.Name = "Variable"
        varCol.HeaderText = "Variable"
        ' Only these two strings are stored. UpdateProblemType counts rows whose value is exactly
        ' "Variable", and HideFixedButton acts on rows whose value is exactly "Fixed".
        varCol.DataSource = New String() {"Fixed", "Variable"}
        LoadAssignmentsGridView.Columns.Add(varCol)

        Dim signCol As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn
        signCol.Name = "Sign"
        signCol.HeaderText = "Sign"
        signCol.DataSource = New String() {"+/-", "+", "-"}
        ' Although hidden, the Sign column is still filled from and read back into each load
        ' assignment, so its values pass through the form unchanged.
        signCol.Visible = False
        LoadAssignmentsGridView.Columns.Add(signCol)

        LoadAssignmentsGridView.Columns.Add("RelativeCost", "Relative Cost")
        LoadAssignmentsGridView.Columns.Add("PerturbationFactor", "Perturbation Factor")

        'Set column properties
        For Each col As DataGridViewColumn In LoadAssignmentsGridView.Columns
            If TypeOf (col) Is DataGridViewComboBoxColumn Then
                ' DisplayStyleForCurrentCellOnly draws the drop-down button only in the current
                ' cell; other combo cells look like plain text.
                DirectCast(col, DataGridViewComboBoxColumn).DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                DirectCast(col, DataGridViewComboBoxColumn).DisplayStyleForCurrentCellOnly = True
            End If
        Next
        LoadAssignmentsGridView.Columns("Stage").Width = 77
        LoadAssignmentsGridView.Columns("OperationType").Width = 77
        LoadAssignmentsGridView.Columns("ObjectType").Width = 77
        LoadAssignmentsGridView.Columns("ObjectName").Width = 90
        LoadAssignmentsGridView.Columns("LoadType").Width = 77
        LoadAssignmentsGridView.Columns("LoadName").Width = 90
        LoadAssignmentsGridView.Columns("ScaleFactor").Width = 77
        LoadAssignmentsGridView.Columns("Variable").Width = 85
        LoadAssignmentsGridView.Columns("Sign").Width = 66
        LoadAssignmentsGridView.Columns("RelativeCost").Width = 77
        LoadAssignmentsGridView.Columns("PerturbationFactor").Width = 90
    End Sub

    'Make col and row headers for constraints data
    Private Sub InitializeConstraintsDataGridView()
        'Add columns to the constraints data grid view
        Dim typeCol As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn
        typeCol.Name = "Type"
        typeCol.HeaderText = "Type"
        'Add possible elements to the drop down combo box!
        If _Plugin.sapModel.PointObj.Count() > 0 Then
            typeCol.Items.Add("Joint Displacement")
            typeCol.Items.Add("Joint Reaction")
        End If

        If _Plugin.sapModel.FrameObj.Count("All") > 0 Then
            typeCol.Items.Add("Frame Force")
        End If

        If _Plugin.sapModel.CableObj.Count() > 0 Then
            typeCol.Items.Add("Cable Tension")
        End If

        If _Plugin.sapModel.TendonObj.Count() > 0 Then
            typeCol.Items.Add("Tendon Tension")
        End If

        If _Plugin.sapModel.LinkObj.Count() > 0 Then
            typeCol.Items.Add("Link Force")
            typeCol.Items.Add("Link Deformation")
        End If

        If _Plugin.sapModel.GDispl.Count() > 0 Then
            typeCol.Items.Add("Generalized Displacement")
        End If

        If _Plugin.sapModel.BridgeObj.Count() > 0 Then
            typeCol.Items.Add("Bridge Force")
        End If

        ConstraintsGridView.Columns.Add(typeCol)

        ' Name, Location and Component start with no column-wide items.
        ' UpdateConstraintsGridViewRow_Type and UpdateConstraintsGridViewRow_Name fill each cell's
        ' own list, row by row, once a Type is chosen.
        For Each headerText As String In {"Name", "Location", "Component"}
            Dim Col As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn
            Col.Name = headerText
            Col.HeaderText = headerText
            ConstraintsGridView.Columns.Add(Col)
        Next

        Dim distribType As DataGridViewComboBoxColumn = New DataGridViewComboBoxColumn
        distribType.Name = "Sense"
        distribType.HeaderText = "Sense"
        ' In UpdateProblemType a Sense of "=" makes a row a goal, and either inequality makes it a
        ' limit.
        distribType.Items.AddRange(New String() {">=", "=", "<="})
        ConstraintsGridView.Columns.Add(distribType)

        ' Target Value is a plain text column; ConstraintsGridView_CellLeave checks only that it
        ' is numeric.
        ConstraintsGridView.Columns.Add("TargetValue", "Target Value")
        ConstraintsGridView.Columns.Add("Stage", "Stage")
        ' Stage is shown only for staged construction and cannot be edited; new rows get "1" from
        ' the row update.
        ConstraintsGridView.Columns("Stage").ReadOnly = True
        ConstraintsGridView.Columns.Add("RelativeBenefit", "Relative Benefit")
        ConstraintsGridView.Columns.Add("AbsoluteTolerance", "Absolute Tolerance")

        'Set column properties
        For Each col As DataGridViewColumn In ConstraintsGridView.Columns
            If TypeOf (col) Is DataGridViewComboBoxColumn Then
                DirectCast(col, DataGridViewComboBoxColumn).DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                DirectCast(col, DataGridViewComboBoxColumn).DisplayStyleForCurrentCellOnly = True
            End If
        Next
        ConstraintsGridView.Columns("Type").Width = 118
        ConstraintsGridView.Columns("Name").Width = 118
        ConstraintsGridView.Columns("Location").Width = 84
        ConstraintsGridView.Columns("Component").Width = 84
        ConstraintsGridView.Columns("Sense").Width = 84
        ConstraintsGridView.Columns("TargetValue").Width = 84
        ConstraintsGridView.Columns("Stage").Width = 84
        ConstraintsGridView.Columns("RelativeBenefit").Width = 84
        ConstraintsGridView.Columns("AbsoluteTolerance").Width = 84
    End Sub
#End Region

#Region "Filling the form with LOD data at start-up"

    'Main data filling method -- This one just calls other sub-programs
    Private Sub FillFormWithData()
        ' Other data runs first, so column visibility and the base case selection are set before
        ' the two grids are rebuilt from _currentLOD. Each part ends with UpdateProblemType, so
        ' the final counts reflect both grids.
        FillOtherData()
        FillLoadAssignmentGrid()
        FillConstraintGrid()
    End Sub

    'Local data filling method
    Private Sub FillOtherData()
        'file name
        LoadOptimizationDataNameTextBox.Text = _currentLOD.Name

        'Obj. fun. type
        ObjectiveFunctionTypeComboBox.SelectedItem = "Sum of Squares"

        'Various other params
        AccelerationFactorTextBox.Text = _currentLOD.ACCELERATION_FACTOR
        ConvergenceToleranceTextBox.Text = _currentLOD.CONVERGENCE_TOLERANCE
        MaximumIterationsTextBox.Text = _currentLOD.MAXIMUM_ITERATIONS

        'Base load case
        LoadCaseTypeComboBox.SelectedItem = _currentLOD.BaseLoadCaseType
        LoadCaseComboBox.SelectedItem = _currentLOD.BaseLoadCaseName

        'Update other settings and text
        UpdateColumnVisibility()
        UpdateProblemType()
    End Sub

    'Local data filling method
    Private Sub FillLoadAssignmentGrid()
        ' Rows are rebuilt from the data object every time, so grid edits not yet stripped back
        ' into _currentLOD are discarded.
        LoadAssignmentsGridView.Rows.Clear()
        For Each la As LoadAssignment In _currentLOD.LoadAssignments.Data
            Dim row As New DataGridViewRow()
            ' CreateCells gives the row one cell per grid column, so the indices 0 to 10 below
            ' follow the order of eLoadAssignmentsGridViewColumns.
            row.CreateCells(LoadAssignmentsGridView)
            With row
                .Cells(0).Value = la.Stage
                .Cells(1).Value = la.OperationType
                .Cells(2).Value = la.ObjectType
                .Cells(3).Value = la.ObjectName
                .Cells(4).Value = la.LoadType
                .Cells(5).Value = la.LoadName
                .Cells(6).Value = la.ScaleFactor
                .Cells(7).Value = la.Variable
                .Cells(8).Value = la.Sign
                .Cells(9).Value = la.Cost
                .Cells(10).Value = la.PerturbationFactor
            End With
            ' For staged construction, only rows whose operation type is 3 or 4 stay visible and
            ' editable. Any other row is hidden and read-only, but UpdateProblemType still counts
            ' it and StripFromFormLoadAssignments still writes it back.
            If _currentLOD.BaseLoadCaseType = "Staged Construction" And CInt(row.Cells(1).Value) <> 3 And CInt(row.Cells(1).Value) <> 4 Then
                row.ReadOnly = True
                row.Visible = False
            End If
            LoadAssignmentsGridView.Rows.Add(row)
        Next
        ' Called here as well as in FillFormWithData because LoadCaseComboBox_SelectedIndexChanged
        ' also rebuilds this grid on its own.
        UpdateProblemType()
    End Sub

    'Local data filling method
    Private Sub FillConstraintGrid()
        ' The grid starts with one placeholder row at index 0, so definition i-1 lands in grid row
        ' i, and the placeholder is removed after the loop. With two definitions the rows are 0
        ' (blank), 1 and 2, which become 0 and 1.
        ConstraintsGridView.Rows.Clear()
        'add blank line
        ConstraintsGridView.Rows.Add(New DataGridViewRow)
        For i As Integer = 1 To _currentLOD.ConstraintDefinitions.Data.Length Step 1
            Dim row As New DataGridViewRow()
            row.CreateCells(ConstraintsGridView)
            ConstraintsGridView.Rows.Add(row)

            ' Type is written first and the type update run at once, because that update fills
            ' this row's Name list. It also resets Location and Component to their first options,
            ' which is why the stored values are written after it. Setting the cell also fires
            ' CellValueChanged, which runs the same update.
            ConstraintsGridView.Item(0, i).Value = _currentLOD.ConstraintDefinitions(i - 1).Type
            UpdateConstraintsGridViewRow_Type(i)

            ConstraintsGridView.Item(1, i).Value = _currentLOD.ConstraintDefinitions(i - 1).Name
            ' For bridge rows the name update fills Location with the section-cut labels of the
            ' named bridge. For other types it only recounts.
            UpdateConstraintsGridViewRow_Name(i)
            If CStr(ConstraintsGridView.Item(0, i).Value) = "Bridge Force" Then
                Dim comboBox As DataGridViewComboBoxCell = ConstraintsGridView.Item(2, i)
                ' Bridge locations are saved as an index into the section-cut list, not as the
                ' label. A stored Location of "2" therefore shows the third label of the list just
                ' built by the name update.
                Dim boolVal As String = CStr(comboBox.Items(CInt(_currentLOD.ConstraintDefinitions(i - 1).Location)))
                ConstraintsGridView.Item(2, i).Value = boolVal
            Else
                ' Other kinds store the Location text itself, such as "EndI" or an empty string
                ' for joints.
                ConstraintsGridView.Item(2, i).Value = _currentLOD.ConstraintDefinitions(i - 1).Location
            End If

            ConstraintsGridView.Item(3, i).Value = _currentLOD.ConstraintDefinitions(i - 1).Component
            ' Sense and the numeric fields are written last and overwrite the defaults the type
            ' update put in the empty cells.
            ConstraintsGridView.Item(4, i).Value = _currentLOD.ConstraintDefinitions(i - 1).Sense
            ConstraintsGridView.Item(5, i).Value = _currentLOD.ConstraintDefinitions(i - 1).TargetValue
            ConstraintsGridView.Item(6, i).Value = _currentLOD.ConstraintDefinitions(i - 1).Stage
            ConstraintsGridView.Item(7, i).Value = _currentLOD.ConstraintDefinitions(i - 1).Benefit
            ConstraintsGridView.Item(8, i).Value = _currentLOD.ConstraintDefinitions(i - 1).AbsoluteTolerance
        Next
        Try
            'Get rid of that blank line!
            ConstraintsGridView.Rows.RemoveAt(0)
        Catch ex As InvalidOperationException
            'This was just an extra line in some silly edge case where
            '   all constraints were deleted from above!
        End Try
        ' Recounts once the placeholder row is gone, so it is never counted.
        UpdateProblemType()
    End Sub
#End Region

#Region "When the main form components are changed or data is entered."

    Private Sub MaximumIterationsTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MaximumIterationsTextBox.Leave
        ' These Leave checks only warn and move focus back; the text stays as typed. "abc" fails
        ' the IsNumeric test and "0" fails the second test. StripFromFormOtherData applies its own
        ' fallback if the text still cannot be converted.
        If Not IsNumeric(MaximumIterationsTextBox.Text) Then
            MsgBox("Please enter a positive integer.", , "Maximum Iterations")
            MaximumIterationsTextBox.Focus()
            Exit Sub
        End If
        ' CInt rounds to the nearest integer, so "0.4" becomes 0 and is rejected while "2.6"
        ' becomes 3 and passes.
        If CInt(MaximumIterationsTextBox.Text) <= 0 Then
            MsgBox("Please enter a positive integer.", , "Maximum Iterations")
            MaximumIterationsTextBox.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub AccelerationFactorTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles AccelerationFactorTextBox.Leave
        If Not IsNumeric(AccelerationFactorTextBox.Text) Then
            MsgBox("Please enter a positive number.", , "Acceleration Factor")
            AccelerationFactorTextBox.Focus()
            Exit Sub
        End If
        ' Any value above zero passes, for example "0.5"; "0" and "-1" are rejected.
        If CDbl(AccelerationFactorTextBox.Text) <= 0 Then
            MsgBox("Please enter a positive number.", , "Acceleration Factor")
            AccelerationFactorTextBox.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub ConvergenceToleranceTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConvergenceToleranceTextBox.Leave
        If Not IsNumeric(ConvergenceToleranceTextBox.Text) Then
            MsgBox("Please enter a positive number.", , "Convergence Tolerance")
            ConvergenceToleranceTextBox.Focus()
            Exit Sub
        End If
        ' The tolerance must be strictly positive; "0.0001" passes and "0" does not.
        If CDbl(ConvergenceToleranceTextBox.Text) <= 0 Then
            MsgBox("Please enter a positive number.", , "Convergence Tolerance")
            ConvergenceToleranceTextBox.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub LoadCaseTypeComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadCaseTypeComboBox.SelectedIndexChanged
        ' Holds the case names of whichever type finally passes, and fills the load case list at
        ' the end of the handler.
        Dim lcNames As String()

        ' Outside a file load, each selection builds a fresh, empty data object of the chosen
        ' type. During a file load the loaded object is kept and only its case names are listed.
        If Not _loadingDataFile Then
            'Set the _currentLOD equal to the selected LOD type
            If LoadCaseTypeComboBox.SelectedIndex = 0 Then
                _currentLOD = New LoadOptimizationDataLinear
            ElseIf LoadCaseTypeComboBox.SelectedIndex = 1 Then
                _currentLOD = New LoadOptimizationDataNonlinear
            ElseIf LoadCaseTypeComboBox.SelectedIndex = 2 Then
                _currentLOD = New LoadOptimizationDataStaged
            End If

            'Now fill the load case names from that _currentLOD
            If _currentLOD.BaseLoadCaseType = "Staged Construction" Then
                lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                If lcNames.Length <= 0 Then
                    'No valid staged cases! Try the next thing that works.
                    _currentLOD = New LoadOptimizationDataNonlinear
                    lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                    If lcNames.Length <= 0 Then
                        'Still not valid
                        _currentLOD = New LoadOptimizationDataLinear
                        lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                        If lcNames.Length <= 0 Then
                            'At this point, I don't really know what to do.
                            LoadAssignmentsGridView.Rows.Clear()
                            LoadCaseComboBox.Items.Clear()
                            LoadCaseComboBox.Text = ""
                            MsgBox("No static load cases were found.")
                            Exit Sub
                        Else 'linear is sufficient
                            LoadCaseTypeComboBox.SelectedIndex = 0
                            Exit Sub
                        End If
                    Else    'nonlinear is sufficient
                        LoadCaseTypeComboBox.SelectedIndex = 1
                        Exit Sub
                    End If
                End If
                'altering between two types (or tripping the "else if" if nothing valid
                '   is selected and dealing it in the "if" above) will necessarily trigger
                '   this event again... so, I'm stopping at the first if, and will return
                '   un-caught from the second if next time.
            ElseIf _currentLOD.BaseLoadCaseType = "Nonlinear Static" Then
                ' The nonlinear chain tries linear next and staged last.
                lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                If lcNames.Length <= 0 Then
                    _currentLOD = New LoadOptimizationDataLinear
                    lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                    If lcNames.Length <= 0 Then
                        _currentLOD = New LoadOptimizationDataStaged
                        lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                        If lcNames.Length <= 0 Then
                            'At this point, I don't really know what to do.
                            LoadAssignmentsGridView.Rows.Clear()
                            LoadCaseComboBox.Items.Clear()
                            LoadCaseComboBox.Text = ""
                            MsgBox("No static load cases were found.")
                            Exit Sub
                        Else 'staged is sufficient
                            LoadCaseTypeComboBox.SelectedIndex = 2
                            Exit Sub
                        End If
                    Else    'linear is sufficient
                        LoadCaseTypeComboBox.SelectedIndex = 0
                        Exit Sub
                    End If
                End If
            ElseIf _currentLOD.BaseLoadCaseType = "Linear Static" Then
                ' The linear chain tries staged next and nonlinear last.
                lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                If lcNames.Length <= 0 Then
                    _currentLOD = New LoadOptimizationDataStaged
                    lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                    If lcNames.Length <= 0 Then
                        _currentLOD = New LoadOptimizationDataNonlinear
                        lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
                        If lcNames.Length <= 0 Then
                            'At this point, I don't really know what to do.
                            LoadAssignmentsGridView.Rows.Clear()
                            LoadCaseComboBox.Items.Clear()
                            LoadCaseComboBox.Text = ""
                            MsgBox("No static load cases were found.")
                            Exit Sub
                        Else 'nonlinear is sufficient
                            LoadCaseTypeComboBox.SelectedIndex = 1
                            Exit Sub
                        End If
                    Else    'staged is sufficient
                        LoadCaseTypeComboBox.SelectedIndex = 2
                        Exit Sub
                    End If
                End If
            End If
        Else
            ' Lists the cases for the loaded object's own type. CheckIfLoadCaseExists has already
            ' confirmed that its base case is among them.
            lcNames = _currentLOD.RetrieveLoadCases(_Plugin)
        End If

        'Finally, if all validations have passed, the selection can go through.
        LoadCaseComboBox.Items.Clear()
        LoadCaseComboBox.Items.AddRange(lcNames)
        If _currentLOD.BaseLoadCaseName IsNot Nothing Then
            If lcNames.Contains(_currentLOD.BaseLoadCaseName) Then
                LoadCaseComboBox.Text = _currentLOD.BaseLoadCaseName
            End If
        End If

        'Update on-screen data
        UpdateColumnVisibility()
        UpdateProblemType()
    End Sub

    ''' <summary>
    ''' Picking a base case discards every load assignment in the grid and in the data object and
    ''' reloads them from the model for that case. Earlier edits to Variable, cost and perturbation
    ''' values are therefore dropped. During a file load this step is skipped, so the file's
    ''' assignments stay.
    ''' </summary>
    Private Sub LoadCaseComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadCaseComboBox.SelectedIndexChanged
        If Not _loadingDataFile Then
            _currentLOD.BaseLoadCaseName = CStr(LoadCaseComboBox.Items(LoadCaseComboBox.SelectedIndex))
            'Delete all current load assignments and replace them with
            '   load case-specific ones
            LoadAssignmentsGridView.Rows.Clear()
            _currentLOD.LoadAssignments.Clear()
            ' The retrieved collection replaces the cleared one, and FillLoadAssignmentGrid then
            ' rebuilds the rows from it.
            _currentLOD.LoadAssignments = _currentLOD.RetrieveLoadAssignments(_Plugin)
            FillLoadAssignmentGrid()
            Me.Refresh()
        End If
        UpdateProblemType()
    End Sub

    ''' <summary>
    ''' Any cell change, most often in Variable, can change the variable count and so the problem
    ''' type.
    ''' </summary>
    Private Sub LoadAssignmentsGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LoadAssignmentsGridView.CellValueChanged
        UpdateProblemType()
    End Sub

    ''' <summary>
    ''' Invalid entries are not refused with a message. RefreshEdit throws the edit away and the
    ''' cell shows its stored value again.
    ''' </summary>
    Private Sub LoadAssignmentsGridView_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LoadAssignmentsGridView.CellLeave
        ' The column of the cell being left is cast to the enum, which works only while the enum
        ' order tracks the grid's column order.
        Dim column As eLoadAssignmentsGridViewColumns = LoadAssignmentsGridView.CurrentCellAddress.X
        ' Cost must be numeric and above zero, so "0" and "-2" revert.
        If column = eLoadAssignmentsGridViewColumns.COST Then
            If Not IsNumeric(LoadAssignmentsGridView.CurrentCell.EditedFormattedValue) Then
                LoadAssignmentsGridView.RefreshEdit()
                Exit Sub
            End If
            If Val(LoadAssignmentsGridView.CurrentCell.EditedFormattedValue) <= 0 Then
                LoadAssignmentsGridView.RefreshEdit()
                Exit Sub
            End If
        ElseIf column = eLoadAssignmentsGridViewColumns.PERTURBATION_FACTOR Then
            If Not IsNumeric(LoadAssignmentsGridView.CurrentCell.EditedFormattedValue) Then
                LoadAssignmentsGridView.RefreshEdit()
                Exit Sub
            End If
            If Val(LoadAssignmentsGridView.CurrentCell.EditedFormattedValue) = 0 Then
                LoadAssignmentsGridView.RefreshEdit()
                Exit Sub
            End If
        End If

    End Sub

    Private Sub ConstraintsGridView_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ConstraintsGridView.CellLeave
        ' The same revert-on-leave rule applies to constraint cells.
        Dim column As eConstraintsGridViewColumns = ConstraintsGridView.CurrentCellAddress.X

        ' Relative Benefit and Absolute Tolerance must be positive numbers.
        If (column = eConstraintsGridViewColumns.BENEFIT) Or (column = eConstraintsGridViewColumns.ABSOLUTE_TOLERANCE) Then
            If Not IsNumeric(ConstraintsGridView.CurrentCell.EditedFormattedValue) Then
                ConstraintsGridView.RefreshEdit()
                Exit Sub
            End If
            If Val(ConstraintsGridView.CurrentCell.EditedFormattedValue) <= 0 Then
                ConstraintsGridView.RefreshEdit()
                Exit Sub
            End If
        ElseIf column = eConstraintsGridViewColumns.TARGET_VALUE Then
            If Not IsNumeric(ConstraintsGridView.CurrentCell.EditedFormattedValue) Then
                ConstraintsGridView.RefreshEdit()
                Exit Sub
            End If
        End If

    End Sub

    'Handles updates to the various options in the constraints grid view each time
    '   "Type" or "Name" is changed.
    Private Sub ConstraintsGridView_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ConstraintsGridView.CellValueChanged

        ' Type edits rebuild the row's option lists, Name edits rebuild bridge locations, and
        ' Sense edits change the goal and limit counts. Other columns need no follow-up here.
        Dim column As eConstraintsGridViewColumns = e.ColumnIndex
        Dim row As Integer = e.RowIndex

        'On edit of the cell
        If column = eConstraintsGridViewColumns.TYPE Then
            UpdateConstraintsGridViewRow_Type(row)
        ElseIf column = eConstraintsGridViewColumns.NAME Then
            UpdateConstraintsGridViewRow_Name(row)
        ElseIf column = eConstraintsGridViewColumns.SENSE Then
            UpdateProblemType()
        End If
    End Sub

    'Partial function used by the previous function.
    Private Sub UpdateConstraintsGridViewRow_Type(ByVal selectedRowIndex As Integer)

        Dim j As Integer
        Dim combobox As DataGridViewComboBoxCell
        ' strings2 holds the Location options and strings the Component options built below.
        Dim strings, strings2, nameList As String()
        Dim ret As Integer
        Dim constraintType As String = CStr(ConstraintsGridView.Item(0, selectedRowIndex).Value)
        ' Starting from an empty array means a blank Type falls through every Case and gives an
        ' empty Name list instead of Nothing, so the AddRange below still has an array to add.
        ReDim nameList(-1)

        Select Case constraintType
            Case "Joint Displacement", "Joint Reaction"
                ret = _Plugin.sapModel.PointObj.GetNameList(j, nameList)
            Case "Frame Force"
                ret = _Plugin.sapModel.FrameObj.GetNameList(j, nameList)
            Case "Cable Tension"
                ret = _Plugin.sapModel.CableObj.GetNameList(j, nameList)
            Case "Tendon Tension"
                ret = _Plugin.sapModel.TendonObj.GetNameList(j, nameList)
            Case "Link Force", "Link Deformation"
                ret = _Plugin.sapModel.LinkObj.GetNameList(j, nameList)
            Case "Generalized Displacement"
                ret = _Plugin.sapModel.GDispl.GetNameList(j, nameList)
            Case "Bridge Force"
                ret = _Plugin.sapModel.BridgeObj.GetNameList(j, nameList)
        End Select

        ' The Name list is rebuilt for this row only. An existing name is kept only if it is still
        ' in the list; otherwise the first object name is chosen, so switching a row from joints
        ' to frames replaces the joint name.
        combobox = ConstraintsGridView.Item(1, selectedRowIndex)
        combobox.Items.Clear()
        combobox.Items.AddRange(nameList)
        If nameList.Length > 0 Then
            If ConstraintsGridView.Item(1, selectedRowIndex).Value Is Nothing Then
                ConstraintsGridView.Item(1, selectedRowIndex).Value = nameList(0)
            End If
            If Not nameList.Contains(CStr(ConstraintsGridView.Item(1, selectedRowIndex).Value)) Then
                ConstraintsGridView.Item(1, selectedRowIndex).Value = nameList(0)
            End If
        End If

        'Location column
        ConstraintsGridView.Item(2, selectedRowIndex).ReadOnly = False
        ReDim strings2(-1)
        Select Case constraintType
            ' Kinds without a location get an empty list and a read-only cell. The strip method
            ' also stores an empty Location for these kinds, whatever the cell holds.
            Case "Joint Displacement", "Joint Reaction", "Link Deformation", "Generalized Displacement"
                ReDim strings2(-1)
            Case "Frame Force", "Cable Tension", "Tendon Tension", "Link Force"
                ' Frame, cable, tendon and link rows always start at "EndI" after a type change.
                strings2 = {"EndI", "EndJ", "Max", "Min"}
            Case "Bridge Force"
                ' Bridge locations depend on the chosen bridge, so the name update builds them and
                ' the block below is skipped for bridge rows.
                UpdateConstraintsGridViewRow_Name(selectedRowIndex)
        End Select

        If constraintType <> "Bridge Force" Then
            combobox = ConstraintsGridView.Item(2, selectedRowIndex)
            combobox.Items.Clear()
            combobox.Items.AddRange(strings2)
            If strings2.Length > 0 Then
                ConstraintsGridView.Item(2, selectedRowIndex).Value = strings2(0)
            Else
                ConstraintsGridView.Item(2, selectedRowIndex).ReadOnly = True
            End If
        End If

        '---Columns["Component"]= index_3
        ConstraintsGridView.Item(3, selectedRowIndex).ReadOnly = False
        ReDim strings(-1)
        Select Case constraintType
            Case "Joint Displacement", "Link Deformation"
                strings = {"U1", "U2", "U3", "R1", "R2", "R3"}
            Case "Joint Reaction"
                strings = {"F1", "F2", "F3", "M1", "M2", "M3"}
            Case "Frame Force", "Link Force", "Bridge Force"
                strings = {"P", "V2", "V3", "T", "M2", "M3"}
            Case "Cable Tension", "Tendon Tension"
                strings = {"P"}
            Case "Generalized Displacement"
                ' Generalized displacement has no components, so its cell ends up read-only with
                ' no items.
                ReDim strings(-1)
        End Select

        combobox = ConstraintsGridView.Item(3, selectedRowIndex)
        combobox.Items.Clear()
        combobox.Items.AddRange(strings)
        If strings.Length > 0 Then
            ConstraintsGridView.Item(3, selectedRowIndex).Value = strings(0)
        Else
            ConstraintsGridView.Item(3, selectedRowIndex).ReadOnly = True
        End If

        ' Defaults fill only empty cells, so values typed earlier survive a type change. A new row
        ' starts as a goal with target 0, stage 1, benefit 1 and tolerance 0.000001.
        If ConstraintsGridView.Item(4, selectedRowIndex).Value Is Nothing Then
            ConstraintsGridView.Item(4, selectedRowIndex).Value = "="
        End If
        If ConstraintsGridView.Item(5, selectedRowIndex).Value Is Nothing Then
            ConstraintsGridView.Item(5, selectedRowIndex).Value = "0"
        End If
        If ConstraintsGridView.Item(6, selectedRowIndex).Value Is Nothing Then
            ConstraintsGridView.Item(6, selectedRowIndex).Value = "1"
        End If
        If ConstraintsGridView.Item(7, selectedRowIndex).Value Is Nothing Then
            ConstraintsGridView.Item(7, selectedRowIndex).Value = "1"
        End If
        If ConstraintsGridView.Item(8, selectedRowIndex).Value Is Nothing Then
            ConstraintsGridView.Item(8, selectedRowIndex).Value = "0.000001"
        End If

        UpdateProblemType()
    End Sub

    'Second partial function used by the parent function.
    Private Sub UpdateConstraintsGridViewRow_Name(ByVal selectedRowIndex As Integer)
        'This is specifically to handle the bridge force cases
        '   and fill the location drop down with the bridge section cuts.
        If CStr(ConstraintsGridView.Item(0, selectedRowIndex).Value) = "Bridge Force" Then
            Dim BridgeName As String = (CStr(ConstraintsGridView.Item(1, selectedRowIndex).Value))
            Dim count As Integer
            ' The section-cut count comes back through count. With zero cuts, the Location cell is
            ' left as it was.
            _Plugin.sapModel.BridgeAdvancedSuper.CountSuperCut(BridgeName, count)
            Dim strings() As String
            If count > 0 Then
                'Set up the necessary vars the API call asks for.
                Dim arrayList As New ArrayList
                Dim i As Integer
                Dim ret As Integer
                Dim ofst As Double
                Dim asBefore As Integer
                Dim percentOfLength As Double
                Dim LenBefore As Double
                Dim stationAlongSpan As Double
                Dim Offset As Double
                Dim NA As Double
                For i = 0 To count - 1
                    ret = _Plugin.sapModel.BridgeAdvancedSuper.GetSuperCutLocation(BridgeName, i, asBefore, percentOfLength, LenBefore, NA, stationAlongSpan, Offset, ofst)
                    ' Each label is the percent-of-length value with three decimals and a leading
                    ' digit, followed by Before when asBefore is 1 and After otherwise. For
                    ' example, 0.5 with asBefore 1 gives "0.500 Before".
                    Dim str As String = FormatNumber(percentOfLength, 3, TriState.True)
                    If asBefore = 1 Then
                        str = str & " Before"
                    Else
                        str = str & " After"
                    End If
                    arrayList.Add(str)
                Next i
                ' The labels keep the API's cut order, so a label's position equals the cut index
                ' i that produced it. FillConstraintGrid and StripFromFormConstraints rely on
                ' this.
                strings = CType(arrayList.ToArray(GetType(String)), String())
                ConstraintsGridView.Item(2, selectedRowIndex).ReadOnly = False
                Dim combobox As DataGridViewComboBoxCell = ConstraintsGridView.Item(2, selectedRowIndex)
                combobox.Items.Clear()
                combobox.Items.AddRange(strings)
                If strings.Length > 0 Then
                    ' The first cut is selected on every rebuild, so FillConstraintGrid writes the
                    ' stored location after calling this method.
                    ConstraintsGridView.Item(2, selectedRowIndex).Value = strings(0)
                Else
                    ConstraintsGridView.Item(2, selectedRowIndex).ReadOnly = True
                End If
            End If
        End If
        UpdateProblemType()
    End Sub

    'Unfortunately, I cannot figure out how to prevent these things from happening
    Private Sub ConstraintsGridView_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles ConstraintsGridView.DataError
        'There are a bunch of silly errors here about adding values
        '   not in the Items list... However it Does work and I just can't 
        '   find any way to disable the stupid things.

    End Sub

    ''' <summary>
    ''' Any change to the name, including those made by InitializeTextBoxes and FillOtherData, makes
    ''' the next Run ask for a file through the save dialog.
    ''' </summary>
    Private Sub LoadOptimizationDataNameTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LoadOptimizationDataNameTextBox.TextChanged
        _isFileNamed = False
    End Sub
#End Region

#Region "Form button and control methods"

    'Handles hiding and showing the fixed load assignment rows in the load assignment grid
    Private Sub HideFixedButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HideFixedButton.Click
        ' Showing fixed rows makes them visible again, except staged rows with operation types
        ' other than 3 and 4, which stay hidden as in FillLoadAssignmentGrid. This button never
        ' hides a row whose Variable is "Variable". Hidden rows still count in UpdateProblemType
        ' and are still saved.
        If _fixedLoadAssignsHidden Then
            For i As Integer = 0 To LoadAssignmentsGridView.RowCount - 1 Step 1
                ' Compares against the exact text "Fixed" from the Variable column's data source.
                If CStr(LoadAssignmentsGridView.Rows(i).Cells(7).Value) = "Fixed" Then
                    LoadAssignmentsGridView.Rows(i).Visible = True
                    If _currentLOD.BaseLoadCaseType = "Staged Construction" And CInt(LoadAssignmentsGridView.Rows(i).Cells(1).Value) <> 3 And CInt(LoadAssignmentsGridView.Rows(i).Cells(1).Value) <> 4 Then
                        LoadAssignmentsGridView.Rows(i).ReadOnly = True
                        LoadAssignmentsGridView.Rows(i).Visible = False
                    End If
                End If
            Next i
            HideFixedButton.Text = "Hide Fixed"
            _fixedLoadAssignsHidden = False
        Else
            For i As Integer = 0 To LoadAssignmentsGridView.RowCount - 1 Step 1
                If CStr(LoadAssignmentsGridView.Rows(i).Cells(7).Value) = "Fixed" Then
                    LoadAssignmentsGridView.Rows(i).Visible = False
                    If _currentLOD.BaseLoadCaseType = "Staged Construction" And CInt(LoadAssignmentsGridView.Rows(i).Cells(1).Value) <> 3 And CInt(LoadAssignmentsGridView.Rows(i).Cells(1).Value) <> 4 Then
                        LoadAssignmentsGridView.Rows(i).ReadOnly = True
                        LoadAssignmentsGridView.Rows(i).Visible = False
                    End If
                End If
            Next i
            HideFixedButton.Text = "Show Fixed"
            _fixedLoadAssignsHidden = True
        End If
    End Sub

    'Handles deleting a constraint row with the "delete row" button
    Private Sub DeleteConstraintRowButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteConstraintRowButton.Click

        ' Removing the grid's uncommitted new row raises InvalidOperationException, which is
        ' ignored here.
        Try
            ConstraintsGridView.Rows.RemoveAt(ConstraintsGridView.CurrentCellAddress.Y)
        Catch exR As System.InvalidOperationException
            'Shouldn't happen, but if it does we'll just let it slide.
        End Try
        UpdateProblemType()
    End Sub

    'Keeps the problem type up to date when constraint rows are removed
    Private Sub ConstraintsGridView_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles ConstraintsGridView.RowsRemoved
        ' Fires for removals by the button or keyboard, and also for Rows.Clear and RemoveAt in
        ' FillConstraintGrid, so the counts follow every removal.
        UpdateProblemType()
    End Sub

    'Code invoked when the user clicks "Save and Run"
    Private Sub RunButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RunButton.Click
        ' Run always strips the grids into _currentLOD and saves before analysing. If the quiet
        ' save fails, the flag is cleared so the next Run shows the dialog. The analysis starts
        ' only after a successful save.
        If _isFileNamed Then
            StripFromFormAndFillCurrentLOD()
            If SaveOutputFileNoDialog() Then
                RunSapProcesses()
            Else
                _isFileNamed = False
            End If
        Else
            StripFromFormAndFillCurrentLOD()
            If SaveOutputFile() Then
                _isFileNamed = True
                RunSapProcesses()
            End If
        End If
    End Sub

    'Code invoked when the user clicks "Save"
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        ' Save always shows the dialog, even when the data is already named, so it also serves to
        ' save under a new name.
        StripFromFormAndFillCurrentLOD()
        If SaveOutputFile() Then
            _isFileNamed = True
        End If
    End Sub

    'Code invoked when the user clicks "Open"
    Private Sub LoadButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenButton.Click
        ' Only a file that passes the header and model checks replaces the form's data.
        LoadOutputFile()
    End Sub

    'Code invoked when the user clicks "Resources"
    Private Sub ResourcesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResourcesButton.Click
        Dim frm As ResourcesForm
        ' Opens a new, non-modal window on each click.
        frm = New ResourcesForm
        frm.Show()
    End Sub
#End Region

#Region "Other important, miscellaneous methods"

    'Handles problem-type (staged, etc.) specific column visibilities and 
    '   load assignment grid modifications.
    Private Sub UpdateColumnVisibility()
        ' Indices 0 and 1 hide the staged-only columns, and only index 2 shows them. Hidden
        ' columns still hold values and are still saved.
        If LoadCaseTypeComboBox.SelectedIndex = 0 Then
            LoadAssignmentsGridView.Columns("Stage").Visible = False
            LoadAssignmentsGridView.Columns("OperationType").Visible = False
            LoadAssignmentsGridView.Columns("ObjectType").Visible = False
            LoadAssignmentsGridView.Columns("ObjectName").Visible = False
            ConstraintsGridView.Columns("Stage").Visible = False
        ElseIf LoadCaseTypeComboBox.SelectedIndex = 1 Then
            LoadAssignmentsGridView.Columns("Stage").Visible = False
            LoadAssignmentsGridView.Columns("OperationType").Visible = False
            LoadAssignmentsGridView.Columns("ObjectType").Visible = False
            LoadAssignmentsGridView.Columns("ObjectName").Visible = False
            ConstraintsGridView.Columns("Stage").Visible = False
        ElseIf LoadCaseTypeComboBox.SelectedIndex = 2 Then
            LoadAssignmentsGridView.Columns("Stage").Visible = True
            LoadAssignmentsGridView.Columns("OperationType").Visible = True
            LoadAssignmentsGridView.Columns("ObjectType").Visible = True
            LoadAssignmentsGridView.Columns("ObjectName").Visible = True
            ConstraintsGridView.Columns("Stage").Visible = True
        End If
    End Sub

    'Updates the problem-type displayed and alters the "Run" button accordingly.
    Private Sub UpdateProblemType()
        ' Counts start at zero on each call and come only from the grids, not from _currentLOD.
        _numVariables = 0
        _numGoals = 0
        _numLimits = 0
        'Count and update number of variables
        For i As Integer = 0 To LoadAssignmentsGridView.RowCount - 1 Step 1
            ' Hidden and read-only rows count too; only the exact text "Variable" counts.
            If CStr(LoadAssignmentsGridView.Rows(i).Cells(7).Value) = "Variable" Then
                _numVariables += 1
            End If
        Next i
        'Count number of goals and limits
        For i As Integer = 0 To ConstraintsGridView.RowCount - 1 Step 1
            ' A constraint counts only when both Type and Name are filled, and VB compares Nothing
            ' equal to "", so a cell never set counts as empty. A Sense of "=" makes a goal; every
            ' other value, including an empty Sense, makes a limit.
            If (CStr(ConstraintsGridView.Rows(i).Cells(0).Value) <> "") And (CStr(ConstraintsGridView.Rows(i).Cells(1).Value) <> "") Then
                If CStr(ConstraintsGridView.Rows(i).Cells(4).Value) = "=" Then
                    _numGoals += 1
                Else
                    _numLimits += 1
                End If
            End If
        Next

        LoadAssignmentsGroupBox.Text = "Load Assignments   (Number of Variables: " & _numVariables & ")"
        ConstraintsGroupBox.Text = "Goals and Limits   (" & "Number of Goals: " & _numGoals & ",  " & "Number of Limits: " & _numLimits & ")"


        ' For example, 3 variables and 2 goals is optimization, 2 and 2 is determinate, and 1 and
        ' 2 is best fit. Limits do not affect which kind is chosen, only the label text.
        If _numVariables > _numGoals Then
            _problemType = eProblemTypes.OPTIMIZATION
            CurrProbField.Text = "Optimization (Minimum Cost)"
            LimitsUsedLabel.Text = "Limits and Goals will be utilized"
        ElseIf _numVariables = _numGoals Then
            _problemType = eProblemTypes.DETERMINATE
            CurrProbField.Text = "Determinate"
            LimitsUsedLabel.Text = "Only Goals will be utilized"
        Else
            _problemType = eProblemTypes.BEST_FIT
            CurrProbField.Text = "Best Fit (Maximum Benefit)"
            LimitsUsedLabel.Text = "Only Goals will be utilized"
        End If

        ' Run needs at least one variable and at least one goal or limit; otherwise the label
        ' reads "Undefined". For example, 2 variables and no constraints sets OPTIMIZATION but
        ' disables Run.
        If (_numGoals + _numLimits > 0) And _numVariables > 0 Then
            RunButton.Enabled = True
            Exit Sub
        Else
            RunButton.Enabled = False
            CurrProbField.Text = "Undefined"
            LimitsUsedLabel.Text = ""
            Exit Sub
        End If
    End Sub

    'It's like the label implies. Saves the _currentLOD w/o asking directory
    '   or filename for the file.
    Private Function SaveOutputFileNoDialog() As Boolean
        ' Saves to the folder and name recorded by the last dialog save, and FileMode.Create
        ' replaces any existing file. Any exception is shown as a message, and the function
        ' returns False.
        SaveOutputFileNoDialog = False
        Try
            ' The extension is added here because OutputFileName is stored without it, and
            ' Util.sep joins folder and name.
            Dim filename As String = _currentLOD.OutputPath & Util.sep & _currentLOD.OutputFileName & ".LoadOptData"
            Dim fs As System.IO.FileStream = New System.IO.FileStream(filename, System.IO.FileMode.Create)

            'Write data to the file
            Dim ser As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            _ProgramFileVersion = _currentLOD.VersionID

            ' The write order is name, version, file version, then the data object. LoadOutputFile
            ' reads in exactly this order, so both must change together.
            ser.Serialize(fs, _ProgramName)
            ser.Serialize(fs, _ProgramVersion)
            ser.Serialize(fs, _ProgramFileVersion)
            ser.Serialize(fs, _currentLOD)

            fs.Close()

            SaveOutputFileNoDialog = True
        Catch ex As Exception
            Dim msg As String = String.Format("An error occurred while saving the data file.{0}", Environment.NewLine)
            msg = msg & "Error Message: " & ex.Message
            MsgBox(msg)
        End Try
    End Function

    'Saves the current LOD. If the current LOD has not been saved, prompts the
    '   user for the file name and location.
    Private Function SaveOutputFile() As Boolean
        SaveOutputFile = False
        Try
            'Set the save file dialog stuff
            Dim SFDiag As New SaveFileDialog
            SFDiag.Filter = "Load Optimization Data Files|*.LoadOptData"

            'This next stuff allows me to pre-fill the file name to be
            '   "[model name]_[data file name].LoadOptData"
            Dim ModelPath As String = _Plugin.sapModel.GetModelFilename(True)
            Dim PyhsicalModelNameOnly As String = IO.Path.GetFileNameWithoutExtension(ModelPath)
            _currentLOD.PhysicalModelNameOnly = PyhsicalModelNameOnly
            ' An unsaved model reports "(Untitled)". Saving it as "UntitledModel" gives it a file
            ' path, which GetModelFilepath then supplies as the starting folder.
            If _currentLOD.PhysicalModelNameOnly = "(Untitled)" Then
                _currentLOD.PhysicalModelNameOnly = "UntitledModel"
                _Plugin.sapModel.File.Save(_currentLOD.PhysicalModelNameOnly)
            End If

            _currentLOD.OutputPath = _Plugin.sapModel.GetModelFilepath()
            SFDiag.InitialDirectory = _currentLOD.OutputPath
            SFDiag.FileName = _currentLOD.PhysicalModelNameOnly & "_" & _currentLOD.Name

            'Set file save output path, name, and write data
            If SFDiag.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' The chosen file name is split into folder and bare name, so later quiet saves
                ' can rebuild the full path with the extension.
                Dim filename As String = System.IO.Path.GetFileNameWithoutExtension(SFDiag.FileName)
                _currentLOD.OutputFileName = filename
                _currentLOD.OutputPath = System.IO.Path.GetDirectoryName(SFDiag.FileName)
                ' OpenFile opens the file the user chose. The header and object follow the same
                ' order as the quiet save.
                Dim fs As System.IO.FileStream = SFDiag.OpenFile()

                'Write data to the file
                Dim ser As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                _ProgramFileVersion = _currentLOD.VersionID

                ser.Serialize(fs, _ProgramName)
                ser.Serialize(fs, _ProgramVersion)
                ser.Serialize(fs, _ProgramFileVersion)
                ser.Serialize(fs, _currentLOD)

                fs.Close()

                ' Left False when the dialog is cancelled, so callers neither mark the data as
                ' named nor run.
                SaveOutputFile = True
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("An error occurred while saving the data file.{0}", Environment.NewLine)
            msg = msg & "Error Message: " & ex.Message
            MsgBox(msg)
        End Try
    End Function

    'Loads an LOD from specified file
    Private Sub LoadOutputFile()
        Try
            'Set the open file dialog stuff
            Dim OFDiag As New OpenFileDialog
            OFDiag.Filter = "Load Optimization Data Files|*.LoadOptData"

            'Open the chosen file and read data
            If OFDiag.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim filename As String = OFDiag.FileName
                Dim fs As System.IO.FileStream = New System.IO.FileStream(filename, System.IO.FileMode.Open)

                'Read data from the file. Only this program's own data classes are made from it.
                Dim ser As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' The binder limits which types the formatter may create while reading the data
                ' object.
                ser.Binder = New DataFileBinder
                Dim myStr As String

                'Read Program Name, matches up with "CytaBex"
                myStr = CStr(ser.Deserialize(fs))
                ' The header entries are checked in turn, and a mismatch exits before the data
                ' object is read. Trim lets surrounding spaces pass.
                If Trim(myStr) <> _ProgramName Then
                    MsgBox("Not a valid CytaBex data file.")
                    Exit Sub
                End If

                'Read Program Version, matches up with "1.0.0"
                myStr = CStr(ser.Deserialize(fs))
                If Trim(myStr) <> _ProgramVersion Then
                    MsgBox("Not a valid CytaBex data file.")
                    Exit Sub
                End If

                'Read Program fileVersion, matches up with "1"
                myStr = CStr(ser.Deserialize(fs))
                ' The file version is compared as a number, so "1" and "1.0" both pass. Text that
                ' is not numeric throws, and the outer catch reports it as a load error.
                If CDbl(myStr) <> 1 Then
                    MsgBox("Not a valid CytaBex data file.")
                    Exit Sub
                End If

                'Read the actual LOD
                Dim tmpLOD As LoadOptimizationDataBase = CType(ser.Deserialize(fs), LoadOptimizationDataBase)

                'That's enough data... close up.
                fs.Close()

                'At this point, we need to check that the load optimization data
                'is compatible with the model. If not, we need to return an
                '"Invalid File" warning and go no further. If it is valid, it 
                'will be stored as the _currentLOD
                If CheckIfLoadedFileValid(tmpLOD) Then
                    'The loaded data is valid, store as current
                    _currentLOD = tmpLOD
                    ' The flag keeps the combo box handlers from replacing the loaded object or
                    ' reloading its load assignments while the form is filled. _isFileNamed is set
                    ' only after the fill, because setting the name text clears it.
                    _loadingDataFile = True
                    FillFormWithData()
                    _loadingDataFile = False
                    _isFileNamed = True
                Else
                    ' The form keeps its previous data when the file does not fit the model.
                    MsgBox("This data file is not compatible with the current model and could not be opened.")
                End If

            End If

        Catch ex As Exception
            Dim msg As String = String.Format("An error occurred while loading the data file.{0}", Environment.NewLine)
            msg = msg & "Error Message: " & ex.Message
            MsgBox(msg)
        End Try
    End Sub

    'Checks across the board that a loaded file will match the currently opened model.
    Private Function CheckIfLoadedFileValid(ByRef lod As LoadOptimizationDataBase) As Boolean
        ' The checks run in order and stop at the first failure: the base load case, then the load
        ' assignments, then the constraints, each against the open model.
        If Not CheckIfLoadCaseExists(lod) Then
            Return False
        End If
        If Not lod.CheckLoadAssignsValidity(_Plugin) Then
            Return False
        End If
        If Not lod.CheckConstraintsValidity(_Plugin) Then
            Return False
        End If
        Return True
    End Function

    'Checks that the curently selected load case exists within the open Sap model
    Private Function CheckIfLoadCaseExists(ByRef lod As LoadOptimizationDataBase) As Boolean
        ' The case list comes from the loaded object's own type, so a staged file opens only if
        ' the model has a staged case with the same name.
        If lod.RetrieveLoadCases(_Plugin).Contains(lod.BaseLoadCaseName) Then
            Return True
        Else
            Return False
        End If
    End Function

    'Grabs data from the table into the variables
    Private Sub StripFromFormAndFillCurrentLOD()
        ' Each part clears or overwrites its share of _currentLOD. The base load case type and
        ' name are not touched here.
        StripFromFormLoadAssignments()
        StripFromFormConstraints()
        StripFromFormOtherData()
    End Sub

    'Partial function... called by the prior.
    Private Sub StripFromFormLoadAssignments()
        ' Every grid row is written back, including hidden and read-only ones. An empty numeric
        ' cell becomes 0 through CInt or CDbl.
        _currentLOD.LoadAssignments.Clear()
        For i As Integer = 0 To LoadAssignmentsGridView.RowCount - 1 Step 1
            Dim la As New LoadAssignment

            With la
                .Stage = CInt(LoadAssignmentsGridView.Rows(i).Cells(0).Value)
                .OperationType = CInt(LoadAssignmentsGridView.Rows(i).Cells(1).Value)
                .ObjectType = CStr(LoadAssignmentsGridView.Rows(i).Cells(2).Value)
                .ObjectName = CStr(LoadAssignmentsGridView.Rows(i).Cells(3).Value)
                .LoadType = CStr(LoadAssignmentsGridView.Rows(i).Cells(4).Value)
                .LoadName = CStr(LoadAssignmentsGridView.Rows(i).Cells(5).Value)
                .ScaleFactor = CDbl(LoadAssignmentsGridView.Rows(i).Cells(6).Value)
                .Variable = CStr(LoadAssignmentsGridView.Rows(i).Cells(7).Value)
                .Sign = CStr(LoadAssignmentsGridView.Rows(i).Cells(8).Value)
                .Cost = CDbl(LoadAssignmentsGridView.Rows(i).Cells(9).Value)
                .PerturbationFactor = CDbl(LoadAssignmentsGridView.Rows(i).Cells(10).Value)
            End With

            _currentLOD.LoadAssignments.Add(la)
        Next
    End Sub

    'Partial function... called by the prior.
    Private Sub StripFromFormConstraints()

        Dim cd As ConstraintDefinitionBase

        _currentLOD.ConstraintDefinitions.Clear()
        ' Rows without a Type or Name are skipped, so the blank new row and half-filled rows are
        ' not saved.
        For i As Integer = 0 To ConstraintsGridView.RowCount - 1 Step 1
            If (CStr(ConstraintsGridView.Rows(i).Cells(0).Value) <> "") And (CStr(ConstraintsGridView.Rows(i).Cells(1).Value) <> "") Then
                ' Type strings must match the Type column's items exactly; each one picks the
                ' matching constraint definition class.
                Select Case CStr(ConstraintsGridView.Rows(i).Cells(0).Value)
                    Case "Joint Displacement"
                        cd = New ConstraintDefTypeJointDisplacement
                    Case "Joint Reaction"
                        cd = New ConstraintDefTypeJointReaction
                    Case "Frame Force"
                        cd = New ConstraintDefTypeFrameForce
                    Case "Cable Tension"
                        cd = New ConstraintDefTypeCableTension
                    Case "Tendon Tension"
                        cd = New ConstraintDefTypeTendonTension
                    Case "Link Force"
                        cd = New ConstraintDefTypeLinkForce
                    Case "Link Deformation"
                        cd = New ConstraintDefTypeLinkDeformation
                    Case "Generalized Displacement"
                        cd = New ConstraintDefTypeGeneralizedDisplacement
                    Case "Bridge Force"
                        cd = New ConstraintDefTypeBridgeForce
                End Select

                'These first two are special... The others are list options.
                cd.Name = CStr(ConstraintsGridView.Rows(i).Cells(1).Value)
                ' Location is blanked for kinds that have none, even if the cell holds text.
                If (CStr(ConstraintsGridView.Rows(i).Cells(2).Value) = "") Or (cd.Type = "Joint Displacement") Or (cd.Type = "Joint Reaction") Or (cd.Type = "Link Deformation") Or (cd.Type = "Generalized Displacement") Then
                    cd.Location = ""
                Else
                    cd.Location = CStr(ConstraintsGridView.Rows(i).Cells(2).Value)
                End If
                'Convert the bridge location back to a normalized value
                If cd.Type = "Bridge Force" Then
                    ' The bridge label is turned back into its list position, the reverse of
                    ' FillConstraintGrid; the second label is saved as "1". A label not in the
                    ' list leaves retVal at 0, so it is saved as "0".
                    Dim boolVal As String = cd.Location
                    Dim combobox As DataGridViewComboBoxCell = ConstraintsGridView.Item(2, i)
                    Dim retVal As Integer
                    If combobox.Items.Contains(boolVal) Then retVal = combobox.Items.IndexOf(boolVal)
                    cd.Location = CStr(retVal)
                End If
                ' Generalized displacement always stores an empty Component.
                If (CStr(ConstraintsGridView.Rows(i).Cells(3).Value) = "") Or (cd.Type = "Generalized Displacement") Then
                    cd.Component = ""
                Else
                    cd.Component = CStr(ConstraintsGridView.Rows(i).Cells(3).Value)
                End If

                ' The numeric fields go through CDbl and CInt, so a blank cell becomes 0.
                cd.Sense = CStr(ConstraintsGridView.Rows(i).Cells(4).Value)
                cd.TargetValue = CDbl(ConstraintsGridView.Rows(i).Cells(5).Value)
                cd.Stage = CInt(ConstraintsGridView.Rows(i).Cells(6).Value)
                cd.Benefit = CDbl(ConstraintsGridView.Rows(i).Cells(7).Value)
                cd.AbsoluteTolerance = CDbl(ConstraintsGridView.Rows(i).Cells(8).Value)

                _currentLOD.ConstraintDefinitions.Add(cd)
            End If
        Next
    End Sub

    'Partial function... called by StripFromFormAndFillCurrentLOD.
    'Also takes the data from the controls.
    Private Sub StripFromFormOtherData()
        _currentLOD.Name = LoadOptimizationDataNameTextBox.Text
        _currentLOD.ObjectiveFunctionType = CStr(Me.ObjectiveFunctionTypeComboBox.SelectedItem)
        ' Linear static always stores an acceleration factor of 1.0, a tolerance of 0.001 and 1
        ' iteration, whatever the text boxes show.
        If _currentLOD.BaseLoadCaseType = "Linear Static" Then
            _currentLOD.ACCELERATION_FACTOR = 1.0
            _currentLOD.CONVERGENCE_TOLERANCE = 0.001
            _currentLOD.MAXIMUM_ITERATIONS = 1
        Else
            ' Other types parse the boxes. Text that CDbl or CInt cannot convert raises
            ' InvalidCastException, and that field's default is used instead, so a tolerance of
            ' "abc" becomes 0.001.
            Try
                _currentLOD.ACCELERATION_FACTOR = CDbl(AccelerationFactorTextBox.Text)
            Catch ex As InvalidCastException
                _currentLOD.ACCELERATION_FACTOR = 1.0
            End Try

            Try
                _currentLOD.CONVERGENCE_TOLERANCE = CDbl(ConvergenceToleranceTextBox.Text)
            Catch ex As InvalidCastException
                _currentLOD.CONVERGENCE_TOLERANCE = 0.001
            End Try

            Try
                _currentLOD.MAXIMUM_ITERATIONS = CInt(MaximumIterationsTextBox.Text)
            Catch ex As InvalidCastException
                _currentLOD.MAXIMUM_ITERATIONS = 1
            End Try
        End If
        'leaving the base load case type alone and base load case name alone (these are fixed parameters)
    End Sub

    ''' <summary>
    ''' Binds the types named in a data file to the classes of this assembly. Any other type is
    ''' refused before an object of it is made.
    ''' </summary>
    Private Class DataFileBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' The type is looked up by full name only in the assembly that defines
        ''' LoadOptimizationDataBase, and the assembly named in the file must have the same simple
        ''' name; version and culture are not compared. A name not found there, or one from another
        ''' assembly, raises SerializationException, which LoadOutputFile's catch shows as a load
        ''' error.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim own As System.Reflection.Assembly = GetType(LoadOptimizationDataBase).Assembly
            Dim t As Type = own.GetType(typeName)
            If t Is Nothing OrElse New System.Reflection.AssemblyName(assemblyName).Name <> own.GetName().Name Then
                Throw New System.Runtime.Serialization.SerializationException(typeName & " is not a type of a CytaBex data file.")
            End If
            Return t
        End Function
    End Class

    'Runs the currently built LOD.
    Private Sub RunSapProcesses()
        Try
            ' The unit label passed on is the units box's display text, for example "kN, m, C".
            _sapProcesses = New SapProcesses(_Plugin, _currentLOD, _ProgramName, _ProgramVersion, _ProgramFileVersion, UnitsComboBox.Text)
            ' Execute runs with the object just saved. Any exception is shown as a message, and
            ' the method returns without taking focus back.
            _sapProcesses.Execute()
        Catch ex As Exception
            Dim msg As String = String.Format("An error occurred while performing the analysis.{0}", Environment.NewLine)
            msg = msg & "Error Message: " & ex.Message
            MsgBox(msg)
            Exit Sub
        End Try
        ' Focus returns to this form after a successful run.
        Focus()
    End Sub
#End Region

End Class
