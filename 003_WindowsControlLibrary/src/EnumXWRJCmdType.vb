''' <summary>
''' Command types run from 1 to 5; zero is not a member.
''' </summary>
Public Enum EnumXWRJCmdType As Byte
    参数设置与参数查询 = 1
    定位监控 = 2
    调度 = 3
    安防 = 4
    摄像头控制与采集 = 5
End Enum
