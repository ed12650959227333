' Report strategy: by time (0), by distance (1) or by both (2).
Namespace GBPlatform
Public Enum EnumGBPositonUpType As Integer
    定时汇报 = 0
    定距汇报 = 1
    定时和定距汇报 = 2
End Enum
End Namespace
