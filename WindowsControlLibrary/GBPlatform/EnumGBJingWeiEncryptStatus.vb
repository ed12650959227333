' Coordinate encryption bit: 0 means plain and 1 means encrypted.
Namespace GBPlatform
Public Enum EnumGBJingWeiEncryptStatus As Byte
    经纬度未加密 = 0
    经纬度已加密 = 1
End Enum
End Namespace
