''' <summary>
''' Members carry no explicit values, so each takes its position in the declaration: 紧急报警信息 is 0 and
''' 摄像机报警 is 62, as the summaries record. Inserting, removing or reordering a member renumbers every
''' member after it and leaves those summaries wrong. The highest value is 62, so a flag word that
''' gives each member one bit by shifting 1 left by its value needs 64 bits. A 32-bit Integer holds
''' only members 0 to 31, and 偷油报警 (31) is the last that fits.
''' </summary>
Public Enum EnumAlertBit As Integer
    ''' <summary>
    ''' 0
    ''' </summary>
    紧急报警信息
    ''' <summary>
    ''' 1
    ''' </summary>
    非法启动报警
    ''' <summary>
    ''' 2
    ''' </summary>
    超速报警
    ''' <summary>
    ''' 3
    ''' </summary>
    疲劳驾驶报警
    ''' <summary>
    ''' 4
    ''' </summary>
    超载报警
    ''' <summary>
    ''' 5
    ''' </summary>
    停车报警
    ''' <summary>
    ''' 6
    ''' </summary>
    欠压报警
    ''' <summary>
    ''' 7
    ''' </summary>
    断电报警
    ''' <summary>
    ''' 8
    ''' </summary>
    过压报警
    ''' <summary>
    ''' 9
    ''' </summary>
    网关报警
    ''' <summary>
    ''' 10
    ''' </summary>
    越界报警
    ''' <summary>
    ''' 11
    ''' </summary>
    震动报警
    ''' <summary>
    ''' 12
    ''' </summary>
    入界报警
    ''' <summary>
    ''' 13
    ''' </summary>
    路线偏离报警
    ''' <summary>
    ''' 14
    ''' </summary>
    非法开门
    ''' <summary>
    ''' 15
    ''' </summary>
    Gps短路
    ''' <summary>
    ''' 16
    ''' </summary>
    Gps开路
    ''' <summary>
    ''' 17
    ''' </summary>
    Acc断
    ''' <summary>
    ''' 18
    ''' </summary>
    油电断报警
    ''' <summary>
    ''' 19
    ''' </summary>
    停车超时报警
    ''' <summary>
    ''' 20
    ''' </summary>
    GSM漫游报警
    ''' <summary>
    ''' 21
    ''' </summary>
    怠速报警
    ''' <summary>
    ''' 22
    ''' </summary>
    Acc线故障
    ''' <summary>
    ''' 23
    ''' </summary>
    非法移动报警
    ''' <summary>
    ''' 24
    ''' </summary>
    限制时段报警
    ''' <summary>
    ''' 25
    ''' </summary>
    劫持报警
    ''' <summary>
    ''' 26
    ''' </summary>
    断线报警
    ''' <summary>
    ''' 27
    ''' </summary>
    准备断油电
    ''' <summary>
    ''' 28
    ''' </summary>
    喇叭开
    ''' <summary>
    ''' 29
    ''' </summary>
    终端布防
    ''' <summary>
    ''' 30
    ''' </summary>
    温度报警
    ''' <summary>
    ''' 31
    ''' </summary>
    偷油报警
    ''' <summary>
    ''' 32
    ''' </summary>
    手柄故障
    ''' <summary>
    ''' 33
    ''' </summary>
    卸料报警
    ''' <summary>
    ''' 34
    ''' </summary>
    开车不落斗报警
    ''' <summary>
    ''' 35
    ''' </summary>
    驾驶超时报警
    ''' <summary>
    ''' 36
    ''' </summary>
    进站提示
    ''' <summary>
    ''' 37
    ''' </summary>
    出站提示
    ''' <summary>
    ''' 38
    ''' </summary>
    电瓶拆除报警
    ''' <summary>
    ''' 39
    ''' </summary>
    警笛
    ''' <summary>
    ''' 40
    ''' </summary>
    警灯
    ''' <summary>
    ''' 41
    ''' </summary>
    回油报警
    ''' <summary>
    ''' 42
    ''' </summary>
    GNSS或GPS模块故障
    ''' <summary>
    ''' 43
    ''' </summary>
    进出区域报警
    ''' <summary>
    ''' 44
    ''' </summary>
    摄像头故障
    ''' <summary>
    ''' 45
    ''' </summary>
    天然气报警
    ''' <summary>
    ''' 46
    ''' </summary>
    通信故障报警
    ''' <summary>
    ''' 47
    ''' </summary>
    终端故障
    ''' <summary>
    ''' 48
    ''' </summary>
    传感器故障
    ''' <summary>
    ''' 49
    ''' </summary>
    封存报警
    ''' <summary>
    ''' 50
    ''' </summary>
    解封报警
    ''' <summary>
    ''' 51
    ''' </summary>
    碰撞报警
    ''' <summary>
    ''' 52
    ''' </summary>
    侧翻报警
    ''' <summary>
    ''' 53
    ''' </summary>
    加油提示
    ''' <summary>
    ''' 54
    ''' </summary>
    非法拆除报警
    ''' <summary>
    ''' 55
    ''' </summary>
    长时间无数据报警
    ''' <summary>
    ''' 56
    ''' </summary>
    桶满报警
    ''' <summary>
    ''' 57
    ''' </summary>
    桶倾报警
    ''' <summary>
    ''' 58
    ''' </summary>
    压缩箱满报警
    ''' <summary>
    ''' 59
    ''' </summary>
    sd卡异常报警
    ''' <summary>
    ''' 60
    ''' </summary>
    sd卡满报警
    ''' <summary>
    ''' 61
    ''' </summary>
    派车未执行报警
    ''' <summary>
    ''' 62
    ''' </summary>
    摄像机报警
End Enum
