' Advertising content formats: TTS is 0, AMBE is 1 and 提示信息 is 2.
Namespace GBPlatform
Public Enum EnumAdvType As Byte
    TTS格式 = 0
    AMBE格式 = 1
    提示信息 = 2
End Enum
End Namespace
