' Intercom mode codes: open is 0, close is 1 and 服务到期 is 2.
Namespace GBPlatform
Public Enum EnumVoiceOpenCloseMode As Byte
    开启对讲 = 0
    关闭对讲 = 1
	服务到期 = 2
End Enum
End Namespace
