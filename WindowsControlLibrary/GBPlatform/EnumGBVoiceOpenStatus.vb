' 开 is 0 and 关 is 1 here, the reverse of EnumGBACCStatus.
Namespace GBPlatform
Public Enum EnumGBVoiceOpenStatus As Byte
    开 = 0
    关 = 1
End Enum
End Namespace
