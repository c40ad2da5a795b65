' Caches SAP2000 point objects by coordinate in shared dictionaries ordered by Point3DCompare.
' Provide creates a point in the model only when no cached key compares equal. FindWithTol scans
' the cached keys with a tolerance chosen by the caller.
Imports SAP2000v16

Class cSxRPoint
    Public Shared mSAPPointNames As New SortedDictionary(Of Media3D.Point3D, String)(New Point3DCompare(-1))
	Public Shared mSAPPointCoords As New SortedDictionary(Of Media3D.Point3D, Media3D.Point3D)(New Point3DCompare(-1))

	Public Shared Function Provide(pt As Media3D.Point3D, descrName As String, model As SAP2000v16.cSapModel, Id As Integer) As String
		If mSAPPointNames.ContainsKey(pt) Then
			Return mSAPPointNames(pt)
		End If
		Dim TempName As String = Nothing
		Dim r As Integer = model.PointObj.AddCartesian(pt.X, pt.Y, pt.Z, TempName, descrName)
		' Failures are not cached, so a later call for the same point tries again.
		If r Then
			cEXRFile.AddWarning(String.Format("Unable to create Point Object at {0:F2}, {1:F2}, {2:F2}", pt.X, pt.Y, pt.Z), Id, Nothing, Nothing, Nothing)
			Return Nothing
		End If
		mSAPPointNames(pt) = TempName
		mSAPPointCoords(pt) = pt
		Return TempName
	End Function

	Public Shared Function FindWithTol(pt As Media3D.Point3D, tol As Double, ByRef ptAnswer As Media3D.Point3D) As String
		Try
			Dim plist = mSAPPointNames.Keys
			' First throws when nothing matches, and the catch turns that into Nothing; the scan
			' runs in key order, so the lowest matching key wins.
			ptAnswer = plist.AsEnumerable.First(Function(current) Point3DCompare.SharedCompare(current, pt, tol) = 0)
			Return mSAPPointNames(ptAnswer)
		Catch ex As exception
			Return Nothing
		End Try
	End Function

End Class
