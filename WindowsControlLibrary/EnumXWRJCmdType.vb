''' <summary>
''' Command types run from 1 to 5; zero is not a member. 上传命令, 终端控制 and 升级命令 are kinds
''' GpsProtocolHandler reads whose codes the table does not give; they take 6 to 8.
''' </summary>
Public Enum EnumXWRJCmdType As Byte
    参数设置与参数查询 = 1
    定位监控 = 2
    调度 = 3
    安防 = 4
    摄像头控制与采集 = 5
    上传命令
    终端控制
    升级命令
End Enum
