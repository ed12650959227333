' Vehicle circuit state: 0 means normal and 1 means disconnected.
Namespace GBPlatform
Public Enum EnumGBDianLuStatus As Byte
    车辆电路正常 = 0
    车辆电路断开 = 1
End Enum
End Namespace
