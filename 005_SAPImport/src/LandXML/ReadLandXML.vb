' Reads a LandXML file in one forward pass with a schema-validating XmlReader, handing each
' recognised element to the matching model class's read method and logging progress. The
' module-level model and log are set at the start of ReadLandXMLFile, and the validation handler
' writes to that log, so it relies on a read being in progress. Schema problems are logged but do
' not stop the read; only an exception ends it early and returns False. The result is True only
' when at least one Alignments element was read.
Imports System.Xml
Imports System.Xml.Schema
Imports System.Xml.XPath

Namespace LandXML
Module ReadLandXML
    Private doc As New XmlDocument
    Private model As LandXML
    Private log As ImportLog
    Private namespaces As XmlNamespaceManager
    Private navigator As XPathNavigator
    ''' <summary>
    ''' Never reset to False, so the header line is written once for the module's lifetime, not once
    ''' per file.
    ''' </summary>
    Private validationTitle As Boolean = False

    Function ReadLandXMLFile(ByVal fileName As String, ByVal inModel As LandXML _
        , ByVal inLog As ImportLog) As Boolean

        Dim response As Boolean = False
        Dim BridgeLibraries As New ImportAlignments
        Dim settings As New XmlReaderSettings
        Dim reader As XmlReader = Nothing

        Try
            model = inModel
            log = inLog

            log.AppendLog("Reading LandXML file: " + fileName)
            log.SetStatusText("Reading LandXML data")

            ' validate against the appropriate schema
            settings.ValidationType = ValidationType.Schema
            ' Each namespace maps to an .xsd file in the application's startup folder; if one
            ' cannot be loaded, the exception goes to the catch block and the function returns
            ' False.
            settings.Schemas.Add("http://www.landxml.org/schema/LandXML-1.0", _
                System.Windows.Forms.Application.StartupPath & "\LandXML-1.0.xsd")
            settings.Schemas.Add("http://www.landxml.org/schema/LandXML-1.1", _
                System.Windows.Forms.Application.StartupPath & "\LandXML-1.1.xsd")
            settings.Schemas.Add("http://www.landxml.org/schema/LandXML-1.2", _
                System.Windows.Forms.Application.StartupPath & "\LandXML-1.2.xsd")
            ' With a handler attached, validation errors are passed to it instead of being thrown,
            ' so a file that breaks the schema is still read.
            AddHandler settings.ValidationEventHandler, AddressOf ValidationErrorHandler
            reader = XmlReader.Create(fileName, settings)

            ' Only element names that match a case with a body are handled. The empty cases and
            ' any other names are passed over, and Read then moves on into their child nodes.
            Do While reader.Read()
                If (reader.NodeType = XmlNodeType.Element) Then
                    Select Case reader.Name
                        Case "Units"
                            log.SetStatusText("Reading units data")
                            model.Units.ReadUnits(reader, log)
                            log.UpdateProgressBar()
                        Case "CoordinateSystem"

                        Case "Project"
                            log.SetStatusText("Reading project data")
                            model.Project = New Project
                            model.Project.ReadProject(reader)
                            log.UpdateProgressBar()
                        Case "Application"
                            log.SetStatusText("Reading application data")
                            Dim app As New Application
                            app.ReadApplication(reader, log)
                            model.Applications.Add(app)
                            log.UpdateProgressBar()
                        Case "Alignments"
                            Dim alignGroup As New AlignmentGroup
                            alignGroup.ReadAlignmentGroup(reader, log)
                            model.AlignmentGroups.Add(alignGroup)
                            log.UpdateProgressBar()
                            ' Alignment data is the only thing that makes the function succeed. A
                            ' file with just units or points returns False.
                            response = True
                        Case "CgPoints"
                            Dim cgPointGroup As New CgPointGroup
                            cgPointGroup.ReadCgPointGroup(reader, log)
                            model.CgPointGroups.Add(cgPointGroup)
                            log.UpdateProgressBar()
                        Case "Amendment"

                        Case "GradeModel"

                        Case "Monuments"

                        Case "Parcels"

                        Case "PlanFeatures"

                        Case "PipeNetworks"

                        Case "Roadways"

                        Case "Surfaces"

                        Case "Survey"

                        Case "FeatureDictionary"

                    End Select
                End If
            Loop

            reader.Close()

            log.AppendLog("Finished reading in data")
            log.SetStatusText("Finished reading data")

            Return response
        Catch ex As Exception
            ' The reader is Nothing when the failure happened before XmlReader.Create, for example
            ' while loading a schema.
            If reader IsNot Nothing Then reader.Close()
            ' The log is Nothing here only when inLog was Nothing, because log is assigned from it
            ' before anything else can throw.
            If log IsNot Nothing Then
                log.AppendLog("ERROR: Failed to read LandXML file: " + ex.Message, LogMessageType.ErrorMsg)
            End If
            Return False
        End Try

    End Function

    Private Sub ValidationErrorHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        If Not validationTitle Then
            log.AppendLog("The following issues were detected in the LandXML file format during schema validation:", LogMessageType.InformationMsg)
            validationTitle = True
        End If

        If e.Severity = XmlSeverityType.Error Then
            ' The message gets its line number from e.Exception, which points to the offending
            ' node in the file.
            log.AppendLog("   ERROR: " + e.Message + " on line " _
            + e.Exception.LineNumber.ToString(), LogMessageType.ErrorMsg)
        Else
            log.AppendLog("   WARNING: " + e.Message + " on line " _
            + e.Exception.LineNumber.ToString, LogMessageType.WarningMsg)
        End If

    End Sub


End Module
End Namespace
