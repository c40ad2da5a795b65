Imports System.Windows

''' <summary>
''' Reads an EXR file, shows how many items of each kind it holds, lets the user map unrecognized
''' frame profiles to catalog sections, then builds and saves a SAP2000 model. Profile mappings live
''' in shared state on cRvtSection and cSxRSection, not in this form.
''' </summary>
Public Class ImportForm

#Region "Private fields"

    Dim mExrFilePath As String
    Dim mSectionsCatalogPath As String
    Public mSapExchange As ExrSAPExchange
    Dim mExrFile As New cEXRFile
    Dim mExrFileInitialized As Boolean

    ' Keep number of openings for computing the number of holes when floors/walls are selected
    Dim mNumberWallOpenings As Integer
    Dim mNumberFloorOpenings As Integer

    ' Keep number of point, line and area loads to display
    Dim mNumberSAPPointPointLoads As Integer
    Dim mNumberSAPFramePointLoads As Integer
    Dim mNumberSAPLineLoads As Integer
    Dim mNumberSAPAreaLoads As Integer

    ' Supress checkbox state change processing during display
    Dim mSettingUpCheckBoxes As Boolean

    ' Storage for the SAP2000 Section List
    Dim mSAPSectionNamesArray(-1) As String

    ' Keep track of present unit system for exchanges between Revit and SAP2000
    Dim mDataBaseUnits As SAP2000v16.eUnits = SAP2000v16.eUnits.kip_ft_F

    ' Flag that is true when the pulldowns are being set up in a grid
    Dim mDisplayingDataGrid As Boolean = False

    Public Shared counterFrequency As Integer = 50

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New
        InitializeComponent()
        ' Setup the SAP2000 exchange session
        mSapExchange = New ExrSAPExchange()
    End Sub

#End Region

    ''' <summary>
    ''' A positive count enables and checks the box, and zero or less disables and unchecks it. The
    ''' legend must start with a space: 3 and " Walls" give "3 Walls", and 0 gives "No Walls".
    ''' Setting Checked raises CheckedChanged.
    ''' </summary>
    Public Shared Sub SetCounterCheckBox(ByVal aBox As System.Windows.Forms.CheckBox, ByVal n As Integer, _
            ByVal legend As String)
        ' Setup the check boxes that indicate the number of items by type found in the EXR file
        If n > 0 Then
            aBox.Text = n.ToString + legend
            aBox.Enabled = True
            aBox.Checked = True
        Else
            aBox.Text = "No" + legend
            aBox.Checked = False
            aBox.Enabled = False
        End If
    End Sub

    Private Sub ImportForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ZenleLixUtility.CenterForm(Me)
        mExrFilePath = "" ' Reset the path for the user to assign it later' 
        mExrFileInitialized = False
        ReadExrProgressBar.Visible = False
        SectionNamesDataGridView.Visible = False

        Dim isMetric As Boolean = False

        ' Without an open model the default kip_ft_F stays in effect, and the US catalog is
        ' chosen.
        If mSapExchange.mSapModel IsNot Nothing Then
            mDataBaseUnits = mSapExchange.mSapModel.GetPresentUnits()

            ' Any metric unit set selects the metric catalog.
            Select Case mDataBaseUnits
                Case SAP2000v16.eUnits.kN_mm_C    ' Metric
                    isMetric = True
                Case SAP2000v16.eUnits.kN_m_C     ' Metric
                    isMetric = True
                Case SAP2000v16.eUnits.kgf_mm_C
                    isMetric = True
                Case SAP2000v16.eUnits.kgf_m_C
                    isMetric = True
                Case SAP2000v16.eUnits.N_mm_C     ' Metric
                    isMetric = True
                Case SAP2000v16.eUnits.N_m_C      ' Metric
                    isMetric = True
                Case SAP2000v16.eUnits.Ton_mm_C
                    isMetric = True
                Case SAP2000v16.eUnits.Ton_m_C
                    isMetric = True
                Case SAP2000v16.eUnits.kN_cm_C    ' Metric
                    isMetric = True
                Case SAP2000v16.eUnits.kgf_cm_C
                    isMetric = True
                Case SAP2000v16.eUnits.N_cm_C     ' Metric
                    isMetric = True
                Case SAP2000v16.eUnits.Ton_cm_C
                    isMetric = True
                Case Else
                    isMetric = False
            End Select
        End If

        If isMetric Then
            ' A bare file name, so File.Exists checks resolve it against the current working
            ' directory.
            mSectionsCatalogPath = "AISC14M.pro"
        Else
            mSectionsCatalogPath = "AISC14.pro"
        End If

        SectionsFile.Text = mSectionsCatalogPath


    End Sub

    Private Sub ImportForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    Private Sub SelectEXRFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectEXRFileButton.Click

        ' Create an OpenFileDialog object based on a user selection in a standard .NET window
        Dim openFileDialog1 As New OpenFileDialog()

        ' Set the initial directory to where the executable resides if possible
        Dim initialDirectoryPath As String
        initialDirectoryPath = System.Windows.Forms.Application.ExecutablePath

        ' If the executable is in a folder below bin, point to the Samples folder beside bin
        If initialDirectoryPath.Contains("\bin") Then
            Dim index As Integer
            index = initialDirectoryPath.LastIndexOf("\bin")
            openFileDialog1.InitialDirectory = initialDirectoryPath.Substring(0, index) + ("\Samples")
        Else
            openFileDialog1.InitialDirectory = initialDirectoryPath
        End If

        ' Sets the initial type of files to show in the window
        openFileDialog1.Filter = "EXR files (*.exr)|*.exr|All files (*.*)|*.*"
        ' Indicates the directory in which openFileDialog1 was started up from is restored before closing
        openFileDialog1.RestoreDirectory = True
        ' If the file is selected properly, read and display its contents
        If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ExrFileToImportPath.Text = openFileDialog1.FileName
            mExrFilePath = openFileDialog1.FileName()
            ' The map file is read on every file choice, before the contents are displayed.
            cExrMapFile.ReadExrMapFile(mExrFilePath)
            ' Check whether reading the file succeeded
            cmdOK.Enabled = DisplayEXRFileContents()
        End If
    End Sub

    Private Function DisplayEXRFileContents() As Boolean

        'Validate the file reads
        cRvtSection.gotModelSectionNames = False

        Dim ExXFileHandle As Integer
        ' The file to open
        Dim fileToOpen As String = mExrFilePath

        ' Open the file to read from
        ExXFileHandle = FreeFile()
        ' LockWrite lets other processes read the file but not write it while it is open.
        FileOpen(ExXFileHandle, fileToOpen, OpenMode.Binary, OpenAccess.Read, OpenShare.LockWrite)

        ' Read the file content, display progress
        Dim readOk As Boolean
        Try
            readOk = mExrFile.Read(ExXFileHandle, ReadExrProgressBar)
        Catch
            FileClose(ExXFileHandle)
            Throw
        End Try
        If Not readOk Then
            MsgBox("File cannot be read.", MsgBoxStyle.Exclamation, Nothing)
            FileClose(ExXFileHandle)
            mExrFileInitialized = False
            Return (False)
        End If
        mExrFileInitialized = True

        ' Count the number of openings
        mExrFile.CountOpenings(mNumberWallOpenings, mNumberFloorOpenings)
        ' Close the file that was opened for reading
        FileClose(ExXFileHandle)

        ' Setup each check box
        SetCounterCheckBox(RevitFramesCheckBox, mExrFile.NumberRevitLines, " Frame Elements")
        SetCounterCheckBox(RevitWallsCheckBox, mExrFile.NumberRevitWalls, " Walls")
        SetCounterCheckBox(RevitFloorsCheckBox, mExrFile.NumberRevitFloors, " Floors")
        SetCounterCheckBox(RevitOpeningsCheckBox, mNumberFloorOpenings + mNumberWallOpenings, " Openings")
        SetCounterCheckBox(RevitPointLoadsCheckBox, mExrFile.NumberRevitPointLoads, " Point Loads")
        SetCounterCheckBox(RevitLineLoadsCheckBox, mExrFile.NumberRevitLineLoads, " Line Loads")

        ' Avoid processing checked changed event while unhandled type does exist in SAP database
        mSettingUpCheckBoxes = True
        SetCounterCheckBox(RevitAreaLoadsCheckBox, mExrFile.NumberRevitAreaLoads, " Area Loads")
        RevitAreaLoadsCheckBox.Checked = False ' do not support area loads
        mSettingUpCheckBoxes = False

        ' Create a new instance of SAP2000
        Try
            ' One SAP2000 session is created and then reused for every later file.
            If mSapExchange.mSapModel Is Nothing Then
                ' Create a new instance of SAP2000
                mSapExchange.InitializeNewModel(mDataBaseUnits)
            End If
        Catch ex As Exception
            Application.UseWaitCursor = False
            MessageBox.Show("Unable to start SAP2000 or initialize new model due to " + ex.Message)
            Me.Close()
            Return (False)
        End Try

        ' First look for the unrecognized profiles in the sections file
        Dim unknownProfilesNames As New SortedDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Dim recognizedProfilesNames As New System.Collections.Generic.SortedDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        If mExrFile.DetectUnknownFrameProfiles(mSapExchange.mSapModel, mSectionsCatalogPath, unknownProfilesNames, recognizedProfilesNames) Then
            SectionNamesDataGridView.Visible = True
            SetupSectionNamesDataGridView(unknownProfilesNames)
            MsgBox("Loading another sections file may help.", MsgBoxStyle.Exclamation, Nothing)
        Else
            MsgBox("All Revit profile types recognized.", MsgBoxStyle.Exclamation, Nothing)
            SectionNamesDataGridView.Visible = False
        End If

        'if number of these component is non-zero, return True
        If ((mExrFile.NumberRevitLines > 0 Or _
             mExrFile.NumberRevitWalls > 0 Or _
             mExrFile.NumberRevitFloors > 0 Or _
             mExrFile.NumberRevitPointLoads > 0 Or _
             mExrFile.NumberRevitLineLoads > 0)) Then
            Return (True)
        Else
            MsgBox("No Revit Structure data was found in the imported file." + vbCrLf _
               + "Please import a model exported from ZenleLixXRevit.", MsgBoxStyle.Information, Nothing)
            Return (False)
        End If

    End Function

    Private Sub SectionsFileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SectionsFileButton.Click
        ' grab a file to import
        Dim sectionsCatalogPath As String = ChooseCatalogFileDialog(SectionsFile)
        ' Bail out if there is no path name
        If String.IsNullOrEmpty(sectionsCatalogPath) Then Return
        mSectionsCatalogPath = sectionsCatalogPath

        ' If the EXR file has already been read, display messages about the profiles available
        If mExrFileInitialized Then

            Dim foundUnknownProfiles As Boolean

            ' First look for the unrecognized profiles in the sections file
            Dim unknownProfilesNames As New SortedDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            Dim recognizedProfilesNames As New SortedDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            foundUnknownProfiles = mExrFile.DetectUnknownFrameProfiles(mSapExchange.mSapModel, _
                                                                       mSectionsCatalogPath, _
                                                                       unknownProfilesNames, recognizedProfilesNames)
            ' Profiles the new catalog recognizes lose any earlier mapping, so switching catalogs
            ' does not keep offering them as unknown. Only entries whose value is True are
            ' removed.
            RemoveRecognizedProfilesFromMapping(recognizedProfilesNames)

            If foundUnknownProfiles Then
                SectionNamesDataGridView.Visible = True
                SetupSectionNamesDataGridView(unknownProfilesNames)
                ' The file shows as unreadable only when unknown profiles remain. If everything
                ' was recognized, this message is never shown.
                If cRvtSection.illegibleSectionFiles.ContainsKey(mSectionsCatalogPath) Then
                    Dim fileName As String = System.IO.Path.GetFileName(mSectionsCatalogPath)
                    MsgBox("Unable ro read sections file " + fileName, MsgBoxStyle.Exclamation, Nothing)
                End If
            Else
                SectionNamesDataGridView.Visible = False
                MsgBox("All Revit profile types recognized.", MsgBoxStyle.Exclamation, Nothing)
            End If
        End If
    End Sub

    Private Sub RemoveRecognizedProfilesFromMapping(ByVal recognizedProfilesSet As SortedDictionary(Of String, Boolean))
        ' Remove any already recognized profiles from the mapping to avoid reporting every time the profiles change
        For Each recognizedProfile As KeyValuePair(Of String, Boolean) In recognizedProfilesSet
            If recognizedProfile.Value = True Then
                cRvtSection.unknownSectionsMapping.Remove(recognizedProfile.Key)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Nothing on cancel and updates the label only on OK. The local sectionsCatalogPath
    ''' holds the executable's folder. With a bare name like "AISC14.pro", GetDirectoryName returns
    ''' "", so the dialog starts beside the executable. An invalid path throws inside the Try and
    ''' leads to the same fallback.
    ''' </summary>
    Private Function ChooseCatalogFileDialog(ByVal fileTextBox As System.Windows.Forms.Label) As String
        ' Display the first dialog to let the user choose files and folders
        Dim initialDirectoryPath As String
        Dim OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
        Dim sectionCatalogDirectory As String

        Dim executablePath As String = System.Windows.Forms.Application.ExecutablePath
        Dim sectionsCatalogPath As String = ""
        sectionCatalogDirectory = Nothing
        Try
            sectionsCatalogPath = System.IO.Path.GetDirectoryName(executablePath)
            sectionCatalogDirectory = System.IO.Path.GetDirectoryName(mSectionsCatalogPath)
        Catch ex As Exception
        End Try

        ' Start in the folder of the present sections file, else in the folder of the executable
        If String.IsNullOrEmpty(sectionCatalogDirectory) Then
            initialDirectoryPath = sectionsCatalogPath
        Else
            initialDirectoryPath = sectionCatalogDirectory
        End If

        ' Create an OpenFileDialog object based on a user selection in a standard .NET window
        OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        OpenFileDialog1.InitialDirectory = initialDirectoryPath
        OpenFileDialog1.Filter = "PRO files (*.pro)|*.pro|All files (*.*)|*.*"
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Return Nothing ' Bail out
        End If

        ' Store the path name for later use in importing into SAP2000
        fileTextBox.Text = OpenFileDialog1.FileName
        Return OpenFileDialog1.FileName

    End Function

    ''' <summary>
    ''' Reads the catalog path back from the label and stops with a message if that file does not
    ''' exist.
    ''' </summary>
    Private Sub SectionsFileTextBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        mSectionsCatalogPath = SectionsFile.Text

        ' If the EXR file has already been read, display messages about the profiles available
        ' grab the current file name from the file path name
        Dim fileName As String = System.IO.Path.GetFileName(mSectionsCatalogPath)

        ' make sure the file name exists
        If Not System.IO.File.Exists(mSectionsCatalogPath) Then
            MsgBox(fileName + " is not in this folder.")
            Return
        End If

        If mExrFileInitialized Then
            Dim foundUnknownProfiles As Boolean

            ' First look for the unrecognized profiles in the sections file
            Dim unknownProfilesNames As New SortedDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            Dim recognizedProfilesNames As New SortedDictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            foundUnknownProfiles = mExrFile.DetectUnknownFrameProfiles(mSapExchange.mSapModel, _
                                                                       mSectionsCatalogPath, _
                                                                       unknownProfilesNames, _
                                                                       recognizedProfilesNames)
            RemoveRecognizedProfilesFromMapping(recognizedProfilesNames)

            If foundUnknownProfiles Then
                SectionNamesDataGridView.Visible = True
                SetupSectionNamesDataGridView(unknownProfilesNames)
                If cRvtSection.illegibleSectionFiles.ContainsKey(mSectionsCatalogPath) Then
                    MsgBox(fileName + "cannot be read.", MsgBoxStyle.Exclamation, Nothing)
                End If
            Else
                SectionNamesDataGridView.Visible = False
                MsgBox("All Revit profile types recognized.", MsgBoxStyle.Information, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Openings counted are floor openings if floors are checked plus wall openings if walls are
    ''' checked. With 4 floor and 3 wall openings and walls unchecked, the box shows "4 Openings".
    ''' The early exit applies because a zero wall count cannot change the total.
    ''' </summary>
    Private Sub ImportInSAPWallsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RevitWallsCheckBox.CheckedChanged

        ' Nothing to recompute without wall openings
        If mNumberWallOpenings <= 0 Then Exit Sub

        ' Recompute total number
        Dim total As Integer = If(RevitFloorsCheckBox.Checked, mNumberFloorOpenings, 0) + If(RevitWallsCheckBox.Checked, mNumberWallOpenings, 0)
        SetCounterCheckBox(RevitOpeningsCheckBox, total, " Openings")
    End Sub

    ''' <summary>
    ''' Same total as the walls handler, skipped when there are no floor openings.
    ''' </summary>
    Private Sub ImportInSAPFloorsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RevitFloorsCheckBox.CheckedChanged

        ' Nothing to recompute without floor openings
        If mNumberFloorOpenings <= 0 Then Exit Sub

        ' Recompute total number
        Dim total As Integer = If(RevitFloorsCheckBox.Checked, mNumberFloorOpenings, 0) + If(RevitWallsCheckBox.Checked, mNumberWallOpenings, 0)
        SetCounterCheckBox(RevitOpeningsCheckBox, total, " Openings")

    End Sub

    ''' <summary>
    ''' Setting Checked to False inside this handler raises it again, and the flag stops that second
    ''' pass. Any user check is reverted and the box is disabled.
    ''' </summary>
    Private Sub RevitAreaLoadsCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RevitAreaLoadsCheckBox.CheckedChanged
        ' Ignore changes made while the check boxes are being set up
        If mSettingUpCheckBoxes Then Exit Sub

        ' Indicate that area loads go unchecked
        mSettingUpCheckBoxes = True
        RevitAreaLoadsCheckBox.Checked = False
        mSettingUpCheckBoxes = False

        RevitAreaLoadsCheckBox.Enabled = False

        MessageBox.Show("Area Loads cannot be imported in SAP2000")
    End Sub

    ''' <summary>
    ''' Checks run in order: catalog path set, catalog file present, EXR file read. The first one
    ''' that fails shows a message and returns False.
    ''' </summary>
    Private Function ImportInSAPButton() As Boolean

        Dim status As Boolean = False

        If (String.IsNullOrEmpty(mSectionsCatalogPath)) Then
            MsgBox("Please specify a sections file.")
            Return (False)
        End If

        If Not System.IO.File.Exists(mSectionsCatalogPath) Then
            ' grab the current file name from the file path name
            Dim fileName As String = System.IO.Path.GetFileName(mSectionsCatalogPath)
            ' make sure the file name exists
            MsgBox(fileName + " is not in this folder.")
            Return (False)
        End If

        If Not mExrFileInitialized Then
            MsgBox("Please specify a file to import.")
            Return (False)
        End If

        ' Warnings and point names are shared, so they are cleared before each import to keep an
        ' earlier run from leaking into this one.
        Application.UseWaitCursor = True
        ' Initiate structure again for logging warnings
        cEXRFile.warnings.Clear()
        cSxRPoint.mSAPPointNames.Clear()
        ' For example C:\m\tower.exr gives C:\m\tower.SDB.
        Dim newFileNameAndPath As String = System.IO.Path.ChangeExtension(mExrFilePath, "SDB")

        ' Disable the OK button
        cmdOK.Enabled = False

        Dim success As Boolean = False

        Dim isMetric As Boolean
        ' This list must stay the same as the one in ImportForm_Load, so the catalog choice and
        ' writeMetric agree.
        Select Case mDataBaseUnits
            Case SAP2000v16.eUnits.kN_mm_C    ' Metric
                isMetric = True
            Case SAP2000v16.eUnits.kN_m_C     ' Metric
                isMetric = True
            Case SAP2000v16.eUnits.kgf_mm_C
                isMetric = True
            Case SAP2000v16.eUnits.kgf_m_C
                isMetric = True
            Case SAP2000v16.eUnits.N_mm_C     ' Metric
                isMetric = True
            Case SAP2000v16.eUnits.N_m_C      ' Metric
                isMetric = True
            Case SAP2000v16.eUnits.Ton_mm_C
                isMetric = True
            Case SAP2000v16.eUnits.Ton_m_C
                isMetric = True
            Case SAP2000v16.eUnits.kN_cm_C    ' Metric
                isMetric = True
            Case SAP2000v16.eUnits.kgf_cm_C
                isMetric = True
            Case SAP2000v16.eUnits.N_cm_C     ' Metric
                isMetric = True
            Case SAP2000v16.eUnits.Ton_cm_C
                isMetric = True
            Case Else
                isMetric = False
        End Select
        cRvtSection.writeMetric = isMetric

        Try
            ' create the model and form file
            If Not mSapExchange.CreateModel(newFileNameAndPath, mDataBaseUnits) Then
                Throw New System.Exception("unable to create or save " + newFileNameAndPath)
            End If

        Catch ex As Exception
            Application.UseWaitCursor = False
            MessageBox.Show("Unable to start SAP2000 or initialize new model due to " + ex.Message)
            cmdOK.Enabled = True
            Return (False)
        End Try

        Application.UseWaitCursor = True
        Try
            ' The import always runs in kip_ft_F, and the model's own units are restored
            ' afterwards. If ImportIntoSAP throws, the restore, the save and the map file write
            ' are all skipped.
            mSapExchange.mSapModel.SetPresentUnits(SAP2000v16.eUnits.kip_ft_F)
            mExrFile.ImportIntoSAP(mSapExchange.mSapModel, RevitWallsCheckBox, RevitFloorsCheckBox, RevitOpeningsCheckBox, _
                                   RevitFramesCheckBox, RevitPointLoadsCheckBox, RevitLineLoadsCheckBox)
            ' Restore units to original state to minimize side effects
            mSapExchange.mSapModel.SetPresentUnits(mDataBaseUnits)
            mSapExchange.mSapModel.View.RefreshView(0, False)
            ' An empty name saves the model under the file name it already has, the SDB path given
            ' to CreateModel.
            mSapExchange.mSapModel.File.Save("")
            ' Can write the exr file once we are finished with updating the mapping
            cExrMapFile.WriteExrMapFile(mExrFilePath)
            status = True
            Application.UseWaitCursor = False
        Catch ex As Exception
            Application.UseWaitCursor = False
            MessageBox.Show("Unable to create SAP2000 model due to " + ex.Message)
        End Try

        ' The log goes next to the EXR file. For tower.exr the message names "tower.exrLog". Any
        ' failure here is swallowed so the form still closes.
        If cEXRFile.warnings.Count > 0 Then
            Try
                Dim version As String = ""
                Dim versionNum As Double = 0
                mSapExchange.mSapModel.GetVersion(version, versionNum)
                If cEXRFile.CreateLogFile(mExrFilePath, newFileNameAndPath, False, version) Then
                    MsgBox("Please check log file " + System.IO.Path.GetFileName(mExrFilePath) + "Log for errors and warnings.", _
                                  MsgBoxStyle.Information, Nothing)
                End If
            Catch ex As Exception
            End Try
        End If

        Me.Close()
        Return (status)
    End Function

    ''' <summary>
    ''' The choices are the SAP names already used as mapping targets plus the names in
    ''' fileSectionNames whose value equals the current catalog path. They are sorted, and
    ''' duplicates collapse into one key. This dictionary uses the default comparer, so names that
    ''' differ only in case stay separate.
    ''' </summary>
    Private Sub SetupSectionNamesDataGridViewSapNamePulldownChoices()

        ' Detect any added section names in this table
        Dim unknownSectionsMapReverse As New SortedDictionary(Of String, String)
        Dim sapSectionName As String
        Dim sapSection As KeyValuePair(Of String, String)
        Dim revitSectionName As String
        Dim revitSection As KeyValuePair(Of String, String)
        For Each revitSection In cRvtSection.unknownSectionsMapping
            revitSectionName = revitSection.Key
            sapSectionName = revitSection.Value
            unknownSectionsMapReverse.Item(sapSectionName) = sapSectionName
        Next

        For Each revitSection In cRvtSection.fileSectionNames
            revitSectionName = revitSection.Key
            sapSectionName = revitSection.Value
            ' Check whether the item is in the mapping table
            If sapSectionName = mSectionsCatalogPath Then
                unknownSectionsMapReverse.Item(revitSectionName) = revitSectionName
            End If
        Next

        'Erases the existing entries
        ReDim mSAPSectionNamesArray(unknownSectionsMapReverse.Count - 1)
        Dim I As Integer = 0
        Dim sectionName As String
        For Each sectionName In unknownSectionsMapReverse.Keys()
            mSAPSectionNamesArray(I) = sectionName
            I = I + 1
        Next

        ' Fix the original names in the table
        SAP2000PropertyColumn.Items.Add("None")
        SAP2000PropertyColumn.Items.AddRange(mSAPSectionNamesArray)
    End Sub

    Private Sub SetupSectionNamesDataGridView(ByVal unknownProfileNames As SortedDictionary(Of String, Boolean))

        ' While this flag is set, CellValueChanged ignores the values preset during row filling,
        ' so they are not written through MapSection.
        mDisplayingDataGrid = True

        ' First Setup the section names again
        SetupSectionNamesDataGridViewSapNamePulldownChoices()

        SectionNamesDataGridView.Rows.Clear()
        Dim row As System.Windows.Forms.DataGridViewRow
        Dim revitName As String
        For Each revitName In unknownProfileNames.Keys
            ' Fill each row with the Revit section name and a pull down for seting up the section name in SAP2000
            row = New System.Windows.Forms.DataGridViewRow()
            FillSectionNamesDataGridViewRow(row, revitName)
            SectionNamesDataGridView.Rows.Add(row)
        Next

        mDisplayingDataGrid = False

    End Sub

    ''' <summary>
    ''' The pulldown starts on the saved mapping if that name is in the list, else on the best
    ''' match, else on "None". A best match is written into unknownSectionsMapping at once, so it
    ''' takes effect even if the user never touches the row.
    ''' </summary>
    Private Sub FillSectionNamesDataGridViewRow(ByVal row As System.Windows.Forms.DataGridViewRow, _
                                                ByVal revitName As String)


        ' Define the type of cells to use in the spread sheet
        Dim labelCell As New System.Windows.Forms.DataGridViewTextBoxCell()
        labelCell.Value = revitName
        Dim pulldownCell As New System.Windows.Forms.DataGridViewComboBoxCell()
        pulldownCell.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
        pulldownCell.Items.Add("None")
        pulldownCell.Items.AddRange(Me.mSAPSectionNamesArray)
        Dim bestIx As Integer

        ' Check if there is a  mapping section
        Dim sapMappedSection As String = cSxRSection.IsSectionMapped(revitName, mSectionsCatalogPath)
        bestIx = -1

        ' Now look up the section map and find the index best match
        If (sapMappedSection IsNot Nothing) And (mSAPSectionNamesArray.Contains(sapMappedSection)) Then
            ' Mateches the mapped section
            bestIx = Array.IndexOf(mSAPSectionNamesArray, sapMappedSection)
        Else
            ' Use best match instead
            bestIx = cSxRUtil.IndexOfBestMatch(revitName, mSAPSectionNamesArray)
        End If

        If bestIx = -1 Then
            pulldownCell.Value = "None"
        Else
            pulldownCell.Value = mSAPSectionNamesArray(bestIx)
            ' Preset the mapping with the best match
            cRvtSection.unknownSectionsMapping.Item(revitName) = mSAPSectionNamesArray(bestIx)
        End If

        ' Add cells to the row
        row.Cells.Add(labelCell)
        row.Cells.Add(pulldownCell)

    End Sub

    Private Sub SectionNamesDataGridView_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SectionNamesDataGridView.CellClick
        ' Column 1 is the only combo column, so the editing control there is a combo box. Header
        ' clicks come with RowIndex -1 and are skipped.
        SectionNamesDataGridView.BeginEdit(True)
        ' Open the section names pulldown
        If e.RowIndex >= 0 AndAlso SectionNamesDataGridView.Rows(e.RowIndex).Cells(1).Selected Then
            CType(SectionNamesDataGridView.EditingControl, DataGridViewComboBoxEditingControl).DroppedDown = True
        End If
    End Sub

    ''' <summary>
    ''' Only user edits in column 1 are recorded. "None", matched in any case, drops the mapping and
    ''' stores "None" with an empty catalog path. Any other name is stored with the current catalog
    ''' path.
    ''' </summary>
    Private Sub SectionNamesDataGridView_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SectionNamesDataGridView.CellValueChanged

        ' Discard the event if it is caused by programmatic changes during set up
        If mDisplayingDataGrid Then Return

        ' Get the index of the value that was changed in the grid
        If e.RowIndex < 0 Or e.RowIndex >= SectionNamesDataGridView.RowCount() Or e.ColumnIndex <> 1 Then Return

        ' Grab the changed row information
        Dim row As System.Windows.Forms.DataGridViewRow = SectionNamesDataGridView.Rows(e.RowIndex)

        ' Register the name in the SAP to Revit map
        Dim textCell As System.Windows.Forms.DataGridViewTextBoxCell = _
                DirectCast(row.Cells(0), System.Windows.Forms.DataGridViewTextBoxCell)
        Dim revitSectionName As String = textCell.Value.ToString()

        Dim comboSectionCell As System.Windows.Forms.DataGridViewComboBoxCell = _
                DirectCast(row.Cells(1), System.Windows.Forms.DataGridViewComboBoxCell)
        Dim sapSectionName As String = comboSectionCell.Value.ToString()

        If String.Compare(comboSectionCell.Value.ToString(), "None", True) = 0 Then

            ' Remove this Revit profile from the map given that it's not recognized 
            cRvtSection.unknownSectionsMapping.Remove(revitSectionName)

            'Delete Revit to SAP exchange information so that it won't be used in the future
            cSxRSection.MapSection(revitSectionName, "None", "")
        Else
            cRvtSection.unknownSectionsMapping.Item(revitSectionName) = sapSectionName
            cSxRSection.MapSection(revitSectionName, sapSectionName, mSectionsCatalogPath)
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' The form stays hidden during the import and is shown again only when ImportInSAPButton
        ' returns False.
        Me.Visible = False
        If ImportInSAPButton() Then
            Me.Close()
        Else
            Me.Visible = True
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

End Class
