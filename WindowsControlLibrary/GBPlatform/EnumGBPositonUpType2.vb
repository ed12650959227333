' Report scheme basis: ACC alone (0), or login plus ACC (1).
Namespace GBPlatform
Public Enum EnumGBPositonUpType2 As Integer
    根据ACC状态 = 0
    根据登录状态和ACC状态 = 1
End Enum
End Namespace
