' UInt16 meter command codes; they are sparse, from &H0 up to &HF2.
Namespace GBPlatform
Public Enum EnumGBExternalDeviceCmd As UInt16
    计价器状态查询指令 = &H0
	运价参数查询指令 = &H4
	单次营运开始通知指令 = &HE7
	单次营运结束后营运数据发送指令 = &HE8
	计价器营运数据补传指令 = &HF2
End Enum
End Namespace
