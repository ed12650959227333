' Dispatch kinds with Byte values 0 to 4, where 0 is unknown.
Namespace ZenriRen
Public Enum EnumZenriRenDispatcher_type As Byte
    未知 = 0
    出厂业务调度 = 1
    入厂零担调度 = 2
    非物流派车 = 3
    其它 = 4
End Enum
End Namespace
