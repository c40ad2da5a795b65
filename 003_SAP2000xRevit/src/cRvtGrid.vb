''' <summary>
''' A grid line of the exchange file, from (x1, y1) to (x2, y2) in plan. Only read and written.
''' </summary>
Friend Structure cRvtGrid
    Public GUIDS As StrGUIDS
    Public ID As Integer
    Public Name As String
    Public x1, y1, x2, y2 As Double
End Structure

''' <summary>
''' An arc of the exchange file: center, radius and start and end angles (radians) in plan at
''' elevation z. Only read and written.
''' </summary>
Friend Structure rvtArcs
    Public ID As Integer
    Public xCenter, yCenter, z As Double
    Public Radius As Double
    Public StartAngle, EndAngle As Double
End Structure
