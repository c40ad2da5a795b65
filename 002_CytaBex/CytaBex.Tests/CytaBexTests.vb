Imports System.Reflection
Imports SAP2000v16
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The jobs of CytaBex, run as the host runs them: the plug-in's Main opens the form on a copy of
''' the host stand-in's CytaBex model, and the form is driven through its controls. The modal boxes
''' the form opens are answered by a timer: a file dialog gets the path in Answer, a message box is
''' recorded in Messages and closed.
''' </summary>
Public Class CytaBexTests
    Implements IDisposable

    ''' <summary>
    ''' Instance plus NonPublic lets GetField reach the private instance fields that BoxTimer_Tick
    ''' reads from the dialog forms; without Instance, GetField finds none of them.
    ''' </summary>
    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
    ' Kept after the run: Mono's file dialogs reopen the last folder used, and fail if it is gone.
    Private ReadOnly Dir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "work")
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so every test gets its own model and,
    ''' through the constructor, its own fresh copy of the model file.
    ''' </summary>
    Private ReadOnly Model As cSapModel = New SapObject().SapModel
    Private ReadOnly Host As New cSapPlugin
    Private ReadOnly Messages As New List(Of String)
    Private Answer As String
    ''' <summary>
    ''' A forms timer ticks on the UI thread's message loop, which a modal dialog keeps pumping, so
    ''' ticks still arrive while a file dialog or message box blocks the test.
    ''' </summary>
    Private WithEvents BoxTimer As New Timer With {.Interval = 50}
    Private Form As LoadOptimizationDataForm

    Public Sub New()
        ' Clearing first matters because File.Copy below throws when the target exists, and files
        ' saved by earlier tests would otherwise still be found.
        If Directory.Exists(Dir) Then Directory.Delete(Dir, True)
        Directory.CreateDirectory(Dir)
        File.Copy("CytaBexModel.sdb", Path.Combine(Dir, "CytaBexModel.sdb"))
        Model.File.OpenFile(Path.Combine(Dir, "CytaBexModel.sdb"))
        BoxTimer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The timer stops first so a late tick cannot close forms during teardown; closing the
        ' form lets the next test's Start find exactly one form, as Single requires.
        BoxTimer.Stop()
        If Form IsNot Nothing Then Form.Close()
    End Sub

    Private Sub BoxTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles BoxTimer.Tick
        ' ToArray takes a snapshot, since closing a form inside the loop changes
        ' Application.OpenForms and would break a live enumeration.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Any).GetValue(f)))
                f.Close()
            ElseIf TypeOf f.GetType().GetField("owner", Any)?.GetValue(f) Is FileDialog Then
                Dim dialog As Object = f.GetType().GetField("owner", Any).GetValue(f)
                ' Typing the name and clicking the open or save button is what a user does, so the
                ' dialog returns accepted with Answer as its file name.
                CType(GetType(FileDialog).GetField("fileNameComboBox", Any).GetValue(dialog), ComboBox).Text = Answer
                CType(GetType(FileDialog).GetField("openSaveButton", Any).GetValue(dialog), Button).PerformClick()
            End If
        Next
    End Sub

    Private Sub Start()
        Dim plugin As New CytaBex.cPlugin
        ' Main must leave the form open when it returns; Single throws if there is none or more
        ' than one.
        plugin.Main(Model, Host)
        Form = Application.OpenForms.OfType(Of LoadOptimizationDataForm)().Single()
    End Sub

    Private Function Ctl(Of T As Control)(ByVal name As String) As T
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Picks the case type and the case, and makes only the named loads Variable.</summary>
    Private Sub ChooseCase(ByVal typeIndex As Integer, ByVal caseName As String, ByVal ParamArray variables() As String)
        ' Selecting the type refills the case list, so the type is set before the case, and
        ' picking the case fills the grid the loop then edits.
        Ctl(Of ComboBox)("LoadCaseTypeComboBox").SelectedIndex = typeIndex
        Ctl(Of ComboBox)("LoadCaseComboBox").SelectedItem = caseName
        For Each row As DataGridViewRow In Ctl(Of DataGridView)("LoadAssignmentsGridView").Rows
            ' Column 5 holds the load name and column 7 its choice: ChooseCase(0, "ULS1", "LIVE")
            ' makes LIVE Variable and every other affected row Fixed.
            If CInt(row.Cells(1).Value) = -1 Or row.Visible Then row.Cells(7).Value = If(variables.Contains(CStr(row.Cells(5).Value)), "Variable", "Fixed")
        Next
    End Sub

    ''' <summary>Adds a goal or limit row as the user does: the current cell moves to each cell before it changes.</summary>
    Private Sub AddGoal(ByVal type As String, ByVal name As String, ByVal sense As String, ByVal target As Double, Optional ByVal component As String = Nothing)
        Dim grid As DataGridView = Ctl(Of DataGridView)("ConstraintsGridView")
        Dim r As Integer = grid.Rows.Add()
        ' Column 2 is left out here and Nothing entries are skipped, so the form fills those cells
        ' itself, as the "P" read back in column 3 of the round-trip test shows.
        Dim values() As Object = {type, name, Nothing, component, sense, target}
        For c As Integer = 0 To values.Length - 1
            If values(c) Is Nothing Then Continue For
            grid.CurrentCell = grid(c, r)
            grid(c, r).Value = values(c)
        Next
    End Sub

    Private Sub Click(ByVal button As String, Optional ByVal fileName As String = Nothing)
        ' Answer is set before the click so the timer finds it when the dialog opens; without a
        ' file name it keeps its last value.
        If fileName IsNot Nothing Then Answer = Path.Combine(Dir, fileName)
        Ctl(Of Button)(button).PerformClick()
    End Sub

    ''' <summary>U3 of point 3 in a case, as the host stand-in computes it.</summary>
    Private Function U3(ByVal caseName As String) As Double
        Model.Analyze.SetRunCaseFlag("", True, True)
        Model.Analyze.RunAnalysis()
        ' Deselecting everything first leaves only this case in the output, so u(0) is this case's
        ' row for point 3.
        Model.Results.Setup.DeselectAllCasesAndCombosForOutput()
        Model.Results.Setup.SetCaseSelectedForOutput(caseName)
        Dim n As Integer, s() As String = Nothing, d() As Double = Nothing, u(), r() As Double
        Model.Results.JointDispl("3", eItemTypeElm.ObjectElm, n, s, s, s, s, d, d, d, u, r, r, r)
        Return u(0)
    End Function

    Private Function Factors(ByVal caseName As String) As Double()
        Dim n As Integer, types(), names() As String, sf() As Double
        Model.LoadCases.StaticLinear.GetLoads(caseName, n, types, names, sf)
        Return sf
    End Function

    <Fact>
    Public Sub MainWithoutModelFinishesAtOnce()
        ' Without a model, Main finishes at once with the code checked below and opens no form.
        Call New CytaBex.cPlugin().Main(Nothing, Host)
        Assert.Equal(230893416, Host.FinishCode)
    End Sub

    <Fact>
    Public Sub StartFillsTypesAndCasesFromModel()
        Start()
        Dim types = CType(Ctl(Of DataGridView)("ConstraintsGridView").Columns("Type"), DataGridViewComboBoxColumn).Items
        Assert.Equal(9, types.Count)
        Assert.Equal("Staged Construction", Ctl(Of ComboBox)("LoadCaseTypeComboBox").Text)
        Assert.Equal({"SC1"}, Ctl(Of ComboBox)("LoadCaseComboBox").Items.Cast(Of String)())
        Assert.Equal(3, Ctl(Of DataGridView)("LoadAssignmentsGridView").Rows.Cast(Of DataGridViewRow)().Count(Function(r) r.Visible))
        Assert.Equal("kN, m, C", Ctl(Of ComboBox)("UnitsComboBox").Text)
        Ctl(Of ComboBox)("LoadCaseTypeComboBox").SelectedIndex = 0
        Assert.Equal({"DEAD", "LIVE", "WIND", "ULS1"}, Ctl(Of ComboBox)("LoadCaseComboBox").Items.Cast(Of String)())
        Form.Close()
        ' Closing the form is what reports the finish to the host, here with code 0.
        Assert.True(Host.Finished)
        Assert.Equal(0, Host.FinishCode)
    End Sub

    <Fact>
    Public Sub SaveThenOpenRestoresTheDataSet()
        Start()
        ChooseCase(0, "ULS1", "LIVE")
        Ctl(Of TextBox)("LoadOptimizationDataNameTextBox").Text = "RT"
        AddGoal("Bridge Force", "BR1", "<=", 5)
        Ctl(Of DataGridView)("ConstraintsGridView")(2, 0).Value = "50.000 Before"
        Click("SaveButton", "rt.LoadOptData")
        ' The name and the row are changed before opening, so only a real restore from the file
        ' can make the asserts pass.
        Ctl(Of TextBox)("LoadOptimizationDataNameTextBox").Text = "Other"
        Ctl(Of DataGridView)("ConstraintsGridView").Rows.RemoveAt(0)
        Click("OpenButton", "rt.LoadOptData")
        Dim grid As DataGridView = Ctl(Of DataGridView)("ConstraintsGridView")
        Assert.Empty(Messages)
        Assert.Equal("RT", Ctl(Of TextBox)("LoadOptimizationDataNameTextBox").Text)
        Assert.Equal({"Bridge Force", "BR1", "50.000 Before", "P", "<=", "5"}, Enumerable.Range(0, 6).Select(Function(c) CStr(grid(c, 0).Value)))
        ' A file that holds some other object in place of the data set is refused before that object is made.
        Using fs As New FileStream(Path.Combine(Dir, "other.LoadOptData"), FileMode.Create)
            Dim ser As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            ' The three strings come first so reading gets past them and meets the Version where
            ' the data set should be; the single message names that type.
            For Each o As Object In {"CytaBex", "1.0.0", "1.00", New Version(1, 2)}
                ser.Serialize(fs, o)
            Next
        End Using
        Click("OpenButton", "other.LoadOptData")
        Assert.Contains("System.Version", Assert.Single(Messages))
        Assert.Equal("RT", Ctl(Of TextBox)("LoadOptimizationDataNameTextBox").Text)
    End Sub

    <Fact>
    Public Sub LinearRunReachesTheGoalInOneStep()
        Start()
        ChooseCase(0, "LIVE", "LIVE")
        AddGoal("Joint Displacement", "3", "=", -0.1, "U3")
        Click("RunButton", "lin.LoadOptData")
        Dim v0 As Double = U3("LIVE"), sf0 As Double = Factors("LIVE")(0)
        Assert.Equal({"Linear solution found. See log for details."}, Messages)
        ' U3 is proportional to the factor, so v0/sf0 is U3 per unit factor: with sf0 = 1 and v0 =
        ' -0.04 the new factor is 1 + (-0.06)/(-0.04) = 2.5, giving U3 = -0.1.
        Assert.Equal(sf0 + (-0.1 - v0) / (v0 / sf0), Factors("LIVE_Lopt1")(0), 9)
        Assert.Equal(-0.1, U3("LIVE_Lopt1"), 9)
        Assert.Contains("Final Scale Factors", File.ReadAllText(Path.Combine(Dir, "lin.LoadOptLog")))
        Assert.Contains("Determinate Problem", File.ReadAllText(Path.Combine(Dir, "lin.LoadOptReport")))
    End Sub

    ''' <summary>Three variables and one goal: the QP spreads the change by influence (cost 1 each),
    ''' while a loose limit of every type is read on the way.</summary>
    <Fact>
    Public Sub MinimumCostRunUsesEveryGoalType()
        Start()
        ChooseCase(0, "ULS1", "DEAD", "LIVE", "WIND")
        AddGoal("Joint Displacement", "3", "=", -0.2, "U3")
        ' One loose limit per goal type, bound 1000000, so every type is read but none binds;
        ' these nine rows are the nine limits the log reports.
        For Each type As String In CType(Ctl(Of DataGridView)("ConstraintsGridView").Columns("Type"), DataGridViewComboBoxColumn).Items
            AddGoal(type, Nothing, "<=", 1000000.0)
        Next
        Click("RunButton", "min.LoadOptData")
        Dim k() As Double = {U3("DEAD"), U3("LIVE"), U3("WIND")}
        Dim t As Double = -0.2 - U3("ULS1"), kk As Double = k.Sum(Function(x) x * x)
        Assert.Equal({"Linear solution found. See log for details."}, Messages)
        Dim sf() As Double = Factors("ULS1_Lopt1"), sf0() As Double = Factors("ULS1")
        For i As Integer = 0 To 2
            ' The smallest change with Σ k(i)·Δ(i) = t is Δ(i) = k(i)·t/Σk²: with k = (-0.01,
            ' -0.02, 0) and t = -0.03, Σk² = 0.0005 and Δ = (0.6, 1.2, 0).
            Assert.Equal(sf0(i) + k(i) * t / kk, sf(i), 9)
        Next
        Dim log As String = File.ReadAllText(Path.Combine(Dir, "min.LoadOptLog"))
        Assert.Contains("Optimization (Minimum Cost) Problem", log)
        Assert.Contains("Number of Limits: 9", log)
    End Sub

    <Fact>
    Public Sub StagedRunIteratesToTheGoal()
        Start()
        ChooseCase(2, "SC1", "LIVE")
        AddGoal("Joint Displacement", "3", "=", -0.15, "U3")
        Click("RunButton", "sc.LoadOptData")
        Assert.Equal({"Optimal solution found. See log for details."}, Messages)
        ' The staged case is iterated, so the goal is met to six decimals rather than nine.
        Assert.Equal(-0.15, U3("SC1_Lopt1"), 6)
        Dim n As Integer, op() As Integer, s() As String, age() As Integer, names() As String, sf() As Double
        ' Stage 2 holds LIVE and WIND; only LIVE is Variable, so it changes while WIND keeps 0.5.
        Model.LoadCases.StaticNonlinearStaged.GetStageData_1("SC1_Lopt1", 2, n, op, s, s, age, s, names, sf)
        Assert.Equal({"LIVE", "WIND"}, names)
        Assert.NotEqual(1.0, sf(0))
        Assert.Equal(0.5, sf(1))
    End Sub

    <Fact>
    Public Sub LeastSquaresSolvesOverdeterminedSystem()
        ' x = (1, 2) meets all three rows exactly (1, 4 and 3), so the least-squares answer is
        ' exact to twelve decimals.
        Dim x() As Double = New CytaBex.ExtremeSolver("", "", Nothing).SolveLeastSquare({{1, 0}, {0, 2}, {1, 1}}, {1, 4, 3})
        Assert.Equal(1.0, x(0), 12)
        Assert.Equal(2.0, x(1), 12)
    End Sub

    ''' <summary>min Σ v² with 2·v1 + 3·v2 = 5 gives v = (10, 15)/13; adding v1 &lt;= 0 moves it all to v2;
    ''' v1 = 1 with v1 &lt;= 0 has no feasible point.</summary>
    <Fact>
    Public Sub QuadraticProgramSolvesSmallProblems()
        Using log As New StreamWriter(New MemoryStream())
            Dim solver As New CytaBex.ExtremeSolver("", "", log)
            Dim failed As Boolean = False
            ' Minimizing v1² + v2² on 2·v1 + 3·v2 = 5 gives v parallel to (2, 3), that is 5/13·(2,
            ' 3).
            Dim v() As Double = solver.SolveLPSumOfSquares1({1, 1}, {{2, 3}}, {5}, {"="}, failed)
            Assert.Equal({10 / 13, 15 / 13}, v, New DoubleComparer)
            ' With v1 held at 0 by the limit, 3·v2 = 5 gives v2 = 5/3.
            v = solver.SolveLPSumOfSquares1({1, 1}, {{2, 3}, {1, 0}}, {5, 0}, {"=", "<="}, failed)
            Assert.Equal({0, 5 / 3}, v, New DoubleComparer)
            Assert.False(failed)
            ' v1 = 1 and v1 <= 0 cannot both hold, so failed comes back True.
            solver.SolveLPSumOfSquares1({1, 1}, {{1, 0}, {1, 0}}, {1, 0}, {"=", "<="}, failed)
            Assert.True(failed)
            ' the log prints a negative value with five correct decimals, and NaN as NaN
            CytaBex.Util.PrintVectwLabels(log, {-1234.56, Double.NaN}, {"a", "b"})
            log.Flush()
            Dim text As String = log.Encoding.GetString(CType(log.BaseStream, MemoryStream).ToArray())
            Assert.Contains("-1.23456e+003 a", text)
            Assert.Contains("NaN b", text)
        End Using
    End Sub

    Private Class DoubleComparer
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(ByVal x As Double, ByVal y As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            Return Math.Abs(x - y) < 0.000000001
        End Function
        Public Overloads Function GetHashCode(ByVal obj As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            ' A constant hash sends every comparison to Equals, so values within 1e-9 are never
            ' split by differing hashes.
            Return 0
        End Function
    End Class

End Class
