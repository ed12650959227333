' Receipt result codes: 0 is success and 1 and 2 are failures.
Namespace GBPlatform
Public Enum EnumGBExternalDeviceResultGALTEVEX As Byte
    接收成功 = 0
    校验失败 = 1
    其他错误 = 2
End Enum
End Namespace
