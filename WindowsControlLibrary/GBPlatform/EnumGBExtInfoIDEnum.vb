' Int32 IDs for extra-information items. Hex and decimal literals are mixed and not in value
' order, so compare numerically: &HF is 15, &H10 is 16, &HE0 is 224 and &HE1 is 225.
Namespace GBPlatform
Public Enum EnumGBExtInfoIDEnum As Int32
    车表里程 = 1
    车表油量 = 2
    速度 = 3
    需要人工确认的事件 = 4
    保留 = 5
    百分比油耗 = &HF
    震动传感数据 = 8
    电量 = &H10
    超速报警附加信息 = &H11
    进出区域_路线报警附加信息 = &H12
    路段行驶时间不足或过长附加信息 = &H13
    '保留	22-255
    扩展车辆信号状态位 = &H25
    IO状态位 = &H2A
    模拟量 = &H2B
    无线通信网络信号强度 = &H30
    GNSS定位卫星数 = &H31
    锐明油量高度 = &HB0
    基站信息 = &HE1
    '225-255. 自定义
    后续扩展 = &HE0
    百分比重量信息 = 226
    压力信息 = 227
    空调信息扩展 = 228
    ''' <summary>
    ''' 235 equals &amp;HEB; 有为油量 below is 114 and sits far from the 224 to 255 block.
    ''' </summary>
    BSJ油量 = 235
    有为油量 = 114
    重量信息吨 = 252
    有为DVRSD卡检测 = 234
End Enum
End Namespace
