' Fuel line state: 0 means normal and 1 means cut.
Namespace GBPlatform
Public Enum EnumGBYouLuStatus As Byte
    车辆油路正常 = 0
    车辆油路断开 = 1
End Enum
End Namespace
