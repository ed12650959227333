Namespace GBPlatform
''' <summary>
''' Sparse codes 0, 1, 12 and 52; values in between are not members.
''' </summary>
Public Enum EnumUpdateModule As Int32
    终端 = 0
    传感器 = 1
    道路运输证IC卡读卡器 = 12
    北斗卫星定位模块 = 52
End Enum
End Namespace
