' Device execution result: &H90 means correct and &HFF means error.
Namespace GBPlatform
Public Enum EnumGBExternalDeviceResult As Byte
    执行正确 = &H90
    执行错误 = &HFF
End Enum
End Namespace
