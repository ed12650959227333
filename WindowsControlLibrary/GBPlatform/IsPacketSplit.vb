' Split marker: 0 means a single packet and 1 means a multi-packet message.
Namespace GBPlatform
Public Enum IsPacketSplit As Byte
    短消息不需分包 = 0
    长消息需分包 = 1
End Enum
End Namespace
