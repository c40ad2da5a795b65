' Loads a report-contents XML file into an SNet_ReportItemData structure and can check it against
' an XSD schema kept beside the executable. ReadFile walks the file node by node. Container
' elements (control, item, section, picture, table, text, page_break, blank_line, more) set flags,
' and the flags decide which record each child element's value goes into. New records are appended
' to counted arrays that start at index 1. Schema problems arrive through ValidationCallBack,
' which shares NumberErrors and ErrorMsg with ReadFile; ReadFile resets them before reading and
' reports them afterwards. Option Compare Text makes every StrComp below case-insensitive, so
' element names and values such as Left and left match alike.
Option Compare Text
Option Strict On
Option Explicit On

Imports System.Xml
''' <summary>
''' Exposes the public members to COM clients through an automatically generated dual interface.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class cReadQuickReportContents
    ''' <summary>
    ''' Path of the XML file that ReadFile opens; it is checked with Dir before anything else
    ''' happens.
    ''' </summary>
    Dim FName As String
    ''' <summary>
    ''' Used only as an argument to the two error-reporting calls, so those reports can name the
    ''' program.
    ''' </summary>
    Dim PName As String
    ''' <summary>
    ''' Count of schema validation messages in the current ReadFile call; ReadFile sets it back to
    ''' zero at the start of each read.
    ''' </summary>
    Dim NumberErrors As Integer
    ''' <summary>
    ''' Validation messages stored from index 1 up to NumberErrors; slot 0 stays empty because the
    ''' array is re-dimensioned to (0) before reading.
    ''' </summary>
    Dim ErrorMsg() As String

    ''' <summary>
    ''' Must be set before ReadFile is called, since ReadFile reads FName directly.
    ''' </summary>
    Public Property FileName() As String
        Get
            FileName = FName
        End Get
        Set(ByVal value As String)
            FName = value
        End Set
    End Property

    Public Property ProgramName() As String
        Get
            ProgramName = PName
        End Get
        Set(ByVal value As String)
            PName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when the file exists, reads without an exception and raises no validation
    ''' messages. ReportItemData is reinitialized only after the existence check, so a missing file
    ''' leaves the caller's structure untouched and reports nothing. When an exception or validation
    ''' errors occur, the structure keeps whatever was read up to that point.
    ''' </summary>
    Public Function ReadFile(ByRef ReportItemData As SNet_ReportItemData) As Boolean
        ' Shared holder for codes mapped from text (alignment, caption_location) and for counts
        ' (return, number); it is converted with CInt when stored.
        Dim j As Long
        Dim sv As System.Xml.Schema.XmlSchemaSet = New System.Xml.Schema.XmlSchemaSet
        Try

            ReadFile = True

            ' Dir returns an empty string when nothing matches the path, so the method stops here
            ' before any state changes or any error report.
            If Dir(FName) = "" Then
                ReadFile = False
                Exit Function
            End If

            ' The flags record the current container context. control and item clear all of them;
            ' the other containers set only their own flag and rely on the preceding item to have
            ' cleared the rest. The later if-chains take the first true flag in the order Section,
            ' Picture, TableX, Text, More.
            Dim Control As Boolean
            Dim ReportItem As Boolean
            Dim Section As Boolean
            Dim Picture As Boolean
            Dim TableX As Boolean
            Dim TableId As Boolean
            Dim Text As Boolean
            Dim TextAdd As Boolean
            Dim PageBreak As Boolean
            Dim BlankLine As Boolean
            Dim More As Boolean
            ReportItem = False
            Control = False
            Section = False
            Picture = False
            TableX = False
            TableId = False
            Text = False
            TextAdd = False
            PageBreak = False
            BlankLine = False
            More = False
            ' Clears error state from any earlier read; re-dimensioning to (0) makes the first
            ' message land at index 1.
            NumberErrors = 0
            ReDim ErrorMsg(NumberErrors)
            sv = New System.Xml.Schema.XmlSchemaSet()
            Dim path As String
            ' The value GetFilePath returns for the executable's path is joined directly to the
            ' schema file name.
            path = GetFilePath(Application.ExecutablePath)
            ' The schema is added only when the file exists. If it is absent the set stays empty;
            ' missing declarations are then only warnings, which the default validation flags do
            ' not report, so the content is read without schema checks.
            If IO.File.Exists(path & "ZenleLixDefaultReportContents.xsd") Then
                sv.Add("http://www.structsoft.example", path & "ZenleLixDefaultReportContents.xsd")
            End If
            ' Set the validation settings.
            Dim settings As New XmlReaderSettings()
            settings.ValidationType = ValidationType.Schema
            settings.Schemas = sv
            ' Because a handler is attached, validation problems are passed to ValidationCallBack
            ' instead of raising exceptions, so reading continues to the end and the problems are
            ' only counted.
            AddHandler settings.ValidationEventHandler, AddressOf ValidationCallBack

            ' Sets every count to zero and places a default record at slot 0 of each collection,
            ' so the n-th record read lands at index n.
            ReportItemData.Initialize()

            ' Using closes the file even when an exception jumps to the Catch block.
            Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(FName, settings)
                ' A value read below already leaves the reader on the next node, so the loop reads
                ' on only while the reader is still where the name checks found it.
                Dim Here As IXmlLineInfo = CType(reader, IXmlLineInfo)
                Dim Line As Integer = 0
                Dim Pos As Integer = 0
                ' Line and Pos start at 0, matching the reader's position before the first read,
                ' so the first pass calls Read. Once Read returns False at the end of the file,
                ' the loop ends.
                While Here.LineNumber <> Line OrElse Here.LinePosition <> Pos OrElse reader.Read()
                    ' Skips whitespace, comments and processing instructions, so the name checks
                    ' see an element or a text node.
                    reader.MoveToContent()
                    ' The position is recorded after MoveToContent, so the next loop test shows
                    ' whether a branch below moved the reader.
                    Line = Here.LineNumber
                    Pos = Here.LinePosition
                    If reader.NodeType = XmlNodeType.Element Then

                        ' control starts the report-level context; clearing every other flag is
                        ' what sends a later format_file to the report rather than to a table.
                        If StrComp("control", reader.Name) = 0 Then
                            ReportItem = False
                            Control = True
                            Section = False
                            Picture = False
                            TableX = False
                            TableId = False
                            Text = False
                            TextAdd = False
                            PageBreak = False
                            BlankLine = False
                            More = False
                        ElseIf StrComp("item", reader.Name) = 0 Then
                            ReportItem = True
                            Control = False
                            Section = False
                            Picture = False
                            TableX = False
                            TableId = False
                            Text = False
                            TextAdd = False
                            PageBreak = False
                            BlankLine = False
                            More = False

                            ' Grows the item list by one while keeping earlier items. For example,
                            ' a second item makes the count 2, gives the array indices 0 to 2, and
                            ' initializes ReportItem(2).
                            ReportItemData.NumberReportItems = ReportItemData.NumberReportItems + 1
                            ReDim Preserve ReportItemData.ReportItem(ReportItemData.NumberReportItems)
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).Initialize()

                        ElseIf StrComp("section", reader.Name) = 0 Then
                            ' Only this flag is set; the others were cleared by the enclosing
                            ' item.
                            Section = True

                            ' Example: the first section after the first item gives
                            ' NumberReportSections 1, ReportItem(1).ItemType(1) holding the
                            ' element name as written in the file, and n 1, pointing at
                            ' ReportSection(1). A section before any item writes that link into
                            ' the placeholder ReportItem(0).
                            ReportItemData.NumberReportSections = ReportItemData.NumberReportSections + 1
                            ReDim Preserve ReportItemData.ReportSection(ReportItemData.NumberReportSections)
                            ReportItemData.ReportSection(ReportItemData.NumberReportSections).Initialize()
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).ItemType(1) = reader.Name
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).n = ReportItemData.NumberReportSections
                        ElseIf StrComp("picture", reader.Name) = 0 Then
                            Picture = True

                            ReportItemData.NumberReportPictures = ReportItemData.NumberReportPictures + 1
                            ReDim Preserve ReportItemData.ReportPicture(ReportItemData.NumberReportPictures)
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).Initialize()
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).ItemType(1) = reader.Name
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).n = ReportItemData.NumberReportPictures
                        ElseIf StrComp("table", reader.Name) = 0 Then
                            TableX = True

                            ReportItemData.NumberReportTables = ReportItemData.NumberReportTables + 1
                            ReDim Preserve ReportItemData.ReportTable(ReportItemData.NumberReportTables)
                            ReportItemData.ReportTable(ReportItemData.NumberReportTables).Initialize()
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).ItemType(1) = reader.Name
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).n = ReportItemData.NumberReportTables
                        ElseIf StrComp("table_id", reader.Name) = 0 Then
                            TableId = True
                        ElseIf StrComp("text", reader.Name) = 0 Then
                            Text = True

                            ReportItemData.NumberReportTexts = ReportItemData.NumberReportTexts + 1
                            ReDim Preserve ReportItemData.ReportText(ReportItemData.NumberReportTexts)
                            ReportItemData.ReportText(ReportItemData.NumberReportTexts).Initialize()
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).ItemType(1) = reader.Name
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).n = ReportItemData.NumberReportTexts
                        ElseIf StrComp("text_add", reader.Name) = 0 Then
                            If ReportItemData.NumberReportTexts > 0 Then
                                TextAdd = True
                            End If
                        ElseIf StrComp("page_break", reader.Name) = 0 Then
                            PageBreak = True

                            ' Page-break records are plain integers, so no Initialize call is
                            ' needed; the new slot is 0 until a number element sets it.
                            ReportItemData.NumberReportPageBreaks = ReportItemData.NumberReportPageBreaks + 1
                            ReDim Preserve ReportItemData.ReportPageBreak(ReportItemData.NumberReportPageBreaks)
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).ItemType(1) = reader.Name
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).n = ReportItemData.NumberReportPageBreaks
                        ElseIf StrComp("blank_line", reader.Name) = 0 Then
                            BlankLine = True

                            ReportItemData.NumberReportBlankLines = ReportItemData.NumberReportBlankLines + 1
                            ReDim Preserve ReportItemData.ReportBlankLine(ReportItemData.NumberReportBlankLines)
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).ItemType(1) = reader.Name
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).n = ReportItemData.NumberReportBlankLines
                        ElseIf StrComp("more", reader.Name) = 0 Then
                            More = True

                            ReportItemData.NumberReportOtherItems = ReportItemData.NumberReportOtherItems + 1
                            ReDim Preserve ReportItemData.ReportOtherItem(ReportItemData.NumberReportOtherItems)
                            ReportItemData.ReportOtherItem(ReportItemData.NumberReportOtherItems).Initialize()
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).ItemType(1) = reader.Name
                            ReportItemData.ReportItem(ReportItemData.NumberReportItems).n = ReportItemData.NumberReportOtherItems

                        ElseIf StrComp("version", reader.Name) = 0 Then
                            ' ReadElementContentAsString returns the element's text and leaves the
                            ' reader past the end tag. The value goes to index 1, which Initialize
                            ' created.
                            ReportItemData.Version(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("format_file", reader.Name) = 0 Then
                            ' format_file belongs to the report under control and to the current
                            ' table under table; in any other context it is ignored and the reader
                            ' is not advanced.
                            If Control Then
                                ReportItemData.FormatFileName(1) = reader.ReadElementContentAsString()
                            ElseIf TableX Then
                                ReportItemData.ReportTable(ReportItemData.NumberReportTables).FormatFileName(1) = reader.ReadElementContentAsString()
                            End If
                        ElseIf StrComp("logo_file", reader.Name) = 0 Then
                            ReportItemData.LogoFileName(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("company_name", reader.Name) = 0 Then
                            ReportItemData.CompanyName(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("report_title", reader.Name) = 0 Then
                            ReportItemData.ReportTitle(1) = reader.ReadElementContentAsString()

                        ElseIf StrComp("header", reader.Name) = 0 Then
                            ' header, level and conditional always go to the current section
                            ' without checking flags; before the first section the current section
                            ' is the slot 0 placeholder.
                            ReportItemData.ReportSection(ReportItemData.NumberReportSections).Caption(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("level", reader.Name) = 0 Then
                            ReportItemData.ReportSection(ReportItemData.NumberReportSections).Level = reader.ReadElementContentAsInt()
                        ElseIf StrComp("is_numbered", reader.Name) = 0 Then
                            ' is_numbered goes to the first true context among Section, Picture
                            ' and TableX; text and more records have no such field, so it is
                            ' dropped there.
                            If Section Then
                                ReportItemData.ReportSection(ReportItemData.NumberReportSections).IsNumbered = reader.ReadElementContentAsBoolean()
                            ElseIf Picture Then
                                ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).IsNumbered = reader.ReadElementContentAsBoolean()
                            ElseIf TableX Then
                                ReportItemData.ReportTable(ReportItemData.NumberReportTables).IsNumbered = reader.ReadElementContentAsBoolean()
                            End If
                        ElseIf StrComp("alignment", reader.Name) = 0 Then
                            ' Left maps to 0, Center to 2 and Right to 1; for example, Center
                            ' stores 2. A section stores the code as CaptionAlignment, a picture
                            ' as PictureAlignment, and other contexts drop it.
                            Dim Str As String
                            Str = reader.ReadElementContentAsString()
                            If StrComp("Left", Str) = 0 Then
                                j = 0
                            ElseIf StrComp("Center", Str) = 0 Then
                                j = 2
                            ElseIf StrComp("Right", Str) = 0 Then
                                j = 1
                            End If
                            If Section Then
                                ReportItemData.ReportSection(ReportItemData.NumberReportSections).CaptionAlignment = CInt(j)
                            ElseIf Picture Then
                                ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).PictureAlignment = CInt(j)
                            End If

                        ElseIf StrComp("conditional", reader.Name) = 0 Then
                            ReportItemData.ReportSection(ReportItemData.NumberReportSections).Conditional = reader.ReadElementContentAsBoolean()

                        ElseIf StrComp("page_break_before", reader.Name) = 0 Then
                            ' The four spacing elements (page_break_before/after,
                            ' blank_line_before/after) share one dispatch order: Section, Picture,
                            ' TableX, Text, More. Page-break and blank-line records have no such
                            ' fields.
                            If Section Then
                                ReportItemData.ReportSection(ReportItemData.NumberReportSections).PageBreakBefore = reader.ReadElementContentAsBoolean()
                            ElseIf Picture Then
                                ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).PageBreakBefore = reader.ReadElementContentAsBoolean()
                            ElseIf TableX Then
                                ReportItemData.ReportTable(ReportItemData.NumberReportTables).PageBreakBefore = reader.ReadElementContentAsBoolean()
                            ElseIf Text Then
                                ReportItemData.ReportText(ReportItemData.NumberReportTexts).PageBreakBefore = reader.ReadElementContentAsBoolean()
                            ElseIf More Then
                                ReportItemData.ReportOtherItem(ReportItemData.NumberReportOtherItems).PageBreakBefore = reader.ReadElementContentAsBoolean()
                            End If
                        ElseIf StrComp("page_break_after", reader.Name) = 0 Then
                            If Section Then
                                ReportItemData.ReportSection(ReportItemData.NumberReportSections).PageBreakAfter = reader.ReadElementContentAsBoolean()
                            ElseIf Picture Then
                                ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).PageBreakAfter = reader.ReadElementContentAsBoolean()
                            ElseIf TableX Then
                                ReportItemData.ReportTable(ReportItemData.NumberReportTables).PageBreakAfter = reader.ReadElementContentAsBoolean()
                            ElseIf Text Then
                                ReportItemData.ReportText(ReportItemData.NumberReportTexts).PageBreakAfter = reader.ReadElementContentAsBoolean()
                            ElseIf More Then
                                ReportItemData.ReportOtherItem(ReportItemData.NumberReportOtherItems).PageBreakAfter = reader.ReadElementContentAsBoolean()
                            End If
                        ElseIf StrComp("blank_line_before", reader.Name) = 0 Then
                            ' ReadElementContentAsInt throws when the text is not an integer,
                            ' which ends the whole read through the Catch block.
                            If Section Then
                                ReportItemData.ReportSection(ReportItemData.NumberReportSections).NumberBlankLinesBefore = reader.ReadElementContentAsInt()
                            ElseIf Picture Then
                                ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).NumberBlankLinesBefore = reader.ReadElementContentAsInt()
                            ElseIf TableX Then
                                ReportItemData.ReportTable(ReportItemData.NumberReportTables).NumberBlankLinesBefore = reader.ReadElementContentAsInt()
                            ElseIf Text Then
                                ReportItemData.ReportText(ReportItemData.NumberReportTexts).NumberBlankLinesBefore = reader.ReadElementContentAsInt()
                            ElseIf More Then
                                ReportItemData.ReportOtherItem(ReportItemData.NumberReportOtherItems).NumberBlankLinesBefore = reader.ReadElementContentAsInt()
                            End If
                        ElseIf StrComp("blank_line_after", reader.Name) = 0 Then
                            If Section Then
                                ReportItemData.ReportSection(ReportItemData.NumberReportSections).NumberBlankLinesAfter = reader.ReadElementContentAsInt()
                            ElseIf Picture Then
                                ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).NumberBlankLinesAfter = reader.ReadElementContentAsInt()
                            ElseIf TableX Then
                                ReportItemData.ReportTable(ReportItemData.NumberReportTables).NumberBlankLinesAfter = reader.ReadElementContentAsInt()
                            ElseIf Text Then
                                ReportItemData.ReportText(ReportItemData.NumberReportTexts).NumberBlankLinesAfter = reader.ReadElementContentAsInt()
                            ElseIf More Then
                                ReportItemData.ReportOtherItem(ReportItemData.NumberReportOtherItems).NumberBlankLinesAfter = reader.ReadElementContentAsInt()
                            End If

                        ElseIf StrComp("source", reader.Name) = 0 Then
                            ' The picture-only elements from here to phase_angle write to the
                            ' current picture without checking flags.
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).Source = reader.ReadElementContentAsInt()
                        ElseIf StrComp("source_name", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).SourceName(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("aspect_ratio", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).AspectRatio = reader.ReadElementContentAsDouble()
                        ElseIf StrComp("max_height_width_units", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).Units = reader.ReadElementContentAsInt()
                        ElseIf StrComp("max_height", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).MaxHeight = reader.ReadElementContentAsDouble()
                        ElseIf StrComp("max_width", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).MaxWidth = reader.ReadElementContentAsDouble()

                        ElseIf StrComp("caption", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).Caption(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("caption_location", reader.Name) = 0 Then
                            ' Above maps to 0 and Below to 1; Initialize already sets 1, so a
                            ' picture without this element keeps its caption below.
                            Dim Str As String
                            Str = reader.ReadElementContentAsString()
                            If StrComp("Above", Str) = 0 Then
                                j = 0
                            ElseIf StrComp("Below", Str) = 0 Then
                                j = 1
                            End If
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).CaptionLocation = CInt(j)
                        ElseIf StrComp("caption_alignment", reader.Name) = 0 Then
                            ' Uses the same Left/Center/Right codes as alignment, but always
                            ' targets the current picture's caption.
                            Dim Str As String
                            Str = reader.ReadElementContentAsString()
                            If StrComp("Left", Str) = 0 Then
                                j = 0
                            ElseIf StrComp("Center", Str) = 0 Then
                                j = 2
                            ElseIf StrComp("Right", Str) = 0 Then
                                j = 1
                            End If
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).CaptionAlignment = CInt(j)

                        ElseIf StrComp("group", reader.Name) = 0 Then
                            ' group applies to a picture or a more record; the two kinds start
                            ' with different defaults, All and 1.
                            If Picture Then
                                ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).Group(1) = reader.ReadElementContentAsString()
                            ElseIf More Then
                                ReportItemData.ReportOtherItem(ReportItemData.NumberReportOtherItems).Group(1) = reader.ReadElementContentAsString()
                            End If

                        ElseIf StrComp("overwrite_loads", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).OverwriteLoads = reader.ReadElementContentAsBoolean()
                        ElseIf StrComp("load", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).Load(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("result_type", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).ResultType = reader.ReadElementContentAsInt()
                        ElseIf StrComp("step", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).MyStep = reader.ReadElementContentAsInt()
                        ElseIf StrComp("time", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).Time = reader.ReadElementContentAsDouble()
                        ElseIf StrComp("response_type", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).ResponseType = reader.ReadElementContentAsInt()
                        ElseIf StrComp("phase_angle", reader.Name) = 0 Then
                            ReportItemData.ReportPicture(ReportItemData.NumberReportPictures).PhaseAngle = reader.ReadElementContentAsDouble()

                        ElseIf StrComp("key", reader.Name) = 0 Then
                            ' key and name describe the current table.
                            ReportItemData.ReportTable(ReportItemData.NumberReportTables).Key(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("name", reader.Name) = 0 Then
                            ReportItemData.ReportTable(ReportItemData.NumberReportTables).Name(1) = reader.ReadElementContentAsString()

                        ElseIf StrComp("title", reader.Name) = 0 Then
                            ' title is stored on the current text record.
                            ReportItemData.ReportText(ReportItemData.NumberReportTexts).Title(1) = reader.ReadElementContentAsString()
                        ElseIf StrComp("data", reader.Name) = 0 Then
                            ' Appends rather than replaces, so several data elements build one
                            ' text; for example, A then B gives AB.
                            ReportItemData.ReportText(ReportItemData.NumberReportTexts).Data(1) = ReportItemData.ReportText(ReportItemData.NumberReportTexts).Data(1) & reader.ReadElementContentAsString()
                        ElseIf StrComp("return", reader.Name) = 0 Then
                            ' Adds j CR-LF pairs after the text gathered so far; for example, 2
                            ' gives two line breaks, and 0 or a negative value adds none. Together
                            ' with data, this builds the text in file order.
                            j = CLng(reader.ReadElementContentAsInt())
                            Dim i As Long
                            For i = 1 To j Step 1
                                ReportItemData.ReportText(ReportItemData.NumberReportTexts).Data(1) = ReportItemData.ReportText(ReportItemData.NumberReportTexts).Data(1) & vbCrLf
                            Next i

                        ElseIf StrComp("number", reader.Name) = 0 Then
                            ' The value becomes the count for the current page-break or blank-line
                            ' record; in any other context it is read and discarded.
                            j = CLng(reader.ReadElementContentAsInt())
                            If PageBreak Then
                                ReportItemData.ReportPageBreak(ReportItemData.NumberReportPageBreaks) = CInt(j)
                            ElseIf BlankLine Then
                                ReportItemData.ReportBlankLine(ReportItemData.NumberReportBlankLines) = CInt(j)
                            End If

                        ElseIf StrComp("type", reader.Name) = 0 Then
                            ' type is kept only for more records; elsewhere the element is skipped
                            ' without being read.
                            If More Then
                                ReportItemData.ReportOtherItem(ReportItemData.NumberReportOtherItems).Type = reader.ReadElementContentAsInt()
                            End If
                        End If

                    End If
                End While
            End Using

            ' Validation problems make the result False even though the structure has been filled;
            ' the collected messages go to the reporter.
            If NumberErrors > 0 Then
                ReadFile = False
                Call ReportXMLValidationErrors(FName, ProgramName, NumberErrors, ErrorMsg)
            End If

        Catch ex As Exception
            'Error reading file or with XML
            ReadFile = False
            ' Malformed XML, non-numeric content where a number is read, or an unreadable file all
            ' end up here. The result is False, and the structure keeps whatever was filled before
            ' the failure.
            Call ReportXMLError(FName, ProgramName)
        End Try
    End Function

    ''' <summary>
    ''' Runs from inside the reader's calls during ReadFile. Each message goes to the next index;
    ''' for example, the second problem sets NumberErrors to 2 and ErrorMsg(2) to its message.
    ''' </summary>
    Private Sub ValidationCallBack(ByVal sender As System.Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        NumberErrors = NumberErrors + 1
        ReDim Preserve ErrorMsg(NumberErrors)
        ErrorMsg(NumberErrors) = e.Message
    End Sub

    ''' <summary>
    ''' One section heading, filled from the child elements of a section element.
    ''' </summary>
    Public Structure SNet_ReportSection
        Public Caption() As String
        Public Level As Integer
        Public IsNumbered As Boolean
        Public CaptionAlignment As Integer
        Public Conditional As Boolean
        Public PageBreakBefore As Boolean
        Public PageBreakAfter As Boolean
        Public NumberBlankLinesBefore As Integer
        Public NumberBlankLinesAfter As Integer

        ''' <summary>
        ''' Caption gets index 1 for header; defaults give level 1, numbered, conditional, no page
        ''' breaks and no blank lines.
        ''' </summary>
        Public Sub Initialize()
            ReDim Caption(1)
            Level = 1
            IsNumbered = True
            CaptionAlignment = 0
            Conditional = True
            PageBreakBefore = False
            PageBreakAfter = False
            NumberBlankLinesBefore = 0
            NumberBlankLinesAfter = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One picture entry, filled from the child elements of a picture element; many fields are
    ''' written without a context check, so they always target the latest picture.
    ''' </summary>
    Public Structure SNet_ReportPicture
        Public Source As Integer
        Public SourceName() As String
        Public AspectRatio As Double
        Public Units As Integer
        Public MaxHeight As Double
        Public MaxWidth As Double
        Public PictureAlignment As Integer
        Public IsNumbered As Boolean
        Public Caption() As String
        Public CaptionLocation As Integer
        Public CaptionAlignment As Integer
        Public PageBreakBefore As Boolean
        Public PageBreakAfter As Boolean
        Public NumberBlankLinesBefore As Integer
        Public NumberBlankLinesAfter As Integer

        Public Group() As String
        Public OverwriteLoads As Boolean
        Public Load() As String
        Public ResultType As Integer
        Public MyStep As Integer
        Public Time As Double
        Public ResponseType As Integer
        Public PhaseAngle As Double

        ''' <summary>
        ''' These values stay when the file has no matching element. Source, Units and
        ''' CaptionLocation start at 1 and Group at All. ResultType, MyStep and ResponseType start
        ''' at -1, and Time and PhaseAngle at -1.0E+30.
        ''' </summary>
        Public Sub Initialize()
            Source = 1
            ReDim SourceName(1)
            AspectRatio = 1.0#
            Units = 1
            MaxHeight = 0.0#
            MaxWidth = 0.0#
            PictureAlignment = 0
            IsNumbered = True
            ReDim Caption(1)
            CaptionLocation = 1
            CaptionAlignment = 0
            PageBreakBefore = False
            PageBreakAfter = False
            NumberBlankLinesBefore = 0
            NumberBlankLinesAfter = 0
            ReDim Group(1)
            Group(1) = "All"
            OverwriteLoads = False
            ReDim Load(1)
            ResultType = -1
            MyStep = -1
            Time = -1.0E+30
            ResponseType = -1
            PhaseAngle = -1.0E+30
        End Sub
    End Structure

    ''' <summary>
    ''' One table entry; its format file is read only while the table context is active.
    ''' </summary>
    Public Structure SNet_ReportTable
        Public Key() As String
        Public Name() As String
        Public IsNumbered As Boolean
        Public FormatFileName() As String
        Public PageBreakBefore As Boolean
        Public PageBreakAfter As Boolean
        Public NumberBlankLinesBefore As Integer
        Public NumberBlankLinesAfter As Integer

        Public Sub Initialize()
            ReDim Key(1)
            ReDim Name(1)
            IsNumbered = True
            ReDim FormatFileName(1)
            PageBreakBefore = False
            PageBreakAfter = False
            NumberBlankLinesBefore = 0
            NumberBlankLinesAfter = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One text entry; Data accumulates data text and return line breaks in file order.
    ''' </summary>
    Public Structure SNet_ReportText
        Public Title() As String
        Public Data() As String
        Public PageBreakBefore As Boolean
        Public PageBreakAfter As Boolean
        Public NumberBlankLinesBefore As Integer
        Public NumberBlankLinesAfter As Integer

        ''' <summary>
        ''' Data(1) starts as Nothing, which the &amp; operator treats as an empty string, so the
        ''' first data element appends cleanly.
        ''' </summary>
        Public Sub Initialize()
            ReDim Title(1)
            ReDim Data(1)
            PageBreakBefore = False
            PageBreakAfter = False
            NumberBlankLinesBefore = 0
            NumberBlankLinesAfter = 0
        End Sub
    End Structure

    ''' <summary>
    ''' One entry for a more element, holding its type and group.
    ''' </summary>
    Public Structure SNet_ReportOtherItem
        Public Type As Integer
        Public Group() As String
        Public PageBreakBefore As Boolean
        Public PageBreakAfter As Boolean
        Public NumberBlankLinesBefore As Integer
        Public NumberBlankLinesAfter As Integer

        ''' <summary>
        ''' Defaults are type 1 and group 1, stored as the string "1".
        ''' </summary>
        Public Sub Initialize()
            Type = 1
            ReDim Group(1)
            Group(1) = CStr(1)
            PageBreakBefore = False
            PageBreakAfter = False
            NumberBlankLinesBefore = 0
            NumberBlankLinesAfter = 0
        End Sub
    End Structure

    ''' <summary>
    ''' Links one report item to its record: ItemType(1) holds the element name as written in the
    ''' file, and n is that record's index in the matching collection. For example, picture and 2
    ''' point at ReportPicture(2).
    ''' </summary>
    Public Structure SNet_ReportItem
        Public ItemType() As String
        Public n As Integer
        Public Sub Initialize()
            ReDim ItemType(1)
            n = 0
        End Sub
    End Structure

    ''' <summary>
    ''' The whole report. Each collection is paired with a count, and the n-th record sits at index
    ''' n, with index 0 as a placeholder.
    ''' </summary>
    Public Structure SNet_ReportItemData
        Public Version() As String
        Public FormatFileName() As String
        Public LogoFileName() As String
        Public CompanyName() As String
        Public ReportTitle() As String
        Public NumberReportSections As Integer
        Public ReportSection() As SNet_ReportSection
        Public NumberReportPictures As Integer
        Public ReportPicture() As SNet_ReportPicture
        Public NumberReportTables As Integer
        Public ReportTable() As SNet_ReportTable
        Public NumberReportTexts As Integer
        Public ReportText() As SNet_ReportText
        Public NumberReportPageBreaks As Integer
        Public ReportPageBreak() As Integer
        Public NumberReportBlankLines As Integer
        Public ReportBlankLine() As Integer
        Public NumberReportOtherItems As Integer
        Public ReportOtherItem() As SNet_ReportOtherItem
        Public NumberReportItems As Integer
        Public ReportItem() As SNet_ReportItem

        ''' <summary>
        ''' String fields get index 1 ready for writing. Each record collection gets one initialized
        ''' placeholder at index 0 and a count of zero, which ReadFile relies on before appending.
        ''' </summary>
        Public Sub Initialize()
            ReDim Version(1)
            ReDim FormatFileName(1)
            ReDim LogoFileName(1)
            ReDim CompanyName(1)
            ReDim ReportTitle(1)

            NumberReportSections = 0
            ReDim ReportSection(0)
            ReportSection(0).Initialize()
            NumberReportPictures = 0
            ReDim ReportPicture(0)
            ReportPicture(0).Initialize()
            NumberReportTables = 0
            ReDim ReportTable(0)
            ReportTable(0).Initialize()
            NumberReportTexts = 0
            ReDim ReportText(0)
            ReportText(0).Initialize()
            NumberReportPageBreaks = 0
            ReDim ReportPageBreak(0)
            NumberReportBlankLines = 0
            ReDim ReportBlankLine(0)
            NumberReportOtherItems = 0
            ReDim ReportOtherItem(0)
            ReportOtherItem(0).Initialize()
            NumberReportItems = 0
            ReDim ReportItem(0)
            ReportItem(0).Initialize()
        End Sub

        ''' <summary>
        ''' ReDim without Preserve discards all records. Each collection becomes a single element at
        ''' index 0 with plain zero/Nothing fields rather than Initialize defaults. Version,
        ''' FormatFileName, LogoFileName and CompanyName shrink to index 0 only, so Initialize must
        ''' run again before index 1 is written.
        ''' </summary>
        Public Sub ClearMemory()
            ReDim Version(0)
            ReDim FormatFileName(0)
            ReDim LogoFileName(0)
            ReDim CompanyName(0)

            NumberReportSections = 0
            NumberReportPictures = 0
            NumberReportTables = 0
            NumberReportTexts = 0
            NumberReportPageBreaks = 0
            NumberReportBlankLines = 0
            NumberReportOtherItems = 0
            NumberReportItems = 0

            ReDim ReportSection(NumberReportSections)
            ReDim ReportPicture(NumberReportPictures)
            ReDim ReportTable(NumberReportTables)
            ReDim ReportText(NumberReportTexts)
            ReDim ReportPageBreak(NumberReportPageBreaks)
            ReDim ReportBlankLine(NumberReportBlankLines)
            ReDim ReportOtherItem(NumberReportOtherItems)
            ReDim ReportItem(NumberReportItems)
        End Sub
    End Structure

End Class
