' Intercom command result: 0 is success, and 1 to 4 are failure variants.
Namespace GBPlatform
Public Enum EnumVoiceSubCmdResult As Byte
    成功 = 0
    失败 = 1
    失败_频道号超出指定范围 = 2
    失败_终端未处于0频道 = 3
    失败_其他原因 = 4
End Enum
End Namespace
