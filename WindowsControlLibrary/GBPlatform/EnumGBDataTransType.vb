' Byte transparent-transfer type codes; the values are sparse (0, 11, 65, 66, 254).
Namespace GBPlatform
Public Enum EnumGBDataTransType As Byte
    GNSS模块详细定位数据 = 0
    道路运输证IC卡信息 = 11
    串口1透传 = 65
    串口2透传 = 66
    LED透传 = 254
End Enum
End Namespace
