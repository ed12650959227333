' Operation state: 0 means in service and 1 means stopped.
Namespace GBPlatform
Public Enum EnumGBYunYingStatus As Byte
    运营状态 = 0
    停运状态 = 1
End Enum
End Namespace
