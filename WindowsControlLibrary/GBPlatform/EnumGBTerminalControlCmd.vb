' Terminal control commands run from 1 to 7; zero is not a member.
Namespace GBPlatform
Public Enum EnumGBTerminalControlCmd As Int32
    无线升级 = 1
    控制终端连接指定服务器 = 2
    终端关机 = 3
    终端复位 = 4
    终端恢复出厂设置 = 5
    关闭数据通信 = 6
    关闭所有无线通信 = 7
End Enum
End Namespace
