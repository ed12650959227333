' Latitude hemisphere bit: 0 is north and 1 is south.
Namespace GBPlatform
Public Enum EnumGBWeiduStatus As Byte
    北纬 = 0
    南纬 = 1
End Enum
End Namespace
