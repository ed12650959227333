' Fix state bit: 0 means not located and 1 means located.
Namespace GBPlatform
Public Enum EnumGBPosStatus As Byte
    未定位 = 0
    已定位 = 1
End Enum
End Namespace
