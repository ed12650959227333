' Trigger kinds with implicit Byte values 0 to 3, in declaration order.
Namespace GBPlatform
Public Enum EnumActionType As Byte
    平台下发指令
    定时动作
    抢劫报警触发
    碰撞侧翻报警触发
End Enum
End Namespace
