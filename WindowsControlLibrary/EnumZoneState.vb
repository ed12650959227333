''' <summary>
''' Serializable zone states. The values skip from 4 to 99 and 10, so the states are not a
''' contiguous range.
''' </summary>
<Serializable()>
Public Enum EnumZoneState As Byte
    入区域 = 0
    出区域 = 1
    重置 = 2
    '10 进出区域
    可能错误 = 3
    错误 = 4
    未知 = 99
    进出区域 = 10
End Enum
