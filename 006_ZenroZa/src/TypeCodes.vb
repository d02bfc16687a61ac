''' <summary>
''' Type codes of configurable items and table axes. 30 to 33 show a value with 0 to 3 decimals (see
''' DisplayHelper.GetDisplayString); 86 is an output number, shown as "None", "Output 1" and so on.
''' </summary>
Public Enum CONFIGURABLE_TYPE As UShort
    UINT8 = 30
    UINT8TENTHS = 31
    UINT8HUNDREDTHS = 32
    UINT8THOUSANDTHS = 33
    VMM_TYPEOUTPUT = 86
End Enum

''' <summary>
''' The units of a raw map axis, as the gear map comments name the 30 to 33 codes.
''' </summary>
Public Enum RawUnits_t As UShort
    PHYSAL_UNIT_NONE = 30
    PHYSAL_UNIT_TIMES_TEN = 31
End Enum
