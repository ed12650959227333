' Extended advertising property IDs start at 1, so zero is not a member.
Namespace GBPlatform
Public Enum EnumAdvExtProperty As Byte
    存储位置 = 1
    提示信息播放间隔 = 2
    提示信息播放次数 = 3
End Enum
End Namespace
