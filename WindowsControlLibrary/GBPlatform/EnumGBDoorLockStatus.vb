' Door lock state: 0 means unlocked and 1 means locked.
Namespace GBPlatform
Public Enum EnumGBDoorLockStatus As Byte
    车门解锁 = 0
    车门加锁 = 1
End Enum
End Namespace
