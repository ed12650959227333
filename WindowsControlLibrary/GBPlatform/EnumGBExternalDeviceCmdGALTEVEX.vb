' Each reply code is its command code plus &H80; for example 远程调价下发 &H0A pairs with &H8A.
Namespace GBPlatform
Public Enum EnumGBExternalDeviceCmdGALTEVEX As UInt16
    计价器状态 = &H0
	计价器状态回复 = &H80
	司机签到 = &H1
	司机签到回复 = &H81
	单笔营运数据上报 = &H2
	单笔营运数据上报回复 = &H82
	单笔补偿营运数据上报 = &H3
	单笔补偿营运数据上报回复 = &H83
	远程调价下发 = &HA
	远程调价下发回复 = &H8A
End Enum
End Namespace
