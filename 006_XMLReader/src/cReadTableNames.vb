Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' AutoDual exposes a dual COM interface, so callers outside .NET can use this reader. Reading also
''' shows message boxes, so it needs a desktop session.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class cReadTableNames

    Private FName As String         'XML file name
    Private PName As String         'program name
    Private NumberErrors As Integer   'Number of validation error messages
    Private ErrorMsg As String()    'Validation error messages

    ''' <summary>
    ''' Every array in this structure is 1-based and slot 0 is left unused. Only tkey(1) and
    ''' tname(1) are ever filled.
    ''' </summary>
    Structure S_DBTableList
        Dim tkey As String()       'table key
        Dim tname As String()      'table name
        Dim nfields As Integer
        Dim fkey As String()
        Dim fname As String()
    End Structure


    Public Property FileName() As String
        Set(ByVal value As String)
            FName = value
        End Set
        Get
            FileName = FName
        End Get
    End Property

    Public Property ProgramName() As String
        Set(ByVal value As String)
            PName = value
        End Set
        Get
            ProgramName = PName
        End Get
    End Property


    ''' <summary>
    ''' DBTable is appended to from index NumberDBTables + 1 onward, so pass NumberDBTables as 0 to
    ''' start a fresh list. Returns False if the file is missing, cannot be read or fails
    ''' validation.
    ''' </summary>
    Public Function ReadFile(ByRef DBTable() As S_DBTableList, _
                             ByRef NumberDBTables As Integer) As Boolean

        Dim SchemaSet As New XmlSchemaSet
        Dim settings As XmlReaderSettings

        Try

            ' Stays True unless one of the failure paths below clears it.
            ReadFile = True

            'Make sure the file exists, CDB calls this subroutine with existing files
            'But a developer may decide to call it without checking the file exists
            If Dir(FName) = "" Then
                ' A missing file returns False without any message to the user.
                ReadFile = False
                Exit Function
            End If

            Dim tF As Boolean = False     'for Flags
            Dim tTable As Boolean = False
            Dim tField As Boolean = False

            'Initialize
            NumberErrors = 0
            ' ErrorMsg(0) is never used; the callback stores messages from index 1.
            ReDim ErrorMsg(NumberErrors)

            'Add the XML schema
            SchemaSet = New XmlSchemaSet

            'Get the Schema file
            Dim SchemaFile As String
            ' The path keeps its trailing backslash, so the schema name is appended directly.
            SchemaFile = GetFilePath(Application.ExecutablePath)

            'Look for the schema file just in case the user has replaced it with a different location.  
            'If we can't find it then don't try to use it.
            If IO.File.Exists(SchemaFile & "ZenleLixDefaultTableNameFile.xsd") = True Then
                ' If the schema file is absent the set stays empty, so no validation errors are
                ' counted and the file is only parsed.
                SchemaSet.Add("http://www.lanmevik.com", SchemaFile & "ZenleLixDefaultTableNameFile.xsd")
            End If

            settings = New XmlReaderSettings()
            settings.ValidationType = ValidationType.Schema
            settings.Schemas = SchemaSet
            ' With this handler, schema errors are collected and reading continues. Without it,
            ' the first error would throw and end up in the Catch block.
            AddHandler settings.ValidationEventHandler, AddressOf ValidationCallBack

            'Create the reader for the file
            Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(FName, settings)

                ' A value read below already leaves the reader on the next node, so the loop reads
                ' on only while the reader is still where the branches found it.
                Dim Here As IXmlLineInfo = CType(reader, IXmlLineInfo)
                Dim Line As Integer = 0
                Dim Pos As Integer = 0

                'Read the nodes
                Do While (Here.LineNumber <> Line OrElse Here.LinePosition <> Pos OrElse reader.Read())

                    ' Skips whitespace and comments so that reader.Name is the next element.
                    reader.MoveToContent()
                    Line = Here.LineNumber
                    Pos = Here.LinePosition

                    'check node type
                    If reader.NodeType = XmlNodeType.Element Then


                        If StrComp("table", reader.Name, CompareMethod.Text) = 0 Then

                            ' Tables are numbered from 1: the first table goes to DBTable(1) and
                            ' DBTable(0) stays empty.
                            NumberDBTables = NumberDBTables + 1
                            ReDim Preserve DBTable(NumberDBTables)
                            ReDim DBTable(NumberDBTables).tkey(1)
                            ReDim DBTable(NumberDBTables).tname(1)

                        ElseIf StrComp("field", reader.Name, CompareMethod.Text) = 0 Then

                            'Add another spot for a field
                            DBTable(NumberDBTables).nfields = DBTable(NumberDBTables).nfields + 1
                            ' A field belongs to the most recent table. With nfields = 2, fkey and
                            ' fname are resized to (0 To 2) and slot 2 receives this field.
                            ReDim Preserve DBTable(NumberDBTables).fkey(DBTable(NumberDBTables).nfields)
                            ReDim Preserve DBTable(NumberDBTables).fname(DBTable(NumberDBTables).nfields)

                        ElseIf StrComp("tkey", reader.Name, CompareMethod.Text) = 0 Then
                            'reading element node
                            DBTable(NumberDBTables).tkey(1) = reader.ReadElementContentAsString

                        ElseIf StrComp("tname", reader.Name, CompareMethod.Text) = 0 Then
                            'reading element node
                            DBTable(NumberDBTables).tname(1) = reader.ReadElementContentAsString

                        ElseIf StrComp("fkey", reader.Name, CompareMethod.Text) = 0 Then
                            'reading element node - #3
                            DBTable(NumberDBTables).fkey(DBTable(NumberDBTables).nfields) = reader.ReadElementContentAsString

                        ElseIf StrComp("fname", reader.Name, CompareMethod.Text) = 0 Then
                            'reading element node - #3
                            DBTable(NumberDBTables).fname(DBTable(NumberDBTables).nfields) = reader.ReadElementContentAsString


                        End If
                    End If
                Loop

            End Using

            ' Errors are reported only after the whole file is read, so DBTable may already hold
            ' entries when this returns False.
            If NumberErrors > 0 Then
                ReadFile = False
                ReportXMLValidationErrors(FName, ProgramName, NumberErrors, ErrorMsg)
            End If

        Catch ex As Exception
            'An error occurred
            ReadFile = False
            ReportXMLError(FName, ProgramName)
            Exit Function
        End Try


    End Function

    Private Sub ValidationCallBack(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        NumberErrors = NumberErrors + 1
        ReDim Preserve ErrorMsg(NumberErrors)
        ErrorMsg(NumberErrors) = e.Message
    End Sub

End Class
