''' <summary>
''' Shared helpers that show message boxes for XML read failures and schema validation errors, and
''' cut a file path back to its folder. Callers pass the file and program names used in the text and
''' title.
''' </summary>
Module modGlobal

    Public Const NL As String = vbNewLine   'New line

    'Subroutine to report reading error
    Public Function ReportXMLError(ByVal FName As String, _
                                   ByVal ProgramName As String) As Boolean

        Dim tMsg As String
        ' Err holds the error last raised, so this must run right after the failure, before
        ' anything clears or replaces it.
        tMsg = "Error number" & Space(1) & CStr(Err.Number) & Space(1) & _
               "occurred reading file" & Space(1) & FName & "!" & NL & NL
        tMsg = tMsg & Err.Description() & NL & NL
        tMsg = tMsg & "The XML file has not been processed."
        MsgBox(tMsg, , ProgramName)

    End Function

    'Subroutine to report XML validation errors
    Public Function ReportXMLValidationErrors(ByVal FName As String, _
                                              ByVal ProgramName As String, _
                                              ByVal NumberErrors As Integer, _
                                              ByVal ErrorMsg() As String) As Boolean
        Dim t, tMsg As String
        Dim ie As Integer


        'Tell the user about the errors
        tMsg = "XML file name:" & Space(2) & FName & NL
        tMsg = tMsg & "Number of schema validation errors:" & Space(2) & CStr(NumberErrors) & NL & NL
        tMsg = tMsg & "The XML file has not been processed.  Click OK to display errors."
        MsgBox(tMsg, , ProgramName)


        'Display the error messages
        For ie = 1 To NumberErrors
            ' ErrorMsg is read from index 1 to NumberErrors, so slot 0 is never shown.
            t = "Validation Error #" & CStr(ie) & NL & NL   'It is confusing if the error number starts with 0
            t = t & ErrorMsg(ie) & NL & NL
            t = t & "Click OK to display the next error.  Click Cancel to finish."
            If MsgBox(t, vbOKCancel, ProgramName) = vbCancel Then
                Exit For
            End If
        Next

    End Function
    'Get directory path from file name
    Public Function GetFilePath(ByVal FileName As String) As String

        Dim tF, tt As String
        Dim i As Long

        tt = FileName

        ' Walks back from the end, dropping characters until the last is a backslash;
        ' "C:\App\Run.exe" gives "C:\App\", keeping the backslash so a file name can be appended.
        For i = Len(tt) To 1 Step -1
            tF = Mid(tt, i, 1)
            If tF = "\" Then Exit For
            tt = Mid(tt, 1, i - 1)
        Next

        GetFilePath = tt

    End Function

End Module
