' Int32 packet header markers that distinguish success, failure and general packets.
Namespace TELVILIN
Public Enum EnumMagicCommand As Int32
    成功响应包 = &H20101104
	失败响应包 = &H19831204
	一般通讯包 = &H19830920
End Enum
End Namespace
