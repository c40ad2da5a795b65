''' <summary>
''' The two identities of an exchanged object: the analysis program's and Revit's. Every record of
''' the exchange file starts with one.
''' </summary>
Friend Structure StrGUIDS
    Public ETABSGUID As String
    Public RevitGUID As String
End Structure

''' <summary>
''' A string written to the exchange file as a record of its own (the version text).
''' </summary>
Friend Structure strString
    Public textValue As String
End Structure
