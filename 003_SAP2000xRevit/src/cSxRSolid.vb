' Counts solid objects via SolidObj.GetNameList, returning the count it writes back, starting from
' zero.
Imports SAP2000v16
Public Class cSxRSolid
	Public Shared Function CoundSAPSolidObjects(ByVal model As cSapModel) As Integer
		Dim returnedValue As Integer
		Dim numberSolidObjs As Integer
		Dim solidNames As String()
		numberSolidObjs = 0
		solidNames = Nothing
		returnedValue = model.SolidObj.GetNameList(numberSolidObjs, solidNames)
		Return numberSolidObjs
	End Function
End Class
