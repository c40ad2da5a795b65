' Small shared helpers: an English plural suffix, a chooser by longest case-insensitive common
' prefix, and a read-only check on a directory's attributes.
Imports System.IO
Public Class cSxRUtil
	''' <summary>
	''' Returns "s" for any count except 1, including 0.
	''' </summary>
	Public Shared Function PluralSuffix(ByVal n As Integer) As String
		If n <> 1 Then
			Return "s"
		End If
		Return ""
	End Function

	''' <summary>
	''' Returns the index of the choice that shares the longest case-insensitive prefix with inStr;
	''' ties keep the earlier choice, and -1 means no choice shares even its first character. "COL"
	''' against {"BEAM","COLUMN","COLD"} gives 1.
	''' </summary>
	Public Shared Function IndexOfBestMatch(ByVal inStr As String, ByVal choices() As String) As Integer
		Dim indexAnswer As Integer
		indexAnswer = -1
		Dim numMatch As Integer
		numMatch = 0
		Dim ichoice As Integer
		For ichoice = 0 To choices.Count - 1
			'count number of match char from start of string
			Dim nMatch As Integer
			nMatch = 0
			Dim i As Integer
			For i = 0 To Math.Min(inStr.Length - 1, choices(ichoice).Length - 1)
				If Char.ToUpper(inStr.Chars(i)) <> Char.ToUpper(choices(ichoice).Chars(i)) Then
					Exit For
				Else
					nMatch = nMatch + 1
				End If
			Next i

			If nMatch > numMatch Then                       'if this is best choice so far
				indexAnswer = ichoice               'return its index
				numMatch = nMatch
			End If
		Next ichoice

		Return indexAnswer
	End Function


	Public Shared Function IsReadOnlyDirectory(dirname As String) As Boolean
		Dim di As DirectoryInfo
		di = My.Computer.FileSystem.GetDirectoryInfo(dirname)
		Dim att As System.IO.FileAttributes
		att = di.Attributes
		Return ((di.Attributes) And System.IO.FileAttributes.ReadOnly) > 0

	End Function
End Class
