''' <summary>
''' Kind of SAP2000 object a line stands for. cRvtLine.Initialize takes the value as the cardinal
''' point of the line, so it is the centroid (10), the one SetLineObjectOffsets falls back to.
''' </summary>
Friend Enum SAPtypes
    SAPFrameSect = 10
End Enum

''' <summary>
''' Kind of object written to the exchange file; like SAPtypes, its value is a cardinal point.
''' </summary>
Friend Enum kExportFile
    cable = 10
End Enum
