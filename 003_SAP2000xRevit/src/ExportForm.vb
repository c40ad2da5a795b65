Imports SAP2000v16
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Export dialog. It reads the open SAP2000 model, lets the user pick object types and levels, and
''' writes the .exr file on OK.
''' </summary>
Public Class ExportForm

    ' main form for the export task
    '
    ' various useful declarations
    Private mSAPModelPath As String
    Private mExrFilePath As String
    ''' <summary>
    ''' Created in the constructor; Load reads the open model through mSapModel.
    ''' </summary>
    Public mSapExchange As ExrSAPExchange
    ''' <summary>
    ''' In feet; this is the cutoff given to the highest checked level.
    ''' </summary>
    Private mZmax As Double
    ''' <summary>
    ''' Index 0 holds the first key of the elevation dictionary and Count-1 the last; the grid shows
    ''' them in reverse.
    ''' </summary>
    Private mLevels() As Form1LevelInfo
    Private mHeaderCheckBox As CheckBox
    Private mNumberWallOpenings As Integer
    Private mNumberFloorOpenings As Integer
    Private mNumberSAPPointPointLoads As Integer
    Private mNumberSAPFramePointLoads As Integer
    Private mNumberSAPLineLoads As Integer
    Private mNumberSAPAreaLoads As Integer
    Private mSettingUpCheckBoxes As Boolean
    ' the following is used to prevent recursion when the name of a level is changed
    Private mRenamingLevel As Boolean
    ''' <summary>
    ''' Restored after each kip-ft read.
    ''' </summary>
    Private mDatabaseUnits As eUnits
    Public Sub New()

        InitializeComponent()

        mSapExchange = New ExrSAPExchange()

    End Sub
    Private Sub ExportForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Centers the form
        ZenleLixUtility.CenterForm(Me)
         
        mExrFilePath = ""

        ' define a check box to be placed in the column header instead of a simple string
        mHeaderCheckBox = New CheckBox()
        ' get the first column header cell bounds
        Dim cellRectangle As Rectangle = LevelsDataGridView.GetCellDisplayRectangle(0, -1, True)
        ' shift the location and reposition the Header CheckBox
        cellRectangle.Offset(New Point(5, 3))
        ' The box sits over the header cell of column 0 (row index -1), moved 5 pixels right and 3
        ' down.
        mHeaderCheckBox.Location = cellRectangle.Location
        ' reduce the size by three pixels on each side and resize the Header CheckBox
        cellRectangle.Inflate(-3, -3)
        ' Inflate(-3, -3) takes 3 pixels off each side, so a 20-pixel-wide column gives a
        ' 14-pixel-wide box.
        mHeaderCheckBox.Size = cellRectangle.Size
        ' set the Check box to checked by default
        mHeaderCheckBox.Checked = True
        ' The handler is attached after Checked is set to True, so setting that default does not
        ' fire it before mLevels exists; the handler reads mLevels.Count.
        AddHandler mHeaderCheckBox.CheckedChanged, AddressOf HeaderBoxCheckedChanged
        LevelsDataGridView.Controls.Add(mHeaderCheckBox)

        ' define handlers for the LevelsDataGridView
        AddHandler LevelsDataGridView.CellEndEdit, AddressOf LevelsDataGridView_CellEndEdit
        ' These two handlers have no Handles clause, so they are attached here.
        AddHandler LevelsDataGridView.CellContentClick, AddressOf LevelsDataGridView_CellContentClick

        ' This first pass shows zero structural counts and counts the loads. FillFormFromSAPModel
        ' calls it again with the real counts.
        SetupIntoRevitCheckBoxes(0, 0, 0, 0)
        LevelCutoffsCheckBox.Checked = True

        SaveProgressBar.Visible = False

        ' finally load active SAP2000 model and use to fill up Form information
        mDatabaseUnits = mSapExchange.mSapModel.GetDatabaseUnits()
        Dim isMetric As Boolean
        isMetric = False
        Select Case mDatabaseUnits
            ' Any unit set with a length in mm, cm or m counts as metric; all others show
            ' elevations in feet.
            Case eUnits.kN_mm_C, eUnits.kN_m_C, eUnits.kgf_mm_C, _
            eUnits.kgf_m_C, eUnits.N_mm_C, eUnits.N_m_C, _
            eUnits.Ton_mm_C, eUnits.Ton_m_C, eUnits.kN_cm_C, _
            eUnits.kgf_cm_C, eUnits.N_cm_C, eUnits.Ton_cm_C
                isMetric = True
            Case Else
                isMetric = False
        End Select
        mSAPModelPath = mSapExchange.mSapModel.GetModelFilename(True)
        Call FillFormFromSAPModel(isMetric)

        ' adjust exrfile path to be an exr file of the same name.
        mExrFilePath = IO.Path.ChangeExtension(mSAPModelPath, "EXR")
        ExrFilename.Text = mExrFilePath
        ' With this path, OK stays disabled until Browse sets a file name.
        If mExrFilePath = "(Untitled).EXR" Then
            cmdOK.Enabled = False
        End If
    End Sub
    Private Sub ExportForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub
    Private Sub SaveAsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveAsButton.Click
        Dim dialog As New SaveFileDialog
        dialog.OverwritePrompt = True
        dialog.Filter = "EXR files (*.exr)|*.exr|All files (*.*)|*.*"
        dialog.RestoreDirectory = True
        If dialog.ShowDialog = DialogResult.OK Then
            Dim xRDirectory As String = IO.Path.GetDirectoryName(dialog.FileName)
            ' Only a warning here: the read-only directory is still accepted, and CheckExrFilePath
            ' rejects it when OK is pressed.
            If cSxRUtil.IsReadOnlyDirectory(xRDirectory) Then
                MessageBox.Show(xRDirectory + " is read-only.")

            End If
            ' User Press Save on FileDialog
            mExrFilePath = dialog.FileName
            ExrFilename.Text = mExrFilePath
            cmdOK.Enabled = True
        End If
    End Sub
    Private Function LoadSAPModel(ByVal newSAPModelPath As String, ByRef isMetric As Boolean) As Boolean

        ' try to load the SAP2000 model
        Try
            Application.UseWaitCursor = True
            If mSapExchange Is Nothing Then
                Application.UseWaitCursor = False
                MessageBox.Show("Unable to start SAP2000.")
            End If
            If Not mSapExchange.mReadOpened Or (mSapExchange.mReadOpened And Not newSAPModelPath = mSAPModelPath) Then
                mSapExchange.OpenModel(newSAPModelPath, isMetric)
            End If
            mSAPModelPath = newSAPModelPath
            If Not mSapExchange.mReadOpened Then
                MessageBox.Show("SAP2000 cannot read " + mSAPModelPath)
                Return False
            End If

        Catch ex As Exception
            Application.UseWaitCursor = False
            MessageBox.Show("Unable to start SAP2000 model due to " & ex.Message)
            Return False
        End Try

        Return True
    End Function
    Private Sub FillFormFromSAPModel(ByVal isMetric As Boolean)
        ' Make sure we're in focus so we can see the metric/English Box
        Me.BringToFront()

        ' then initialise the Form from existing SAP2000 model
        Try

            Application.UseWaitCursor = True
            Dim levelElevDict As New SortedDictionary(Of Double, String)(New cLevelElevCompare)
            Dim numberCables As Integer
            Dim numberLines As Integer
            Dim numberWalls As Integer
            Dim numberFloors As Integer
            ' Stays without a value when the reads find no frame, cable or area objects. In that
            ' case no levels are built and the grid stays empty.
            Dim zpLines As Nullable(Of Double)

            ' first get counts and heights of the main structural objects
            mSapExchange.mSapModel.SetPresentUnits(eUnits.kip_ft_F)
            SAPLineObjectsCheckBox.Text = "Counting Frame Elements"
            numberLines = 0
            cRvtLine.GetSAPFrameOjbectLevels(mSapExchange.mSapModel, levelElevDict, isMetric, zpLines, numberLines)
            ImportForm.SetCounterCheckBox(SAPLineObjectsCheckBox, numberLines, " Frame Elements")
            SAPCablesCheckBox.Text = "Counting Cable Elements"
            numberCables = 0
            cSxRCable.GetSAPCableOjbectLevels(mSapExchange.mSapModel, levelElevDict, isMetric, zpLines, numberCables)
            ImportForm.SetCounterCheckBox(SAPCablesCheckBox, numberCables, " Cable Elements")
            SAPWallsCheckBox.Text = "Counting Walls"
            SAPFloorsCheckBox.Text = "Counting Floors"
            numberWalls = 0
            numberFloors = 0
            cSxRArea.GetSAPAreaOjbectLevels(mSapExchange.mSapModel, levelElevDict, isMetric, zpLines, numberWalls, numberFloors)

            ' restore the database units
            mSapExchange.mSapModel.SetPresentUnits(mDatabaseUnits)

            If zpLines.HasValue Then
                mZmax = zpLines.Value
            Else
                MessageBox.Show("This model no frame objects or area objects to export.")
            End If

            SetupIntoRevitCheckBoxes(numberLines, numberCables, numberWalls, numberFloors)

            MetricCheckBox.Checked = isMetric

            If zpLines.HasValue Then
                ' Pick up all stored .exr file level information.
                cExrMapFile.ReadExrMapFile(mSAPModelPath)

                ' We use the same data format as there are returned data fields in the dialog already
                ReDim mLevels(levelElevDict.Count - 1)
                ' Last needs at least one key; an empty dictionary throws here and lands in the
                ' Catch below.
                Dim levelAbove As KeyValuePair(Of Double, String) = levelElevDict.Last
                ' The maximum floor top elevation is the reference elevation for the cutoffs
                Dim zAbove As Double = levelAbove.Key
                Dim i As Integer = levelElevDict.Count - 1
                Dim levelElevKeys As SortedDictionary(Of Double, String).KeyCollection = levelElevDict.Keys
                ' Keys are walked from last to first while i counts down from Count-1. That keeps
                ' mLevels in the dictionary's key order, with index Count-1 holding the key
                ' returned by Last.
                Dim levelElevs As New List(Of Double)(levelElevKeys.Reverse)
                For Each zBelow As Double In levelElevs

                    ' initialise each level to simple SAP2000 model
                    Dim levelBelowName As String = levelElevDict(zBelow)
                    ' Finds what is the name of the level that is below it so it can create the Level
                    Dim zCutOff As Double
                    If zAbove = zBelow Then
                        zCutOff = mZmax
                    Else
                        ' Each level's default cutoff is midway to the level above, so zBelow 10
                        ' and zAbove 20 give 15. On the first pass zAbove equals the last key, so
                        ' the highest level takes mZmax.
                        zCutOff = 0.5 * (zAbove + zBelow)
                    End If
                    mLevels(i) = New Form1LevelInfo()
                    mLevels(i).Init(zBelow, zCutOff, levelBelowName)
                    ' Copy stored level information from dictionary if such level had been stored there before
                    If Form1LevelInfo.StoredLevelInfo.ContainsKey(zBelow) Then
                        ' A level stored at exactly this elevation replaces the default object
                        ' whole, bringing back its name, cutoff and on/off state.
                        Dim level As Form1LevelInfo = Form1LevelInfo.StoredLevelInfo(zBelow)
                        mLevels(i) = level
                    Else
                        ' default level information does not appear in the stored dictionary
                        mLevels(i).Init(zBelow, zCutOff, levelBelowName)
                    End If
                    i -= 1
                    zAbove = zBelow
                Next zBelow

                'enable selected list
                LevelCutoffsCheckBox.Enabled = True

                'Run  SetupLevelsDataGridView
                SetupLevelsDataGridView()
            End If

            Application.UseWaitCursor = False
            grpBoxFile.Enabled = True

        Catch ex As Exception
            Application.UseWaitCursor = False
            MessageBox.Show("Unable to read level elevations due to " & ex.Message)
        End Try
    End Sub
    Private Sub SetupIntoRevitCheckBoxes(ByVal numberLines As Integer, ByVal numberCables As Integer, _
                                         ByVal numberWalls As Integer, ByVal numberFloors As Integer)
        ImportForm.SetCounterCheckBox(SAPLineObjectsCheckBox, numberLines, " Frame Elements")
        ImportForm.SetCounterCheckBox(SAPCablesCheckBox, numberCables, " Cable Elements")
        ImportForm.SetCounterCheckBox(SAPWallsCheckBox, numberWalls, " Walls")
        ImportForm.SetCounterCheckBox(SAPFloorsCheckBox, numberFloors, " Floors")

        SAPPointLoadsCheckBox.Text = "Counting Point Loads"
        mNumberSAPPointPointLoads = 0
        mNumberSAPFramePointLoads = 0
        If mSapExchange IsNot Nothing Then
            mNumberSAPPointPointLoads = cRvtPointLoad.CountSAPPointPointLoads(mSapExchange.mSapModel)
            mNumberSAPFramePointLoads = cRvtPointLoad.CountSAPFramePointLoads(mSapExchange.mSapModel)
        End If
        ' Point loads on joints and on frames are counted separately, and both counts are kept for
        ' ExportSAPPointLoads.
        ImportForm.SetCounterCheckBox(SAPPointLoadsCheckBox, mNumberSAPPointPointLoads + mNumberSAPFramePointLoads, " Point Loads")

        SAPLineLoadsCheckBox.Text = "Counting Line Loads"
        mNumberSAPLineLoads = 0
        If mSapExchange IsNot Nothing Then
            mNumberSAPLineLoads = cRvtLineLoad.CountSAPFrameLineLoads(mSapExchange.mSapModel) + cRvtLineLoad.CountSAPCableLineLoads(mSapExchange.mSapModel)
        End If
        ImportForm.SetCounterCheckBox(SAPLineLoadsCheckBox, mNumberSAPLineLoads, " Line Loads")

        SAPAreaLoadsCheckBox.Text = "Counting Area Loads"
        mNumberSAPAreaLoads = 0
        If mSapExchange IsNot Nothing Then
            mNumberSAPAreaLoads = cRvtAreaLoad.CountSAPAreaLoads(mSapExchange.mSapModel)
        End If
        ImportForm.SetCounterCheckBox(SAPAreaLoadsCheckBox, mNumberSAPAreaLoads, " Area Loads")

        ' count the number of solids in the model
        Dim numberSolids As Integer
        If mSapExchange Is Nothing Then
            numberSolids = 0
        Else
            numberSolids = cSxRSolid.CoundSAPSolidObjects(mSapExchange.mSapModel)
        End If
        ' SAPSolidsCheckBox_CheckedChanged returns at once while this flag is set, so this
        ' programmatic change is not handled as a user click.
        mSettingUpCheckBoxes = True
        ImportForm.SetCounterCheckBox(SAPSolidsCheckBox, numberSolids, " Solid Elements")
        If numberSolids > 0 Then
            SAPSolidsCheckBox.Checked = False
        End If
        mSettingUpCheckBoxes = False
    End Sub
    Private Sub SAPSolidsCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If mSettingUpCheckBoxes Then
            Return
        End If
        mSettingUpCheckBoxes = True
        SAPSolidsCheckBox.Enabled = False
        mSettingUpCheckBoxes = False
        SAPSolidsCheckBox.Enabled = False
        MessageBox.Show("Solid Elements cannot be exported to Revit")
    End Sub
    Private Sub MetricCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' adjust all present elevations to the correct units
        Call ChangeLevelsDataGridViewUnits()
    End Sub
    Private Function ToElevationDisplayUnits(ByVal z As Double) As String
        ' convert internal values in feet to display in .3 or .2f
        If MetricCheckBox.Checked Then
            ' Elevations are held in feet, at 0.3048 m per foot, so 10 ft shows as "3.048" when
            ' metric or "10.00" otherwise.
            Return (z * 0.3048).ToString("F3")
        Else
            Return z.ToString("F2")
        End If
    End Function
    Private Function ToFeet(ByVal z As Double) As Double
        If MetricCheckBox.Checked Then
            ' Inverse of the display conversion: 3.048 entered with Metric checked gives 10 ft.
            Return z / 0.3048
        Else
            Return z
        End If
    End Function
    Private Function FromFeet(ByVal z As Double) As Double
        If MetricCheckBox.Checked Then
            Return z * 0.3048
        Else
            Return z
        End If
    End Function
    ''' <summary>
    ''' Lists levels top-down, highest index first. Does nothing when mLevels is Nothing or empty,
    ''' leaving any existing rows in place.
    ''' </summary>
    Private Sub SetupLevelsDataGridView()
        If mLevels Is Nothing Then
            Exit Sub
        End If
        If mLevels.Count = 0 Then
            Exit Sub
        End If
        grpBoxFile.Enabled = True

        LevelsDataGridView.Rows.Clear()
        For i As Integer = mLevels.Count - 1 To 0 Step -1
            ' add a line to the data contained within the dialog
            Dim aRow As New DataGridViewRow()
            FillLevelsDataGridViewRow(aRow, mLevels(i))
            LevelsDataGridView.Rows.Add(aRow)
        Next i

    End Sub
    ''' <summary>
    ''' Also regenerates every name not typed by the user for the current unit system, then shrinks
    ''' the grid to fit its rows.
    ''' </summary>
    Private Sub ChangeLevelsDataGridViewUnits()
        If mLevels Is Nothing Then
            Exit Sub
        End If
        If mLevels.Count = 0 Then
            Exit Sub
        End If
        grpBoxFile.Enabled = True

        LevelsDataGridView.Rows.Clear()

        Dim zAbove As Double = mLevels(mLevels.Count - 1).Elevation
        For i As Integer = mLevels.Count - 1 To 0 Step -1
            ' add a line to the data contained within the dialog
            Dim aRow As New DataGridViewRow()
            With mLevels(i)
                If Not .nameByUser Then
                    .name = cRvtLevel.MakeLevelName(.Elevation, MetricCheckBox.Checked)
                End If
            End With
            FillLevelsDataGridViewRow(aRow, mLevels(i))
            LevelsDataGridView.Rows.Add(aRow)
        Next i

        ' fix the datagridview height so it shows all the levels
        Dim datagridviewHeight As Integer = LevelsDataGridView.Rows.GetRowsHeight(DataGridViewElementStates.None) + LevelsDataGridView.ColumnHeadersHeight
        ' The grid only ever shrinks here; the extra 2 pixels leave room for the border.
        If LevelsDataGridView.Height > datagridviewHeight Then
            LevelsDataGridView.Height = datagridviewHeight + 2
        End If

    End Sub
    ''' <summary>
    ''' Cells are added in column order (check box, cutoff, name, elevation). Other handlers address
    ''' them by indices 0 to 3.
    ''' </summary>
    Private Sub FillLevelsDataGridViewRow(ByVal row As System.Windows.Forms.DataGridViewRow, ByVal l As Form1LevelInfo)
        'Fills SaveTable's LevelsDataGridViewRow
        ' This is the only cell with a non-string value
        Dim onOffCell As New DataGridViewCheckBoxCell()
        onOffCell.TrueValue = True
        onOffCell.FalseValue = False
        onOffCell.Value = If(l.isOn, onOffCell.TrueValue, onOffCell.FalseValue)

        ' format the following in feet
        Dim cutoffCell As New DataGridViewTextBoxCell()
        ' Unchecked levels show an empty cutoff.
        If l.isOn Then cutoffCell.Value = ToElevationDisplayUnits(l.cutoff)
        cutoffCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        cutoffCell.Style.Padding = New Padding(3, 1, 12, 1)

        Dim nameCell As New DataGridViewTextBoxCell()
        nameCell.Value = l.name

        Dim sapElevationCell As New DataGridViewTextBoxCell()
        sapElevationCell.Value = ToElevationDisplayUnits(l.Elevation)
        sapElevationCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        sapElevationCell.Style.Padding = New Padding(3, 1, 12, 1)

        ' add the items to the row
        With row.Cells
            .Add(onOffCell)
            .Add(cutoffCell)
            .Add(nameCell)
            .Add(sapElevationCell)
        End With

    End Sub
    Private Sub LevelsDataGridView_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' This toggles only the first column cell
        ' At the end, it sets any highest new row cutoff as the highest row ON and disables subsequent OFF rows

        ' Exit if clicking in a non-data part of table
        If e.RowIndex < 0 Or e.RowIndex >= mLevels.Count Or Not e.ColumnIndex = 0 Then Exit Sub

        ' Grid rows list levels top-down while mLevels runs bottom-up, so row r maps to level
        ' Count-1-r. With five levels, row 0 is mLevels(4).
        Dim levelIndex As Integer = mLevels.Count - 1 - e.RowIndex
        grpBoxFile.Enabled = True

        Dim row As DataGridViewRow = LevelsDataGridView.Rows(e.RowIndex)
        Dim ckboxCell As DataGridViewCheckBoxCell = CType(row.Cells(0), DataGridViewCheckBoxCell)

        ' Both flags compare the cell's Value by reference against the boxed TrueValue and
        ' FalseValue set in FillLevelsDataGridViewRow. checkValue is the state after this click's
        ' toggle.
        Dim wasChecked As Boolean = (ckboxCell.Value Is ckboxCell.TrueValue)
        Dim checkValue As Boolean = (ckboxCell.Value Is ckboxCell.FalseValue)
        ' toggle the checkbox value
        ckboxCell.Value = If(checkValue, ckboxCell.TrueValue, ckboxCell.FalseValue)

        Dim indexAbove As Nullable(Of Integer) = GetIndexOfNextCheckedLevelAbove(levelIndex)
        Dim indexBelow As Nullable(Of Integer) = GetIndexOfLastCheckedLevelBelow(levelIndex)

        If checkValue Then
            ' converting unchecked level to checked
            ' Obtain cutoff from either above or the maximum elevation
            Dim z As Double
            If indexAbove.HasValue Then
                ' A newly checked level cuts off halfway to the next checked level above, so
                ' elevations 10 and 20 give 15. With nothing checked above, it becomes the top
                ' level and takes mZmax.
                z = 0.5 * (mLevels(indexAbove.Value).Elevation + mLevels(levelIndex).Elevation)
            Else
                z = mZmax
            End If
            mLevels(levelIndex).cutoff = z
            row.Cells(1).Value = ToElevationDisplayUnits(z)
            ' turn off the grayed-out text
            row.Cells(2).Style.ForeColor = System.Drawing.Color.Black
            row.Cells(3).Style.ForeColor = System.Drawing.Color.Black
        Else
            ' converting a checked level to unchecked

            ' disable the grpBoxFile.Enabled if only one level is checked
            If Not indexAbove.HasValue And Not indexBelow.HasValue Then
                MsgBox("At least one level must be selected.", MsgBoxStyle.Exclamation)
                grpBoxFile.Enabled = False
            End If
            row.Cells(1).Value = ""
            ' turn on the grayed-out text
            row.Cells(2).Style.ForeColor = System.Drawing.Color.Gray
            row.Cells(3).Style.ForeColor = System.Drawing.Color.Gray
        End If

        ' Removal or addition of floors may require a level revision below
        If indexBelow.HasValue Then
            ' Only the nearest checked level below has its cutoff changed. If this level was
            ' turned on, that cutoff becomes the midpoint to this level. If it was turned off, it
            ' becomes the midpoint to the next checked level above, or mZmax when none is left
            ' above. With checked levels at 0 and 20 and this level at 10 turned on, level 0's
            ' cutoff goes from 10 to 5.
            Dim zBelow As Double = mZmax
            If checkValue Then
                ' if this is a value that was turned ON, get the elevation from the current zValue.
                Dim zValue As Double = mLevels(levelIndex).Elevation
                zBelow = 0.5 * (zValue + mLevels(indexBelow.Value).Elevation)
            ElseIf indexAbove.HasValue Then
                ' If any other level is checked above, change the elevation below_prev to the new bit
                Dim zAbove As Double = mLevels(indexAbove.Value).Elevation
                zBelow = 0.5 * (zAbove + mLevels(indexBelow.Value).Elevation)
            End If ' Else (The second level selected below is the top) no change in the position of the top level
            ' levelIndexBelow holds the grid row of level indexBelow, found with the same top-down
            ' mapping used for levelIndex.
            Dim levelIndexBelow As Integer = mLevels.Count - 1 - indexBelow.Value
            Dim rowBelow As DataGridViewRow = LevelsDataGridView.Rows(levelIndexBelow)

            mLevels(indexBelow.Value).cutoff = zBelow
            rowBelow.Cells(1).Value = ToElevationDisplayUnits(zBelow)
        End If

        mLevels(levelIndex).isOn = checkValue

    End Sub
    ''' <summary>
    ''' Checking the header turns every level on and rebuilds the rows from the cutoffs already held
    ''' in mLevels, not recomputed midpoints. Unchecking turns every level off, blanks the cutoffs
    ''' and disables the file group.
    ''' </summary>
    Private Sub HeaderBoxCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Handle the CheckedChanged if the HeaderText CheckBox is clicked
        'Set CreateLevelColumn
        Dim iLevel As Integer
        If mLevels IsNot Nothing Then
            For iLevel = 0 To mLevels.Count - 1
                mLevels(iLevel).isOn = mHeaderCheckBox.Checked
            Next iLevel
        End If

        If mHeaderCheckBox.Checked Then
            SetupLevelsDataGridView()
        Else
            Dim iRow As Integer
            For iRow = 0 To LevelsDataGridView.Rows.Count - 1
                Dim row As DataGridViewRow = LevelsDataGridView.Rows(iRow)
                Dim ckboxCell As DataGridViewCheckBoxCell = CType(row.Cells(0), DataGridViewCheckBoxCell)
                ckboxCell.Value = ckboxCell.FalseValue
                row.Cells(1).Value = ""
                ' turn on the grayed-out text
                row.Cells(2).Style.ForeColor = System.Drawing.Color.Gray
                row.Cells(3).Style.ForeColor = System.Drawing.Color.Gray
            Next iRow
            grpBoxFile.Enabled = False

        End If
        LevelsDataGridView.EndEdit()

    End Sub
    ''' <summary>
    ''' Returns Nothing for the top index or one out of range; otherwise the first checked level
    ''' above i.
    ''' </summary>
    Private Function GetIndexOfNextCheckedLevelAbove(ByVal i As Integer) As Nullable(Of Integer)
        If i < 0 Or i >= mLevels.Count - 1 Then Return Nothing
        Dim ialevel As Integer = i + 1
        While ialevel <= mLevels.Count - 1
            If mLevels(ialevel).isOn Then
                Return ialevel
            End If
            ialevel += 1
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing for index 0 or one out of range; otherwise the nearest checked level below
    ''' i.
    ''' </summary>
    Private Function GetIndexOfLastCheckedLevelBelow(ByVal i As Integer) As Nullable(Of Integer)
        If i <= 0 Or i >= mLevels.Count Then Return Nothing
        Dim ilevel As Integer = i - 1
        While ilevel >= 0
            If mLevels(ilevel).isOn Then
                Return ilevel
            End If
            ilevel -= 1
        End While
        Return Nothing
    End Function
    Private Sub LevelsDataGridView_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' retrieve the parameters after editing an elevation
        ' Exit if not clicking in a data part of table
        If Not e.ColumnIndex > 0 Then Exit Sub
        If e.RowIndex < 0 Or e.RowIndex >= mLevels.Count Then Exit Sub
        Dim row As DataGridViewRow = LevelsDataGridView.Rows(e.RowIndex)
        Dim levelIndex As Integer = mLevels.Count - 1 - e.RowIndex
        ' Columns 1, 2 and 3 hold cutoff, name and elevation. Column 0 is the check box, handled
        ' in CellContentClick.
        Select Case e.ColumnIndex
            Case 0 + 1 ' Load the Cutoff elevation text
                Dim zCutSave As Double = mLevels(levelIndex).cutoff
                Try
                    ' The number is read in display units and stored in feet. An empty or
                    ' non-numeric entry throws, and the previous cutoff is put back.
                    Dim zCut As Double = Double.Parse(row.Cells(1).Value.ToString)
                    mLevels(levelIndex).cutoff = ToFeet(zCut)
                    grpBoxFile.Enabled = True
                Catch ex As Exception
                    MsgBox("Invalid value.", MsgBoxStyle.Exclamation)
                    grpBoxFile.Enabled = False
                    mLevels(levelIndex).cutoff = zCutSave
                End Try

                ' A cutoff may lie below the level's elevation only by up to mergeTolerance;
                ' otherwise the previous cutoff is restored.
                If mLevels(levelIndex).cutoff < mLevels(levelIndex).Elevation - cLevelElevCompare.mergeTolerance Then
                    If (MetricCheckBox.Checked) Then
                        MessageBox.Show(String.Format("The Cutoff value {0:F3} must NOT be lower than Elevation {1:F3}.", FromFeet(mLevels(levelIndex).cutoff), FromFeet(mLevels(levelIndex).Elevation)))
                    Else
                        MessageBox.Show(String.Format("The Cutoff value {0:F2} must NOT be lower than Elevation {1:F2}.", mLevels(levelIndex).cutoff, mLevels(levelIndex).Elevation))
                    End If
                    grpBoxFile.Enabled = False
                    mLevels(levelIndex).cutoff = zCutSave
                End If
                ' in either case, the string must again be assigned to the name
                row.Cells(1).Value = ToElevationDisplayUnits(mLevels(levelIndex).cutoff)
                grpBoxFile.Enabled = True

            Case 1 + 1
                ' user has changed the name of a level
                If Not mRenamingLevel Then
                    mLevels(levelIndex).name = row.Cells(2).Value.ToString
                    ' From here on, unit changes and elevation edits no longer regenerate this
                    ' level's name.
                    mLevels(levelIndex).nameByUser = True
                Else
                    ' level name will be restored to the default elevation-based name, and cannot be overwritten by the user
                End If
            Case 2 + 1
                Dim zSave As Double
                ' The previous reference elevation in feet: userElev when set, otherwise sapElev.
                If Not mLevels(levelIndex).userElev.HasValue Then
                    zSave = mLevels(levelIndex).sapElev
                Else
                    zSave = mLevels(levelIndex).userElev.Value
                End If
                Dim z As Double = zSave
                Try
                    Dim userZ As Double = Double.Parse(row.Cells(3).Value.ToString)
                    ' Entered in display units and stored in feet, so 3.048 with Metric checked
                    ' stores 10. sapElev is left unchanged.
                    mLevels(levelIndex).userElev = ToFeet(userZ)
                    If Not mLevels(levelIndex).nameByUser Then
                        mRenamingLevel = True
                        mLevels(levelIndex).name = cRvtLevel.MakeLevelName(mLevels(levelIndex).Elevation, MetricCheckBox.Checked)
                        row.Cells(2).Value = mLevels(levelIndex).name
                        mRenamingLevel = False
                    End If
                    grpBoxFile.Enabled = True
                    z = ToFeet(userZ)
                Catch ex As Exception
                    MsgBox("Invalid value.", MsgBoxStyle.Exclamation)
                    grpBoxFile.Enabled = False
                    ' Parse failed before userElev changed, so z still holds the previous
                    ' elevation and the cell is redrawn with it.
                    If mLevels(levelIndex).userElev.HasValue Then
                        mLevels(levelIndex).userElev = z
                    End If
                End Try

                ' in either case, the string must again be assigned at the end
                row.Cells(3).Value = ToElevationDisplayUnits(z)
                grpBoxFile.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Rejects an empty path, a path with no file name and a read-only directory. Any other path
    ''' passes.
    ''' </summary>
    Private Function CheckExrFilePath(ByVal aPath As String) As Boolean
        If String.IsNullOrEmpty(aPath) Then
            MsgBox("Please specify a filename.")
            Return False
        End If
        Try
            Dim exrFilename As String = IO.Path.GetFileName(aPath)
            If String.IsNullOrEmpty(exrFilename) Then
                MessageBox.Show("Please specify a filename.")
                Return False
            End If
            Dim xRDirectory As String = IO.Path.GetDirectoryName(aPath)
            If cSxRUtil.IsReadOnlyDirectory(xRDirectory) Then
                MessageBox.Show(aPath + " is read-only.")
                Return False
            End If
        Catch ex As Exception
            If String.IsNullOrEmpty(aPath) Then
                MessageBox.Show("Please specify a valid filename.")
                Return False
            End If
        End Try
        ' Otherwise, the filename string is valid.
        Return True
    End Function
    ''' <summary>
    ''' Validates the path, cutoffs and names before anything is written. It then gathers the model
    ''' data, replaces the file, and stores the level settings last.
    ''' </summary>
    Private Function CreateEXRFile() As Boolean
        ' This is the main routine to create and write the data for the .exr file.

        If Not CheckExrFilePath(mExrFilePath) Then
            Return False
        End If

        ' set the units of the written sections
        cRvtSection.writeMetric = MetricCheckBox.Checked

        Try

            Dim ifError As Boolean

            ' Each lookup shows its own message and sets ifError on a duplicate.
            cRvtLevel.userLevelCutoffs = GetUserLevelCutoffs(ifError)
            If ifError Then
                Return False
            End If

            cRvtLevel.userLevelNames = GetUserLevelNames(ifError)
            If ifError Then
                Return False
            End If

            ' Export needs at least one checked level in both lookups.
            If cRvtLevel.userLevelCutoffs.Count = 0 Or cRvtLevel.userLevelNames.Count = 0 Then
                MessageBox.Show("At least one level must be selected.")
                Return False
            End If

            grpBoxFile.Enabled = False

            ' check that none of the levels have an elevation lower than the level below it
            Dim belowCutoff As Boolean = False
            Dim inferiorCutoff As Double = 0.0#
            ' Entries arrive in increasing cutoff order. Each cutoff may sit below its own
            ' elevation only by mergeTolerance. The previous, lower cutoff may not exceed this
            ' level's elevation by more than mergeTolerance. Levels at 0 and 10 with cutoffs 12
            ' and 20 fail, because 12 is above 10.
            For Each kvp As KeyValuePair(Of Double, Double) In cRvtLevel.userLevelCutoffs
                Dim cutoff As Double = kvp.Key
                Dim elevation As Double = kvp.Value
                If cutoff < elevation - cLevelElevCompare.mergeTolerance Then
                    ' userRevitCutoff value must be the same or greater
                    If (MetricCheckBox.Checked) Then
                        MessageBox.Show(String.Format("The Cutoff value {0:F3} must NOT be lower than Elevation {1:F3}.", FromFeet(cutoff), FromFeet(elevation)))
                    Else
                        MessageBox.Show(String.Format("The Cutoff value {0:F2} must NOT be lower than Elevation {1:F2}.", cutoff, elevation))
                    End If
                    Return False
                End If

                If belowCutoff Then
                    If inferiorCutoff > elevation + cLevelElevCompare.mergeTolerance Then
                        ' the cutoff below must not be above this elevation
                        If (MetricCheckBox.Checked) Then
                            MessageBox.Show(String.Format("The Cutoff value {0:F3} must be lower than Elevation {1:F3}.", FromFeet(inferiorCutoff), FromFeet(elevation)))
                        Else
                            MessageBox.Show(String.Format("The Cutoff value {0:F2} must be lower than Elevation {1:F2}.", inferiorCutoff, elevation))
                        End If
                        Return False
                    End If
                End If
                belowCutoff = True
                inferiorCutoff = cutoff
            Next kvp

            ' Case is ignored, so "Level 1" and "LEVEL 1" count as the same name.
            Dim userRevitLevelNames As New SortedDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            For Each kvp As KeyValuePair(Of Double, String) In cRvtLevel.userLevelNames
                Dim exportLevelName As String = kvp.Value
                If userRevitLevelNames.ContainsKey(exportLevelName) Then
                    MessageBox.Show("Level Name " & exportLevelName & " is duplicated.")
                    Return False
                End If
                userRevitLevelNames.Add(exportLevelName, False)
            Next kvp

            Application.UseWaitCursor = True
            ' exportWarnings is shared; clearing it limits the log to this export.
            cEXRFile.exportWarnings.Clear()
            Dim rvtFile As New cEXRFile()
            ExportToRevit(mSapExchange.mSapModel, rvtFile)
            ' writing is done in binary mode
            Dim xrBinary As Boolean = True

            ' Then put the informations about Level data in the exported file
            Dim filehandle As Integer
            ' FileOpen in Binary mode does not truncate an existing file, so the old file is
            ' deleted first. Otherwise a shorter new file would keep the old file's trailing
            ' bytes.
            If IO.File.Exists(mExrFilePath) Then
                Try
                    IO.File.Delete(mExrFilePath)
                Catch ex As Exception
                    MessageBox.Show("Unable to overwrite the existing .exr file.")
                    Application.UseWaitCursor = False
                    Return False
                End Try
            End If
            filehandle = FreeFile()
            FileOpen(filehandle, mExrFilePath, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockWrite)

            Try
                rvtFile.Save(filehandle, Me.LevelCutoffsCheckBox.Checked, SaveProgressBar)
            Finally
                FileClose(filehandle)
            End Try
            Application.UseWaitCursor = False

            ' tell the user that all went well
            Dim yResult As DialogResult
            yResult = MessageBox.Show(IO.Path.GetFileName(mExrFilePath) & " has been saved.")

            ' create a log file if there were any writing errors
            If cEXRFile.exportWarnings.Count > 0 Then
                Dim SapVersion As String = ""
                Dim SapVersionNumber As Double
                Call mSapExchange.mSapModel.GetVersion(SapVersion, SapVersionNumber)
                ' A log is written only when warnings were collected, and only after the success
                ' message.
                If (cEXRFile.CreateLogFile(mExrFilePath, mSAPModelPath, True, SapVersion)) Then
                    MsgBox("Please check log file " & _
                        IO.Path.GetFileName(mExrFilePath) & "Log for errors and warnings.", MsgBoxStyle.Information)
                Else
                    yResult = DialogResult.OK
                End If
            End If

            ' Runs only after the file is written, so the stored level settings match what was
            ' exported.
            SaveUserLevelInfo()

        Catch ex As Exception
            Application.UseWaitCursor = False
            MessageBox.Show("Unable to create SAP2000 model due to " & ex.Message)
            Return False
        End Try

        Return True
    End Function
    Private Function GetUserLevelCutoffs(ByRef ifError As Boolean) As SortedDictionary(Of Double, Double)
        ' return level cutoffs with sorted in increasing order of cutoff
        ' set ifError false if no error, even if there are no level cutoffs returned

        ifError = True
        Dim userRevitLevelCutoffs As New SortedDictionary(Of Double, Double)
        For i As Integer = 0 To mLevels.Count - 1
            If Not mLevels(i).isOn Then Continue For
            ' get cutoff, elevation
            Dim cutoff As Double = mLevels(i).cutoff
            Try
                ' Keyed by cutoff, so two checked levels with the same cutoff make Add throw. The
                ' partial dictionary is then returned with ifError still True.
                userRevitLevelCutoffs.Add(cutoff, mLevels(i).Elevation)
            Catch ex As Exception
                If (MetricCheckBox.Checked) Then
                    MessageBox.Show(String.Format("The Cutoff value {0:F3} is duplicated.", FromFeet(cutoff)))
                Else
                    MessageBox.Show(String.Format("The Cutoff value {0:F2} is duplicated.", cutoff))
                End If
                Return userRevitLevelCutoffs
            End Try
        Next i
        ifError = False
        Return userRevitLevelCutoffs
    End Function
    Private Function GetUserLevelNames(ByRef ifError As Boolean) As SortedDictionary(Of Double, String)
        ' return level name with sorted in increasing order of elevation
        ' set ifError false if no error, even if there are no level names returned

        ifError = True
        Dim userRevitLevelNames As New SortedDictionary(Of Double, String)
        For i As Integer = 0 To mLevels.Count - 1
            If Not mLevels(i).isOn Then Continue For
            ' get elevation, name
            Dim zEle As Double = mLevels(i).Elevation
            Try
                ' Keyed by elevation, so two checked levels at the same elevation end the scan
                ' with ifError still True.
                userRevitLevelNames.Add(zEle, mLevels(i).name)
            Catch ex As Exception
                If (MetricCheckBox.Checked) Then
                    MessageBox.Show(String.Format("The Elevation value {0:F3} is duplicated.", FromFeet(zEle)))
                Else
                    MessageBox.Show(String.Format("The Elevation value {0:F2} is duplicated.", zEle))
                End If
                Return userRevitLevelNames
            End Try
        Next i
        ifError = False
        Return userRevitLevelNames
    End Function
    ''' <summary>
    ''' Replaces the stored level map with every level, checked or not, keyed by elevation, then
    ''' writes the map file. Any exception is swallowed, so a map failure does not fail an export
    ''' already written.
    ''' </summary>
    Private Sub SaveUserLevelInfo()
        Try
            Form1LevelInfo.StoredLevelInfo.Clear()
            For i As Integer = 0 To mLevels.Count - 1
                Dim levelElevation As Double = mLevels(i).Elevation
                Form1LevelInfo.StoredLevelInfo(levelElevation) = mLevels(i)
            Next i
            cExrMapFile.WriteExrMapFile(mExrFilePath)


        Catch ex As Exception

        End Try
    End Sub
    Private Sub ExportToRevit(ByVal model As cSapModel, ByVal exrFile As cEXRFile)
        ' this is the main routine to retrieve all the data from the SAP model, then calls the Save function to write the data

        SAPLineObjectsCheckBox.Enabled = False
        SAPWallsCheckBox.Enabled = False
        SAPFloorsCheckBox.Enabled = False
        SAPPointLoadsCheckBox.Enabled = False
        SAPLineLoadsCheckBox.Enabled = False
        SAPAreaLoadsCheckBox.Enabled = False

        ' The material lists are shared; clearing them keeps materials from an earlier export out
        ' of this file.
        cRvtMaterial.exportedMaterialIndices.Clear()
        cRvtMaterial.processedMaterialTypes.Clear()
        cRvtMaterial.exportedMaterialsList.Clear()
        cRvtMaterial.lookedForJoistMat = False


        ' set up the object sections
        Dim numberLineObjects As Integer
        If SAPLineObjectsCheckBox.Checked Then
            numberLineObjects = cRvtLine.CountSAPFrameObjects(model, SAPLineObjectsCheckBox)
        Else
            numberLineObjects = 0
        End If

        Dim numberCables As Integer
        If SAPCablesCheckBox.Checked Then
            numberCables = cSxRCable.CountSAPCableObjects(model, SAPCablesCheckBox)
        Else
            numberCables = 0
        End If

        ' add one line object for use when the SAP2000 frame object is assigned to a cable section
        ReDim exrFile.RevitLines(numberLineObjects + numberCables)
        ReDim exrFile.LineObjectNo(numberLineObjects + numberCables)

        ' the element zero instance is used for frame objects without a section assignment
        exrFile.RevitLines(0) = New cRvtLine()
        exrFile.LineObjectNo(0) = 0

        ' Export reads the model in kip-ft. The database units are restored after the loads and
        ' combinations are written.
        mSapExchange.mSapModel.SetPresentUnits(eUnits.kip_ft_F)

        ' first translate SAP2000 frame objects into Revit line objects
        If SAPLineObjectsCheckBox.Checked Then
            Call cRvtLine.ExportSAPFrameObjects(model, exrFile, SAPLineObjectsCheckBox)
        End If

        ' second translate SAP2000 cable objects into Revit line objects
        If SAPCablesCheckBox.Checked Then
            Call cSxRCable.ExportSAPCableObjects(model, exrFile, SAPCablesCheckBox)
        End If

        ' Trims both arrays to indices 0 to NumberRevitLines when fewer lines were exported than
        ' counted. With 13 slots and 9 lines exported, they shrink to 10.
        If exrFile.NumberRevitLines + 1 < exrFile.RevitLines.Length Then
            ReDim Preserve exrFile.RevitLines(0 To exrFile.NumberRevitLines)
            ReDim Preserve exrFile.LineObjectNo(0 To exrFile.NumberRevitLines)
        End If

        ' export all area objects to form Revit walls and floors
        If SAPWallsCheckBox.Checked Or SAPFloorsCheckBox.Checked Then
            cSxRArea.ExportSAPAreaObjects(model, SAPWallsCheckBox.Checked, SAPFloorsCheckBox.Checked, exrFile, SAPWallsCheckBox, SAPFloorsCheckBox)
        End If

        ' process the levels last
        Call cRvtLevel.ExportSAPLevels(exrFile, LevelCutoffsCheckBox.Checked)

        ' export the load patterns from the SAP2000 model
        If SAPPointLoadsCheckBox.Checked Or SAPLineLoadsCheckBox.Checked Or SAPAreaLoadsCheckBox.Checked Then
            ' Patterns are written before any loads and combinations, and only when at least one
            ' load type is selected.
            cRvtLoadCase.ExportSAPLoadPatterns(model, exrFile)
        End If


        ' export the point, line and area loads
        If SAPPointLoadsCheckBox.Checked Then
            cRvtPointLoad.ExportSAPPointLoads(model, exrFile, SAPPointLoadsCheckBox, mNumberSAPPointPointLoads, mNumberSAPFramePointLoads)
        End If
        If SAPLineLoadsCheckBox.Checked Then
            cRvtLineLoad.ExportSAPFrameAndCableLineLoads(model, exrFile, SAPLineLoadsCheckBox, mNumberSAPLineLoads)
        End If
        If SAPAreaLoadsCheckBox.Checked Then
            cRvtAreaLoad.ExportSAPAreaLoads(model, exrFile, SAPAreaLoadsCheckBox, mNumberSAPAreaLoads)
        End If


        ' add the load combinations
        If SAPPointLoadsCheckBox.Checked Or SAPLineLoadsCheckBox.Checked Or SAPAreaLoadsCheckBox.Checked Then
            ' When every load case uses a single pattern, the model's combinations are exported.
            ' Otherwise the load cases themselves are written as combinations.
            If cRvtLoadCase.CheckAllLoadCasesSinglePattern(model, exrFile) Then
                cRvtLoadCombo.ExportSAPLoadCombos(model, exrFile)
            Else
                cRvtLoadCombo.ExportSAPLoadCasesAsCombos(model, exrFile)
            End If
        End If

        ' restore the original units
        mSapExchange.mSapModel.SetPresentUnits(mDatabaseUnits)
        cRvtMaterial.PutMaterialsInArray(exrFile)
        Return
    End Sub
    ''' <summary>
    ''' The form closes only on success, so a failed export leaves it open for correction.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If CreateEXRFile() Then
            Me.Close()
        End If
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' There is nothing else to do here
        Me.Close()
    End Sub
End Class
