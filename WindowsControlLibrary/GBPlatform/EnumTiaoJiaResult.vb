' Fare adjustment outcome: 0 means success and 1 means failure.
Namespace GBPlatform
Public Enum EnumTiaoJiaResult As Byte
    调价成功 = 0
    调价失败 = 1
End Enum
End Namespace
