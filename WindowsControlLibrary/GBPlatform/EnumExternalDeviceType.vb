' Byte device type codes: 0 to 9 run contiguously, then jump to 16 and 17; 10 to 15 are not
' members.
Namespace GBPlatform
Public Enum EnumExternalDeviceType As Byte
    ISU = 0
	通信模块 = 1
	计价器 = 2
	出租汽车安全模块 = 3
	PSQ显示屏 = 4
	智能顶灯 = 5
	服务评价器_后排 = 6
	摄像装置 = 7
	卫星定位设备 = 8
	液晶LCD多媒体屏 = 9
	ISU人机交互设备 = 16
	服务评价器_前排 = 17
End Enum
End Namespace
