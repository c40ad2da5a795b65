' Holds shared application settings state as shared fields with property accessors: the INI file's
' name, number and buffer, a short list of recent file names, and an alternative language name. It
' also shortens long file paths for display. ShortenFileName relies on ExtractString to pick out
' the path segments between backslashes.
Option Strict Off
Option Explicit On
Imports ZENLELIX.Common
Imports System.IO
Imports System

Namespace Global.ZENLELIX
Friend Class xIniFIle
    Private Shared m_INIFileNumber As Integer
    Private Shared m_INIFileName As String
    Private Shared m_INIBuffer As String
    ''' <summary>
    ''' Declared with upper bound 8, so it holds nine entries, 0 to 8.
    ''' </summary>
    Private Shared m_INIValueItem(8) As String
    Private Shared m_INIHeader As String
    Private Shared m_ININame As String
    Private Shared m_INIvalue As String
    Private Shared m_NumberINIValueItems As Integer

    ''' <summary>
    ''' Upper bound 4 gives five slots, 0 to 4. LastFileName indexes the array directly, so an index
    ''' outside that range throws.
    ''' </summary>
    Private Shared m_LastFileName(4) As String
    Private Shared m_NumberFileNames As Integer
    Private Shared m_ShowWelcome As Boolean
    Private Shared m_AlternativeLanguageName As String


    Public Shared Property LastFileName(ByVal index As Integer) As String
        Get
            Return m_LastFileName(index)
        End Get
        Set(ByVal value As String)
            m_LastFileName(index) = value
        End Set
    End Property
    Public Shared Property NumberFileNames() As Integer
        Get
            Return m_NumberFileNames
        End Get
        Set(ByVal value As Integer)
            m_NumberFileNames = value
        End Set
    End Property
    Public Shared Property INIFileNumber() As Integer
        Get
            Return m_INIFileNumber
        End Get
        Set(ByVal value As Integer)
            m_INIFileNumber = value
        End Set
    End Property
    Public Shared Property INIFileName() As String
        Get
            Return m_INIFileName
        End Get
        Set(ByVal value As String)
            m_INIFileName = value
        End Set
    End Property
    Public Shared Property INIBuffer() As String
        Get
            Return m_INIBuffer
        End Get
        Set(ByVal value As String)
            m_INIBuffer = value
        End Set
    End Property
    Public Shared Property AlternativeLanguageName() As String
        Get
            Return m_AlternativeLanguageName
        End Get
        Set(ByVal value As String)
            m_AlternativeLanguageName = value
        End Set
    End Property
    ''' <summary>
    ''' Paths of 30 characters or fewer, and paths with exactly one backslash, come back unchanged.
    ''' For example, "C:\Data\Projects\Model\file.xyz" (31 characters, 4 backslashes) gives Root
    ''' "file.xyz" and PathLen 15. "Data" and "Projects" are kept, then "Model" does not fit the
    ''' remaining 2 characters, so the result is "C:\Data\Projects\...\file.xyz".
    ''' </summary>
    Public Shared Function ShortenFileName(ByRef FullName As String) As String

        Dim Shortfile As String
        Dim FolderTotal As Integer
        Dim CharPlace As Integer
        Dim DirectoryName As String
        Dim PathLen As Integer
        Dim Root As String
        Dim n As Integer

        If Len(FullName) <= 30 Then
            ShortenFileName = FullName : Exit Function
        End If

        'Count number of \
        FolderTotal = 0
        For n = 1 To Len(FullName)   'Count how many \
            If Mid(FullName, n, 1) = Chr(92) Then FolderTotal = FolderTotal + 1
        Next n

        If FolderTotal = 1 Then 'May be problem - filename too long
            ShortenFileName = FullName : Exit Function
        ElseIf Mid(FullName, 1, 2) = "\\" Then
            CharPlace = 2
        Else
            CharPlace = 1
        End If

        'Get end file name
        Root = ExtractString(FullName & Chr(92), FolderTotal, Chr(92))
        ' The limit is 23 characters for a drive path and 24 for a UNC path. Over it, only the
        ' prefix, "...\" and the file name are returned.
        If Len(Root) > 30 - (8 - CharPlace) Then  'Only file name is too long
            ShortenFileName = Mid(FullName, 1, 4 - CharPlace) & "...\" & Root
            Exit Function
        End If

        'Get beginning of file path
        Shortfile = Mid(FullName, 1, 4 - CharPlace)

        PathLen = 30 - Len(Root) - (8 - CharPlace)
        For n = CharPlace To FolderTotal - 1
            DirectoryName = ExtractString(FullName, n, Chr(92))
            If Len(DirectoryName) < PathLen Then
                Shortfile = Shortfile & DirectoryName & Chr(92)
                ' The budget is recomputed from what has been built so far, reserving 3 characters
                ' for a possible "...\".
                PathLen = 30 - Len(Shortfile) - Len(Root) - 3
            Else
                Shortfile = Shortfile & "...\"
                Exit For
            End If
        Next n
        Shortfile = Shortfile & Root
        ShortenFileName = Shortfile
    End Function
    ''' <summary>
    ''' Returns the text between the nth and (n+1)th occurrences of Ch; for example, ("a\b\c", 1,
    ''' "\") gives "b". If Ch occurs fewer than n+1 times, or n is 0 or less, the result is empty.
    ''' Positions are 1-based, as with Mid.
    ''' </summary>
    Public Shared Function ExtractString(ByRef XString As String, ByRef n As Integer, ByRef Ch As String) As String
        Dim nCount As Integer
        Dim i As Integer, j As Integer
        Dim TempString As String
        Dim m As Integer

        nCount = 0
        j = Len(XString)
        For i = 1 To j
            TempString = Mid(XString, i, 1)
            If TempString = Ch Then
                nCount = nCount + 1
                If nCount = n Then
                    For m = i + 1 To j
                        TempString = Mid(XString, m, 1)
                        If TempString = Ch Then
                            ExtractString = Mid(XString, i + 1, m - i - 1)
                            Exit Function
                        End If
                    Next m
                End If
            End If
        Next i
        ExtractString = ""
    End Function

End Class
End Namespace
