' Longitude hemisphere bit: 0 is east and 1 is west.
Namespace GBPlatform
Public Enum EnumGBJingDuStatus As Byte
    东经 = 0
    西经 = 1
End Enum
End Namespace
