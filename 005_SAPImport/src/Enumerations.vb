''' <summary>
''' Defines the top-level enumerations for file formats, log message kinds, target programs, units
''' and section codes. Every one starts at 1 and counts up, so 0, which is the value of an unset
''' field, names no member.
''' </summary>
Public Enum FileType
    STRUCAD3D = 1
    RISA3D = 2
    STAAD = 3
    LandXML = 4
End Enum

Public Enum LogMessageType
    InformationMsg = 1
    WarningMsg = 2
    ErrorMsg = 3
    NotImportedMsg = 4
End Enum

Public Enum Program
    SAP2000 = 1
    ETABS = 2
    SAFE = 3
End Enum

Public Enum LengthUnit
    ''' <summary>
    ''' Counting from Inch = 1 makes Meter 9 and Kilometer 10, so a value of 0 is left free, and the
    ''' Uniti unit setters treat 0 as no value.
    ''' </summary>
    Inch = 1
    Foot
    Yard
    Mile
    USNauticalMile
    UKNauticalMile
    Millimeter
    Centimeter
    Meter
    Kilometer
End Enum

Public Enum ForceUnit
    Pound = 1
    Kip
    ThousandKip
    ShortTon
    Kilogram
    MegaKilogram
    MetricTonne
    Newton
    Kilonewton
    Meganewton
    MegaKilonewton
End Enum

Public Enum RotationUnit
    Radian = 1
    Degree
End Enum

Public Enum TemperatureUnit
    Fahrenheit = 1
    Centigrade
    Kelvin
End Enum

Public Enum TimeUnit
    Second = 1
    Minute
    Hour
    Day
    Week
End Enum

Public Enum SectionType
    WF = 1
    TUB
    BOX
    CHN
    DCH
    DCB
    ANG
    DAN
    PRI
    TEE
    CTB
    CON
    PLG
    RBM
    RBB
    TBM
    TBB
    COL
    REC
End Enum
