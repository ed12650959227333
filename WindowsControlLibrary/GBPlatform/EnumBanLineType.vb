' Passenger route classes 一 to 四 map to Byte codes 0 to 3.
Namespace GBPlatform
Public Enum EnumBanLineType As Byte
    一类客运班线 = 0
    二类客运班线 = 1
    三类客运班线 = 2
    四类客运班线 = 3
End Enum
End Namespace
