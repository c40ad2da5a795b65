' Reads cable objects from a SAP2000 model and turns each one into a cRvtLine stored in a
' cEXRFile. GetSAPCableObjectCoords fetches a cable's end points with the lower Z first, and both
' the level scan and the export use it. ExportSAPCableObjects walks the name list and shows
' progress in a check box. ExportSAPCableObject drops a cable that is degenerate or has no
' property, gives it a GUID when it has none, registers its material, section and levels, and
' appends it to f. Problems are reported through cEXRFile.AddExportWarning instead of being
' thrown.
Imports SAP2000v16
Imports System.Windows.Media

Friend Class cSxRCable
	''' <summary>
	''' The status from GetNameList is ignored; the result is whatever count it writes back,
	''' starting from 0.
	''' </summary>
	Public Shared Function CountSAPCableObjects(ByVal model As cSapModel, countBox As CheckBox) As Integer
		countBox.Text = "Counting Cable Elements"
		countBox.Enabled = True
		Dim numberCableObjs As Integer = 0
		Dim cableNames() As String = Nothing
		Dim returnedValue As Integer = model.CableObj.GetNameList(numberCableObjs, cableNames)
		Return numberCableObjs
	End Function

	''' <summary>
	''' Adds a level name for each distinct end elevation of each readable cable, keeps the highest
	''' Z in zMax and adds one to numberCableObjects per readable cable; cables whose points cannot
	''' be read are skipped after their warning.
	''' </summary>
	Public Shared Sub GetSAPCableOjbectLevels(ByVal model As cSapModel, levelNames As SortedDictionary(Of Double, String), ByVal isMetric As Boolean, ByRef zMax As Nullable(Of Double), ByRef numberCableObjects As Integer)
		Dim numberNames As Integer = 0
		Dim cableNames() As String = Nothing
		Dim returnedValue As Integer = model.CableObj.GetNameList(numberNames, cableNames)
		If cableNames Is Nothing Then Return
		For Each cableName As String In cableNames
			Dim pt1 As Media3D.Point3D
			Dim pt2 As Media3D.Point3D
			If GetSAPCableObjectCoords(model, cableName, pt1, pt2) Then
				' zMax may come in without a value, so the first readable cable seeds it from
				' pt1.Z; the Max against pt2.Z can then read Value directly.
				zMax = If(zMax.HasValue, Math.Max(zMax.Value, pt1.Z), pt1.Z)
				If Not levelNames.ContainsKey(pt1.Z) Then levelNames.Add(pt1.Z, cRvtLevel.MakeLevelName(pt1.Z, isMetric))
				zMax = Math.Max(zMax.Value, pt2.Z)
				If Not levelNames.ContainsKey(pt2.Z) Then levelNames.Add(pt2.Z, cRvtLevel.MakeLevelName(pt2.Z, isMetric))
				numberCableObjects += 1
			End If
		Next
	End Sub
	
	Public Shared Sub ExportSAPCableObjects(model As cSapModel, f As cEXRFile, countBox As CheckBox)
		countBox.Text = "Counting Cable Elements"
		countBox.Enabled = True
		Dim numberCableNames As Integer = 0
		Dim cableNames() As String = Nothing
		Dim returnValue As Integer = model.CableObj.GetNameList(numberCableNames, cableNames)
		
		' Possible things that can fail is obtaining the intital list of cable elements
		If returnValue <> 0 Or numberCableNames = 0 Or cableNames Is Nothing Then
			countBox.Text = "No Cable Elements"
			If returnValue <> 0 Then
				cEXRFile.AddExportWarning("Unable to get Cable Elements", "", Nothing, Nothing)
			End If
			Return
		End If
		
		Dim counter As Integer = 0
		For Each cableName As String In cableNames
			Dim LineSeg As ZENLELIXLineSeg = ExportSAPCableObject(model, f, cableName)
			counter += 1
			' Progress text changes on the first cable, on every counterFrequency-th cable and on
			' the last; with a frequency of 100 and 250 cables it shows 1, 100, 200 and 250.
			If counter = 1 Or counter Mod ImportForm.counterFrequency = 0 Or counter = numberCableNames Then
				countBox.Text = counter.ToString & " Cable Elements"
				countBox.Refresh()
			End If
		Next
	End Sub

	''' <summary>
	''' Returns the segment between the ordered end points, or Nothing when the cable is skipped or
	''' any step throws; only accepted cables reach f.
	''' </summary>
	Public Shared Function ExportSAPCableObject(ByVal model As cSapModel, ByVal f As cEXRFile, ByVal name As String) As ZENLELIXLineSeg
		Try
			Dim pt1 As Media3D.Point3D
			Dim pt2 As Media3D.Point3D
			' Cables whose two ends compare equal are dropped without a warning.
			If Not GetSAPCableObjectCoords(model, name, pt1, pt2) OrElse Point3DCompare.SharedCompare(pt1, pt2, -1) = 0 Then Return Nothing
			Dim returnValue As Integer
			Dim foundGUID As Boolean = False
			Dim guidString As String = ""
			returnValue = model.CableObj.GetGUID(name, guidString)
			' A nonzero status converts to True; then a new GUID is generated and written back,
			' and it is used for the Revit line even if SetGUID fails.
			If returnValue OrElse String.IsNullOrEmpty(guidString) Then
				Dim newID As Guid
				newID = System.Guid.NewGuid
				guidString = newID.ToString
				returnValue = model.CableObj.SetGUID(name, guidString)
				If returnValue Then
					cEXRFile.AddExportWarning("Unable to set Cable Element Guid ", name, pt1, pt2)
				End If
			End If


			Dim isXElement As Boolean = False

			Dim LocalAxis2() As Double
			Dim LocalAxis3() As Double
			Dim a(2) As Double
			a(0) = 0
			a(1) = 0
			a(2) = 0
			LocalAxis2 = a
			Dim b(2) As Double
			b(0) = 0
			b(1) = 0
			b(2) = 0
			LocalAxis3 = b

			Dim idxEnd1(5) As Boolean
			Dim valEnd1(5) As Double
			Dim idxEnd2(5) As Boolean
			Dim valEnd2(5) As Double


			' Find section properties

			Dim Area As Double
			Area = 0.0
			Dim ssName As String
			ssName = ""
			' An empty result means the property name could not be read; ssName receives the
			' material name and Area the section area.
			Dim propName As String = GetSAPCableSectionName(model, name, ssName, Area)

			If String.IsNullOrEmpty(propName) Then
				cEXRFile.AddExportWarning("Omitted Cable Element with unknown properties", name, pt1, pt2)
				Return Nothing
			End If
			' The comparison ignores case, so 'none' and 'NONE' are omitted too.
			If String.Compare(propName, "None", True) = 0 Then
				cEXRFile.AddExportWarning("Omitted Cable Element with None properties", name, pt1, pt2)
				Return Nothing
			End If

			Dim propType As SAP2000v16.eFramePropType
			propType = Nothing

			If String.IsNullOrEmpty(ssName) Then
				cEXRFile.AddExportWarning("Omitted Cable Element with properties " & Trim(propName) & " and unknown material", name, pt1, pt2)
				Return Nothing
			End If
			If String.Compare(ssName, "None", True) = 0 Then
				cEXRFile.AddExportWarning("Omitted Cable Element with None material", name, pt1, pt2)
				Return Nothing
			End If
			Dim myMatProp As eMatType
			Dim matType As Integer
			myMatProp = eMatType.MATERIAL_NODESIGN
			matType = cRvtMaterial.ProvideNo(model, ssName, f, myMatProp)


			Dim sec As cRvtSection
			sec = New cRvtSection
			sec.InitializeCable(propName, matType, Area)

			pt1.Z = cRvtLevel.RegisterLevel(pt1.Z)
			pt2.Z = cRvtLevel.RegisterLevel(pt2.Z)
			Dim Roll As Double
			Roll = 0
			Dim RevitObject As cRvtLine
			RevitObject = New cRvtLine
			Dim myFileType As Integer
			myFileType = kExportFile.cable
			RevitObject.Initialize(name, guidString, -1, pt1, pt2, Roll, idxEnd1, idxEnd2, sec, matType, myFileType)

			' Slots are filled from index 1: the count is incremented first and then used as the
			' index, and LineObjectNo stores that same index.
			f.NumberRevitLines += 1
			f.RevitLines(f.NumberRevitLines) = RevitObject
			f.LineObjectNo(f.NumberRevitLines) = f.NumberRevitLines
			Return New ZENLELIXLineSeg(pt1, pt2)
		Catch ex As System.Exception
			cEXRFile.AddExportWarning("Unable to export Cable Element due to " & ex.Message, name, Nothing, Nothing)
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Returns the cable's property name, or an empty string when GetProperty fails or the name is
	''' blank or whitespace; the status of GetProp is not checked, so callers test matName
	''' themselves.
	''' </summary>
	Public Shared Function GetSAPCableSectionName(model As cSapModel, name As String, ByRef matName As String, ByRef Area As Double) As String
		Dim propName As String = ""
		Dim returnValue As Integer = model.CableObj.GetProperty(name, propName)
		If returnValue Or String.IsNullOrEmpty(propName) Or String.IsNullOrEmpty(Trim(propName)) Then Return ""
		Dim Color As Integer = 0
		Dim FileName As String = Nothing
		Dim Notes As String = Nothing
		returnValue = model.PropCable.GetProp(propName, matName, Area, Color, FileName, Notes)
		Return propName
	End Function

	''' <summary>
	''' Returns False with a warning at the first failing API call. pt1 is made the lower end: ends
	''' read at Z 10 and Z 3 come back as pt1.Z 3 and pt2.Z 10 with swapped True, and equal Z keeps
	''' SAP's order.
	''' </summary>
	Public Shared Function GetSAPCableObjectCoords(model As cSapModel, name As String, ByRef pt1 As Media3D.Point3D, ByRef pt2 As Media3D.Point3D, Optional ByRef swapped As Boolean = False) As Boolean
		Dim p1Name As String = Nothing
		Dim p2Name As String = Nothing
		Dim r As Integer = model.CableObj.GetPoints(name, p1Name, p2Name)
		If r Then
			cEXRFile.AddExportWarning("Unable to get Cable Element point names", name, Nothing, Nothing)
			Return False
		End If
		r = model.PointObj.GetCoordCartesian(p1Name, pt1.X, pt1.Y, pt1.Z)
		If r Then
			cEXRFile.AddExportWarning("Unable to get Point Object coordinates", p1Name, Nothing, Nothing)
			Return False
		End If
		r = model.PointObj.GetCoordCartesian(p2Name, pt2.X, pt2.Y, pt2.Z)
		If r Then
			cEXRFile.AddExportWarning("Unable to get Point Object coordinates", p2Name, Nothing, Nothing)
			Return False
		End If
		swapped = pt2.Z < pt1.Z
		If swapped Then
			Dim mid As Media3D.Point3D
			mid = pt2
			pt2 = pt1
			pt1 = mid
		End If
		Return True
	End Function
End Class
