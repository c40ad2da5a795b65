Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports System.Windows.Forms
Imports SAP2000v16
Imports Microsoft.VisualBasic

''' <summary>
''' Defines public COM class to allow interop from Visual Basic, C++, etc.
''' </summary>
<ComClass(ImportFile.ClassId, ImportFile.InterfaceId, ImportFile.EventsId), Global.System.Reflection.Obfuscation(Exclude:=True, ApplyToMembers:=False)> _
Public Class ImportFile
    ' COM GUIDs
    Public Const ClassId As String = "62fb1505-399a-4579-906d-8d5513257492"
    Public Const InterfaceId As String = "ad7098dd-aaec-423a-a370-85305cb690b4"
    Public Const EventsId As String = "773f2ea2-de26-4baa-a67b-e290bfbffd39"

	''' <summary>
	''' The working eStruct interface it holds all the model data
	''' </summary>
	Private SapModel As SAP2000v16.cSapModel = Nothing


    ' holds the imported input file's unit system
    Private inUnits As String

    ''' <summary>
    ''' The import log. This log is displayed to the user as they import
    ''' their model. This log contains any errors that occured during the import process.
    ''' </summary>
    Public log As ImportLog

    ' import type info
    Private m_fileType As FileType
    Private m_fileName As String
    Private m_numberLines As Integer
    Private m_append As Boolean
    Private m_programName As Program

    ' public access properties
    Public Property FileType() As FileType
        Get
            'Returns the current FileType.
            Return m_fileType
        End Get
        Set(ByVal Value As FileType)
            'Sets the current FileType
            m_fileType = Value
        End Set
    End Property
    Public Property FileName() As String
        Get
            'Returns the current FileName.
            Return m_fileName
        End Get
        Set(ByVal Value As String)
            'Sets the current FileName
            m_fileName = Value
        End Set
    End Property
    Public Property NumberLines() As Integer
        Get
            'Returns the current FileLines.
            Return m_numberLines
        End Get
        Set(ByVal Value As Integer)
            'Sets the current FileLines
            m_numberLines = Value
        End Set
    End Property
    Public Property Append() As Boolean
        Get
            'Returns if should append.
            Return m_append
        End Get
        Set(ByVal Value As Boolean)
            'Sets if should append.
            m_append = Value
        End Set
    End Property
    Public Property ProgramName() As Program
        Get
            Return m_programName
        End Get
        Set(ByVal Value As Program)
            m_programName = Value
        End Set
    End Property

    ''' <summary>
    ''' Import a model file into the open structure
    ''' </summary>
	''' <param name="model">A handle to the running instance of the SAP2000 program.</param>
    ''' <returns>Returns false if errors occur.</returns>
    <Global.System.Reflection.Obfuscation(Exclude:=True)> _
	Public Function ImportFile(ByVal model As SAP2000v16.cSapModel) As Boolean
        Dim pUnits As eUnits
        Dim pError As Long

        'default import options for programName & fileType
        m_programName = Program.SAP2000
        m_fileType = FileType.STRUCAD3D

        'test for passed null pointer (reference type)
        If model Is Nothing Then
			MsgBox("received null pointer!")
			Return False
		End If

        'save the model in the project
		SapModel = model

        'select the file to import
        If Not SelectFileForImport() Then
            Return False
        End If

        'if SAP2000 model is not empty, prompt user if they want to append to the structure
        If SapModel.PointObj.Count > 0 Then
            If Not Me.PromptToAppend() Then
                'user cancelled the import operation
                Return False
            End If
        End If

        pUnits = SapModel.GetPresentUnits()
		' A new blank model replaces the current one when it has no points or the user answered
		' No.
		If SapModel.PointObj.Count < 1 Or Not Me.Append Then

            '--------------------------------------------------------------------------------
            ' Create a new Model
            ' NOTE: This must be done before the log is started since the log needs to know, if it is a SAP2000
            '   or an ETABS model. Therefore the model type must be established before the log can be initialized.
            '--------------------------------------------------------------------------------
            Select Case Me.FileType
                Case Global.SAPImport.FileType.STRUCAD3D
                    ' inUnits is filled only while SelectFileForImport counts the file lines, so
                    ' this mapping must come after file selection. "U", a file with no UNITI card,
                    ' or an unset value all fall to kip_ft_F.
                    Select Case inUnits
                        Case "M"
                            pUnits = eUnits.kgf_m_C
                        Case "S"
                            pUnits = eUnits.kN_m_C
                        Case Else
                            pUnits = eUnits.kip_ft_F
                    End Select
                Case Global.SAPImport.FileType.RISA3D
                Case Global.SAPImport.FileType.STAAD
            End Select

            'must always create a new model
            pError = SapModel.InitializeNewModel(pUnits)

            pError += SapModel.File.NewBlank()

            If pError > 0 Then
                MessageBox.Show("Error creating new ZenleLixBRIDGE model. Import is aborted.", "Import Aborted", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End If


        '--------------------------------------------------------------------------------
        ' Create the log window here (after the model unit system is established)
        '--------------------------------------------------------------------------------
        log = New ImportLog
        ' The log reads the model type when initialized, so it is created only after any new model
        ' has been set up.
        log.Initialize(m_fileType)

        'turn the progress bar on
        log.Cursor = Windows.Forms.Cursors.WaitCursor
        log.tsProgress.Visible = True
        log.tsProgress.Value = 0
		' The readers are expected to advance tsProgress within 0..NumberLines, since Maximum is
		' set from the line count.
		log.tsProgress.Maximum = Me.NumberLines

        'reset the form
        If Not ImportModel() Then
            ' On failure the log window is kept and brought to front, so the user can read the
            ' errors that were logged.
            log.SetStatusText("Ready")
            log.tsProgress.Visible = False
            log.BringToFront()
            log.Cursor = Windows.Forms.Cursors.Default
            Return False
        End If

        'refresh the view
        SapModel.SetPresentUnits(pUnits)
        SapModel.View.RefreshView(0, True)

        'reset the form
        log.SetStatusText("Ready")
        log.tsProgress.Visible = False
        log.BringToFront()
        log.Cursor = Windows.Forms.Cursors.Default

        If pError = 0 Then Return True

    End Function

    ''' <summary>
    ''' Import an alignment file into the open structure
    ''' </summary>
    ''' <returns>Returns false if errors occur.</returns>
    <Global.System.Reflection.Obfuscation(Exclude:=True)> _
	Public Function ImportAlignment(ByVal model As SAP2000v16.cSapModel) As Boolean
        Dim pUnits As eUnits
        Dim pError As Long

        'default import options for programName & fileType
        m_programName = Program.SAP2000
        ' Alignment import never prompts to append and never creates a new model; the alignment is
        ' added to whatever model is open.
        m_fileType = FileType.LandXML

		'test for passed null pointer (reference type)
		If model Is Nothing Then
			MsgBox("received null pointer!")
			Return False
		End If

		'save the model in the project
		SapModel = model

        'select the file to import
        If Not SelectFileForImport() Then
            Return False
        End If

        '--------------------------------------------------------------------------------
        ' Create the log window here (after the model unit system is established)
        '--------------------------------------------------------------------------------
        pUnits = SapModel.GetPresentUnits()
        log = New ImportLog
        log.Initialize(m_fileType)

        'turn the progress bar on
        log.Cursor = Windows.Forms.Cursors.WaitCursor
        log.tsProgress.Visible = True
        log.tsProgress.Value = 0
		log.tsProgress.Maximum = Me.NumberLines

        'reset the form
        If Not ImportModel() Then
            log.SetStatusText("Ready")
            log.tsProgress.Visible = False
            log.BringToFront()
            log.Cursor = Windows.Forms.Cursors.Default
            Return False
        End If

        'refresh the view
        SapModel.SetPresentUnits(pUnits)
        SapModel.View.RefreshView(0, True)

        'reset the form
        log.SetStatusText("Ready")
        log.tsProgress.Visible = False
        log.BringToFront()
        log.Cursor = Windows.Forms.Cursors.Default

        If pError = 0 Then Return True

    End Function

    ''' <summary>
    ''' Opens up the file dialog for the user to select what file to import
    ''' </summary>
    ''' <returns>True if a file was selected</returns>
    Private Function SelectFileForImport() As Boolean

        Dim pOpenFileDialog As New OpenFileDialog

        Try

            Select Case m_fileType
                Case FileType.STRUCAD3D
                    pOpenFileDialog.Title = "Select StruCAD*3D File to Import"
                    pOpenFileDialog.Filter = "StruCAD*3D model file (*.*)|*.*"
                Case FileType.RISA3D
                    pOpenFileDialog.Title = "Select RISA-3D File to Import"
                    pOpenFileDialog.Filter = "RISA-3D model file (*.r3d)|*.r3d"
                Case FileType.STAAD
                    pOpenFileDialog.Title = "Select STAAD File to Import"
                    pOpenFileDialog.Filter = "STAAD model file (*.std)|*.std"
                Case FileType.LandXML
                    pOpenFileDialog.Title = "Select LandXML File to Import"
                    pOpenFileDialog.Filter = "LandXML file (*.xml)|*.xml"
            End Select

            pOpenFileDialog.FilterIndex = 0
            pOpenFileDialog.RestoreDirectory = False

            If pOpenFileDialog.ShowDialog = DialogResult.OK Then
                ' Non-LandXML files are read in full here to get the progress bar length and, for
                ' StruCAD*3D, the UNITI unit code. A read failure is thrown into the Catch below
                ' so the user sees a single error message.
                If Not m_fileType = FileType.LandXML Then
                    If CountFileLines(pOpenFileDialog.FileName) Then
                        m_fileName = pOpenFileDialog.FileName
                        Return True
                    Else
                        'file did not parse correctly
                        Throw New Exception
                    End If
                ElseIf Me.FileType = FileType.LandXML Then
                    'just set number of lines to something (for progress bar)
                    Me.NumberLines = 5
                    ' LandXML is not scanned, so NumberLines stays at the placeholder 5 and the
                    ' progress maximum is 5 whatever the file size.
                    m_fileName = pOpenFileDialog.FileName
                    Return True
                End If
            Else
                'user cancelled
                Return False
            End If

        Catch ex As Exception
            MessageBox.Show("Error opening file to import. Please ensure it is a valid file.", "Error Opening File", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Counts the lines in the input file
    ''' </summary>
    Private Function CountFileLines(ByVal fileName As String) As Boolean
        'counts the number of lines in the input file.

        Dim buf As String
        Dim count As Integer

        Try

            'open file
            Using stepInput As New System.IO.StreamReader(fileName)

                count = 0
                inUnits = Nothing
                ' The body runs at least once, so an empty file gives count 1 with buf Nothing.
                ' For StruCAD*3D, StartsWith then throws, and the method returns False.
                Do
                    buf = stepInput.ReadLine
                    count = count + 1

                    'check for STRUCAD*3D's UNITI card
                    'this card should be at beginning of each StruCAD*3D input file
                    If m_fileType = FileType.STRUCAD3D Then
                        ' Every line is checked, not just the first, so if several UNITI cards
                        ' exist the last one wins.
                        If buf.StartsWith("UNITI") Then
                            inUnits = General.GetChar(buf, 6).ToString
                            ' Any unit code other than U, S or M is treated as US units.
                            If Not inUnits = "U" And Not inUnits = "S" And Not inUnits = "M" Then
                                inUnits = "U"           'default units to US
                            End If

                        End If
                    End If

                Loop Until stepInput.EndOfStream

                ' The count includes blank lines; it becomes the progress bar maximum in the
                ' calling import.
                NumberLines = count

            End Using

            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function


    Private Function PromptToAppend() As Boolean

        Dim msg As String

        msg = "Import "

        Select Case Me.FileType
            Case FileType.RISA3D
                msg &= "RISA-3D"
            Case FileType.STAAD
                msg &= "STAAD"
            Case FileType.STRUCAD3D
                msg &= "StruCAD*3D"
        End Select

        msg &= " Model"

        ' Button1 makes Yes (append) the default. Cancel is the only answer that stops the import.
        ' The title names no format for LandXML, but only ImportFile calls this.
        Select Case MessageBox.Show("Append to the existing model? Click Yes to append or No to start a new model.", msg, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            Case DialogResult.Yes   'Do _not_ reload the eStruct model
                Me.Append = True
            Case DialogResult.No    'Reload the eStruct model
                Me.Append = False
            Case DialogResult.Cancel
                Return False
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Perform the model import
    ''' </summary>
    ''' <returns>Returns true if no error occurred.</returns>
    Private Function ImportModel() As Boolean

        Select Case m_fileType
            Case FileType.STRUCAD3D
                Dim stcd3dModel As New StruCAD3D.Model
                'read in the model
                If Not StruCAD3D.ReadStruCAD3D.ReadStruCAD3DFile(m_fileName, stcd3dModel, log) Then
                    ' The progress bar is reset to 0 so a failed read does not look partly
                    ' complete.
                    log.AppendLog("ERROR: importing file " & m_fileName & ". Please check that it is a valid StruCAD*3D input file.", LogMessageType.ErrorMsg)
                    log.tsProgress.Value = 0
                    Return False
                End If

                'import into ZenleLixBRIDGE
                Select Case m_programName
                    Case Program.SAP2000
                        If Not StruCAD3D.ImportStruCAD3D.ImportStruCAD3DToSAP2000(stcd3dModel, SapModel, log) Then
                            Return False
                        End If
                    ' ETABS and SAFE import nothing here, and ImportModel still returns True.
                    Case Program.ETABS
                    Case Program.SAFE
                End Select

            ' RISA3D and STAAD files pass selection and line counting but import nothing, and
            ' ImportModel returns True.
            Case FileType.RISA3D

            Case FileType.STAAD

			Case FileType.LandXML
				Dim inalignment As New LandXML.LandXML
				'read in the alignment data
				If Not LandXML.ReadLandXML.ReadLandXMLFile(m_fileName, inalignment, log) Then
                    ' A failed read that found no alignment groups is reported as a warning; any
                    ' other read failure is logged as an error.
                    If inalignment.AlignmentGroups.Count = 0 Then
                        log.AppendLog("WARNING: no alignments were found in the file " & m_fileName & ". Import operation aborted.", LogMessageType.WarningMsg)
                    Else
                        log.AppendLog("ERROR: reading file " & m_fileName & ". Please check that it is a valid LandXML file.", LogMessageType.ErrorMsg)
                    End If
					log.tsProgress.Value = 0
					Return False
				End If

				'import into ZenleLixBRIDGE
				If Not LandXML.ImportLandXML.ImportLandXMLToSAP2000(inalignment, SapModel, log) Then
					Return False
				End If
		End Select

        Return True

    End Function

End Class
