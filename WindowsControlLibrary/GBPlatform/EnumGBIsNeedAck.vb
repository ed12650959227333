' Acknowledgement requirement: 0 means none is needed and 1 means one is required.
Namespace GBPlatform
Public Enum EnumGBIsNeedAck As Int32
    不用确认 = 0
    需要确认 = 1
End Enum
End Namespace
