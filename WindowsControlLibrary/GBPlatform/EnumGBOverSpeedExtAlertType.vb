' Overspeed location kinds: 0 means no specific place, and 1 to 4 are area or segment shapes.
Namespace GBPlatform
Public Enum EnumGBOverSpeedExtAlertType As Byte
    无特定位置 = 0
    圆形区域 = 1
    矩形区域 = 2
    多边形区域 = 3
    路段 = 4
End Enum
End Namespace
