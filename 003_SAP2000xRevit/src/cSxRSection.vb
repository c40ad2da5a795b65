''' <summary>
''' Reads frame section data from SAP2000 through PropFrame with two functions per shape. The
''' MatFromSAP functions return the material name, or Nothing on a nonzero status. The DimsFromSAP
''' functions fill ByRef dimensions and return True on success. Outputs a caller doesn't need, such
''' as color and notes, go into locals and are discarded. PairStrings holds one mapping entry, and
''' SectionMappings, keyed by original section name, lets MapSection record a replacement name with
''' an optional catalog and IsSectionMapped look it up.
''' </summary>
Public Structure PairStrings
	Public string1 As String
	Public string2 As String
	Public Sub New(ByVal s1 As String, ByVal s2 As String)
		string1 = s1
		string2 = s2
	End Sub
End Structure

''' <summary>
''' Every member is Shared, so SectionMappings is a single table for the whole application domain.
''' </summary>
Public Class cSxRSection
	''' <summary>
	''' Keys ignore case, so 'W12X26' and 'w12x26' share one entry; string1 holds the replacement
	''' name and string2 the catalog.
	''' </summary>
	Public Shared SectionMappings As New SortedDictionary(Of String, PairStrings)(StringComparer.OrdinalIgnoreCase)

	''' <summary>
	''' Returns the angle's material name, or Nothing when GetAngle returns a nonzero status, which
	''' If treats as True; the dimensions it reads are discarded.
	''' </summary>
	Public Shared Function RetrieveAngleSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim angName As String
		angName = Nothing
		Dim material As String
		material = Nothing
		Dim t3 As Double
		t3 = 0
		Dim f As Integer
		Dim t2 As Double
		t2 = 0
		Dim tf As Double
		tf = 0
		Dim tw As Double
		tw = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetAngle(ProfileName, angName, material, t3, t2, tf, tw, propType, color, notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' Fills the caller's variables in GetAngle's order, depth then width then flange and web
	''' thickness, and returns True only for status 0.
	''' </summary>
	Public Shared Function RetrieveAngleSectionDimsFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByRef Depth As Double, ByRef Width As Double, ByRef FlangeThickness As Double, ByRef WebThickness As Double) As Boolean
		Dim angName As String
		angName = Nothing
		Dim MatNAme As String
		MatNAme = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		' VB identifiers ignore case, so PropType here is the local propType.
		f = s.PropFrame.GetAngle(ProfileName, angName, MatNAme, Depth, Width, FlangeThickness, WebThickness, PropType, color, notes)
		Return f = 0
	End Function

	''' <summary>
	''' Same pattern as the angle lookup, using GetChannel; Nothing signals a failed call.
	''' </summary>
	Public Shared Function RetrieveChannelSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim chanName As String
		chanName = Nothing
		Dim material As String
		material = Nothing
		Dim t3 As Double
		t3 = 0
		Dim t2 As Double
		t2 = 0
		Dim tf As Double
		tf = 0
		Dim tw As Double
		tw = 0
		Dim f As Integer
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetChannel(ProfileName, chanName, material, t3, t2, tf, tw, propType, color, notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' FlangeWidth receives the channel's second dimension; True only for status 0.
	''' </summary>
	Public Shared Function RetrieveChannelSectionDimsFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByRef Depth As Double, ByRef FlangeWidth As Double, ByRef FlangeThickness As Double, ByRef WebThickness As Double) As Boolean
		Dim NAme As String
		NAme = Nothing
		Dim MatNAme As String
		MatNAme = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetChannel(ProfileName, NAme, MatNAme, Depth, FlangeWidth, FlangeThickness, WebThickness, PropType, color, notes)
		Return f = 0
	End Function

	''' <summary>
	''' GetCircle yields one dimension, read into t3 and discarded; only the material is kept.
	''' </summary>
	Public Shared Function RetrieveCircleSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim material As String
		material = Nothing
		Dim name As String
		name = Nothing
		Dim t3 As Double
		t3 = 0
		Dim f As Integer
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetCircle(ProfileName, name, material, t3, PropType, Color, Notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' Diameter is written through GetCircle's single dimension output; True only for status 0.
	''' </summary>
	Public Shared Function RetrieveCircleSectionDiamFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByRef Diameter As Double) As Boolean
		Dim NAme As String
		NAme = Nothing
		Dim MatNAme As String
		MatNAme = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetCircle(ProfileName, NAme, MatNAme, Diameter, PropType, Color, Notes)
		Return f = 0
	End Function

	''' <summary>
	''' GetColdC reads one more dimension, r, than the channel call; all dimensions are discarded
	''' and only the material is returned.
	''' </summary>
	Public Shared Function RetrieveColdCSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim CSecName As String
		CSecName = Nothing
		Dim material As String
		material = Nothing
		Dim t3 As Double
		t3 = 0
		Dim t2 As Double
		t2 = 0
		Dim tf As Double
		tf = 0
		Dim tw As Double
		tw = 0
		Dim r As Double
		r = 0

		Dim f As Integer
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetColdC(ProfileName, CSecName, material, t3, t2, tf, tw, r, PropType, Color, Notes)
		If f Then
			Return Nothing
		End If
		Return material

	End Function

	''' <summary>
	''' GetColdZ also yields an angle value, discarded like the other dimensions.
	''' </summary>
	Public Shared Function RetrieveColdZSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim CSecName As String
		CSecName = Nothing
		Dim material As String
		material = Nothing
		Dim h As Double
		h = 0
		Dim t2 As Double
		t2 = 0
		Dim tf As Double
		tf = 0
		Dim tw As Double
		tw = 0
		Dim r As Double
		r = 0
		Dim angle As Double
		angle = 0

		Dim f As Integer
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetColdZ(ProfileName, CSecName, material, h, t2, tf, tw, r, angle, PropType, Color, Notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' material starts as an empty string, unlike most sibling lookups; a failed call still returns
	''' Nothing.
	''' </summary>
	Public Shared Function RetrieveDoubleAngleMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim name As String
		name = Nothing
		Dim material As String
		material = ""
		Dim t3 As Double
		t3 = 0
		Dim t2 As Double
		t2 = 0
		Dim tf As Double
		tf = 0
		Dim f As Integer
		Dim toClear As Double
		toClear = 0
		Dim bcl As Double
		bcl = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetDblAngle(ProfileName, name, material, t3, t2, tf, toClear, bcl, PropType, Color, Notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' Same shape as the double-angle lookup, using GetDblChannel with the same extra outputs
	''' toClear and bcl discarded.
	''' </summary>
	Public Shared Function RetrieveDoubleChannelMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim name As String
		name = Nothing
		Dim material As String
		material = ""
		Dim t3 As Double
		t3 = 0
		Dim t2 As Double
		t2 = 0
		Dim tf As Double
		tf = 0
		Dim f As Integer
		Dim toClear As Double
		toClear = 0
		Dim bcl As Double
		bcl = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetDblChannel(ProfileName, name, material, t3, t2, tf, toClear, bcl, PropType, Color, Notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' GetPipe yields two dimensions, t3 and tw, both discarded.
	''' </summary>
	Public Shared Function RetrievePipeSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim material As String
		material = Nothing
		Dim name As String
		name = Nothing
		Dim t3 As Double
		t3 = 0
		Dim tw As Double
		tw = 0

		Dim f As Integer
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetPipe(ProfileName, name, material, t3, tw, PropType, Color, Notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' Diameter receives the first dimension and Thickness the wall value; True only for status 0.
	''' </summary>
	Public Shared Function RetrievePipeSectionDimsFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByRef Diameter As Double, ByRef Thickness As Double) As Boolean
		Dim name As String
		name = Nothing
		Dim material As String
		material = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetPipe(ProfileName, name, material, Diameter, Thickness, PropType, Color, Notes)
		Return f = 0
	End Function

	''' <summary>
	''' GetISection also reports bottom flange values t2b and tfb, so the top and bottom flanges may
	''' differ; all of them are discarded here.
	''' </summary>
	Public Shared Function RetrieveISectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim t3 As Double
		t3 = 0
		Dim t2 As Double
		t2 = 0
		Dim tf As Double
		tf = 0
		Dim tw As Double
		tw = 0
		Dim t2b As Double
		t2b = 0
		Dim tfb As Double
		tfb = 0

		Dim isname As String
		isname = Nothing
		Dim material As String
		material = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetISection(ProfileName, isname, material, t3, t2, tf, tw, t2b, tfb, PropType, Color, Notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' The caller's argument order is not the call's: BottomFlangeWidth and BottmFlangeThickness
	''' come before WebThickness in this signature, but are passed after it into GetISection's t2b
	''' and tfb slots.
	''' </summary>
	Public Shared Function RetrieveISectionDimsFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByRef Depth As Double, ByRef FlangeWidth As Double, ByRef FlangeThickness As Double, ByRef BottomFlangeWidth As Double, ByRef BottmFlangeThickness As Double, ByRef WebThickness As Double) As Boolean
		Dim NAme As String
		NAme = Nothing
		Dim MatNAme As String
		MatNAme = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetISection(ProfileName, NAme, MatNAme, Depth, FlangeWidth, FlangeThickness, WebThickness, BottomFlangeWidth, BottmFlangeThickness, PropType, Color, Notes)
		Return f = 0
	End Function

	''' <summary>
	''' Rectangle lookup: height and width are read and discarded.
	''' </summary>
	Public Shared Function RetrieveRectangleSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim rectName As String
		rectName = Nothing
		Dim material As String
		material = Nothing
		Dim height As Double
		height = 0
		Dim width As Double
		width = 0
		Dim f As Integer
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetRectangle(ProfileName, rectName, material, height, width, propType, color, notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' depth and width are filled directly; True only for status 0.
	''' </summary>
	Public Shared Function RetrieveRectangleSectionDimsFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByRef depth As Double, ByRef width As Double) As Boolean
		Dim NAme As String
		NAme = Nothing
		Dim MatNAme As String
		MatNAme = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetRectangle(ProfileName, NAme, MatNAme, depth, width, PropType, Color, Notes)
		Return f = 0
	End Function

	''' <summary>
	''' Tee lookup follows the same pattern through GetTee.
	''' </summary>
	Public Shared Function RetrieveTeeSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim teeName As String
		teeName = Nothing
		Dim material As String
		material = Nothing
		Dim height As Double
		height = 0
		Dim width As Double
		width = 0
		Dim tf As Double
		tf = 0
		Dim tw As Double
		tw = 0
		Dim f As Integer
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetTee(ProfileName, teeName, material, height, width, tf, tw, propType, color, notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' Dimensions reach the caller in GetTee's order: depth, flange width, flange thickness, web
	''' thickness.
	''' </summary>
	Public Shared Function RetrieveTeeSectionDimsFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByRef Depth As Double, ByRef flangeWidth As Double, ByRef FlangeThickness As Double, ByRef WebThickness As Double) As Boolean
		Dim NAme As String
		NAme = Nothing
		Dim MatNAme As String
		MatNAme = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetTee(ProfileName, NAme, MatNAme, Depth, flangeWidth, FlangeThickness, WebThickness, PropType, Color, Notes)
		Return f = 0
	End Function

	''' <summary>
	''' Tube lookup follows the same pattern through GetTube.
	''' </summary>
	Public Shared Function RetrieveTubeSectionMatFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByVal ObjectName As String) As String
		Dim propType As Integer
		propType = 0
		Dim tubeName As String
		tubeName = Nothing
		Dim material As String
		material = Nothing
		Dim height As Double
		height = 0
		Dim width As Double
		width = 0
		Dim tf As Double
		tf = 0
		Dim tw As Double
		tw = 0
		Dim f As Integer
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		f = s.PropFrame.GetTube(ProfileName, tubeName, material, height, width, tf, tw, propType, color, notes)
		If f Then
			Return Nothing
		End If
		Return material
	End Function

	''' <summary>
	''' Fills tube dimensions into the caller's variables, with tf and tw in the same positions as
	''' in the API call; True only for status 0.
	''' </summary>
	Public Shared Function RetrieveTubeSectionDimsFromSAP(ByVal s As SAP2000v16.cSapModel, ByVal ProfileName As String, ByRef x As Double, ByRef y As Double, ByRef tf As Double, ByRef tw As Double) As Boolean
		Dim NAme As String
		NAme = Nothing
		Dim MatNAme As String
		MatNAme = Nothing
		Dim f As Integer
		Dim propType As Integer
		propType = 0
		Dim color As String
		color = Nothing
		Dim notes As String
		notes = Nothing
		' x and y are passed in swapped order: y receives the first dimension (height in
		' RetrieveTubeSectionMatFromSAP) and x the second (width).
		f = s.PropFrame.GetTube(ProfileName, NAme, MatNAme, y, x, tf, tw, propType, color, notes)
		Return f = 0
	End Function

	''' <summary>
	''' Returns the mapped name when origName has an entry whose catalog is empty or equals
	''' catalogName ignoring case, otherwise Nothing. After MapSection("B1", "X", "CatA"),
	''' IsSectionMapped("b1", "cata") gives "X" and IsSectionMapped("B1", "CatB") gives Nothing; had
	''' the catalog been empty, both would give "X".
	''' </summary>
	Public Shared Function IsSectionMapped(origName As String, catalogName As String) As String
		If Not SectionMappings.ContainsKey(origName) Then Return Nothing
		Dim AnswerPair As PairStrings = SectionMappings(origName)
		If String.IsNullOrEmpty(AnswerPair.string2) OrElse String.Compare(AnswerPair.string2, catalogName, True) = 0 Then Return AnswerPair.string1
		Return Nothing
	End Function

	''' <summary>
	''' Assigning through the indexer replaces any earlier mapping for the same name, ignoring case,
	''' instead of throwing on a duplicate key.
	''' </summary>
	Public Shared Sub MapSection(origName As String, newName As String, catalogName As String)
		SectionMappings(OrigName) = New PairStrings(newName, catalogName)
	End Sub
End Class
