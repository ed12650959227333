''' <summary>
''' Defines the numeric codes used across the library: business and approval states, vehicle and map
''' symbol types, device and platform command identifiers, connection, database and query result
''' codes, and user login and rights values. The file holds only enumerations, with no methods or
''' shared state, so the numbers themselves are the contract whenever a value is stored, compared or
''' sent. The underlying types (Byte, Short, Integer, UInteger) cap each enum's range. A member
''' without an explicit value takes the previous value plus one, starting at zero, so inserting or
''' reordering members renumbers everything after them.
''' </summary>
Public Enum EnumCarBizCourseState As Short
    不流转 = -1
    未办理 = 0
    已办结 = 1
    在办 = 2
End Enum

''' <summary>
''' The values are not contiguous (0, 7, 99). Approval is 99 here but 3 in EnumCAR_BIZ_DONEState, so
''' a plain numeric cast between the two keeps only the meaning of 7.
''' </summary>
Public Enum EnumCarBizTodoState As Byte
    待审核_默认 = 0
    审核通过 = 99
    审批不同意 = 7
End Enum

''' <summary>
''' The codes have gaps (0–3, 7, 96, 99), so any new member placed between them needs an explicit
''' value, or it would take the previous value plus one and could clash.
''' </summary>
Public Enum EnumCarBusinessInfoState As Byte
    草稿 = 0
    待预审 = 1
    预审通过 = 2
    不予受理 = 3
    审批不同意 = 7
    退件 = 96
    正常办结 = 99
End Enum

''' <summary>
''' Integer-backed because values run past 255 up to 1001. The codes are sparse, so they cannot
''' index an array, and similarly named members such as the two ambulance entries are distinct
''' codes.
''' </summary>
Public Enum EnumCarTypeCn As Integer
    救护车2 = 36
    男人 = 40
    女人 = 41
    厢式货车 = 66
    翻斗车 = 69
    轿车 = 72
    摩托车 = 76
    警车1 = 77
    客车 = 79
    救护车1 = 81
    飞机 = 91
    轮船 = 97
    警车2 = 112
    通用车 = 121
    通用形状 = 217
    通用箭头 = 218
    水滴 = 219
    带A标识水滴 = 220
    带箭头圆点 = 221
    带黑点水滴 = 222
    图钉 = 223
    小水滴 = 224
    出租车 = 225
    作业车辆 = 250
    转运站 = 251
    垃圾箱 = 252
    公厕 = 253
    电动车 = 254
    灰土检测车 = 255
    天然气作业车辆 = 256
    摄像机 = 257
    租赁车 = 300
    报警点 = 310
    风车 = 311
    电机 = 312
    机舱变桨 = 313
    零担 = 314
    井盖 = 315
    倒运 = 317
    手机定位 = 400
    运营车辆 = 999
    运营车辆2 = 1000
    运营车辆3 = 1001
End Enum

''' <summary>
''' A checked tree node is a group when 0 and a vehicle when 1.
''' </summary>
Public Enum EnumCheckedNodeType As Integer
    group = 0
    vehicle = 1
End Enum

''' <summary>
''' Mobile carrier codes run 0–2.
''' </summary>
Public Enum EnumChinaTelcom As Byte
    移动 = 0
    联通 = 1
    电信 = 2
End Enum

''' <summary>
''' Sunday is 0 and Saturday is 6, the same order as System.DayOfWeek, so a cast maps directly; for
''' example, DayOfWeek.Wednesday (3) becomes 星期三 (3).
''' </summary>
Public Enum EnumChineseWeek As Byte
    星期天 = 0
    星期一 = 1
    星期二 = 2
    星期三 = 3
    星期四 = 4
    星期五 = 5
    星期六 = 6
End Enum

''' <summary>
''' Only 0 means success; 1–5 are distinct failure reasons, so test for equality with zero rather
''' than comparing ranges.
''' </summary>
Public Enum EnumClassCellIdLoc As Byte
    成功 = 0
    未传入参数_或传入的参数不完整 = 1
    传入参数格式不正确_必须为整数 = 2
    token密钥错误或无效 = 3
    未查询到结果 = 4
    当日接口调用次数超过所允许上限 = 5
End Enum

''' <summary>
''' A client logs in by user name (0) or by terminal number (1).
''' </summary>
Public Enum EnumClientLoginType As Byte
    用户名登陆 = 0
    终端号登陆 = 1
End Enum

''' <summary>
''' Report modes 0–4 select raw, weight, temperature, oil level or speed data.
''' </summary>
Public Enum EnumClientReportMode As Byte
    原始 = 0
    重量 = 1
    温度 = 2
    油量 = 3
    速度 = 4
End Enum

''' <summary>
''' &amp;H0 is plain zero, so an uninitialised value reads as 无.
''' </summary>
Public Enum EnumClientUserType As Byte
    无 = &H0 '普通
    汇联出租车 = 1
    出租车乘客 = 2
End Enum

''' <summary>
''' The values 0, 2 and 6 match the suffixes of EnumCmdCorrectTimeMode0, EnumCmdCorrectTimeMode2 and
''' EnumCmdCorrectTimeMode6, which hold the sub-operations for each of those modes.
''' </summary>
Public Enum EnumCmdCorrectTimeMode As Byte
    校时 = 0
    设置工作日作息时间表 = 2
    设置追踪器工作模式 = 6
    与服务器保持同步 = 9
End Enum

''' <summary>
''' Sub-operations for mode 校时 (0). Value 0 queries the time and 1 sets it.
''' </summary>
Public Enum EnumCmdCorrectTimeMode0 As Byte
    ''' <summary>
    ''' 回应
    ''' </summary>
    查询时间 = &H0
    校正时间 = &H1
    已定位 = &H2
End Enum

''' <summary>
''' Sub-operations for mode 2, the workday timetable. Value 0 reads the current settings back.
''' </summary>
Public Enum EnumCmdCorrectTimeMode2 As Byte
    ''' <summary>
    ''' 回应
    ''' </summary>
    查询设置 = &H0
    设置8种类型工作日的工作时间点 = &H1
    清除某类型工作日工作时间点 = &H2
End Enum

''' <summary>
''' Sub-operations for mode 6. Value 0 only reads the current mode, and 1–7 each select one tracker
''' mode.
''' </summary>
Public Enum EnumCmdCorrectTimeMode6 As Byte
    ''' <summary>
    ''' 用于读回当前设置的
    ''' </summary>
    虚拟设置_用于读回当前设置 = &H0
    设置追踪器为标准睡眠模式 = &H1
    设置追踪器为周期睡眠模式 = &H2
    设置追踪器为打盹模式 = &H3
    设置追踪器为正常模式 = &H4
    设置追踪器为警戒模式 = &H5
    设置追踪器为基站全速模式 = &H6
    设置追踪器为卫星全速模式 = &H7
End Enum

''' <summary>
''' The only members are 1 and 5, so an unassigned variable (0) matches neither.
''' </summary>
Public Enum EnumCmdCutMode As Integer
    切断 = 1
    恢复 = 5
End Enum

''' <summary>
''' Implicit values 0–5, in declaration order.
''' </summary>
Public Enum EnumComControlType As Byte
    东营流计量
    上海流量计
    设备一
    设备二
    设备三
    设备四
End Enum

''' <summary>
''' Integer command identifiers. The explicit codes run 1000–1088, an implicit run continues from
''' 1089, and a second explicit block starts at 1200.
''' </summary>
Public Enum EnumCommCmd As Integer

    ''' <summary>
    ''' The first command code is 1000, so no command uses the values 0–999.
    ''' </summary>
    cmdposition = 1000
    cmdoilom = 1001
    cmdcomctrl = 1002
    cmdinterval = 1003
    cmdupdate = 1004
    cmdaccalert = 1005
    cmdmodifyip = 1006
    cmdmodifyid = 1007
    cmdcancelalert = 1008
    cmdstopalert = 1009
    cmddltalert = 1010
    cmdlowspdalert = 1011
    cmdsendmsg = 1012
    cmddistance = 1013
    cmdsetdis = 1014
    cmdcut = 1015
    cmdoverspeed = 1016
    cmdostips = 1017
    cmdmodeselect = 1018
    cmdphoneset = 1019
    cmdledopenclose = 1020
    cmdledmsgboxdelete = 1021
    cmdledtime = 1022
    cmdledlight = 1023
    cmdledalert = 1024
    cmdoilset = 1025
    cmdlisten = 1026
    cmdoilalert = 1027
    cmdreset = 1028
    cmdquery = 1029
    cmdsleep = 1030
    cmdjzarea = 1031
    cmdtakephoto = 1032
    cmdatpopen = 1033
    cmdmsg = 1034
    cmdpos = 1035
    cmddfttts = 1036
    cmdbustts = 1037

    ''' <summary>
    ''' 设置油路液位信息;设置各通道液位上下限?0x1025 ?用于中转库设置液位上下限,便于触发是否需要抽油入库的事件. 
    ''' </summary>
    cmdcomoilset = 1038
    cmdvehicle = 1039
    cmdvinfo = 1040
    cmdipt = 1041
    cmdtmsg = 1042 '终端消息
    cmdtrackall = 1043
    cmdtrack = 1044
    cmdvtreport = 1045
    CmdDayReport = 1046
    CmdLookPhoto = 1047
    CmdMessages = 1048
    CmdMsgs = 1049
    CmdNormalAlertmsg = 1050
    CmdNAlertBatch = 1051
    CmdPtAlertMsg = 1052
    CmdLnAlertMsg = 1053
    CmdZoneAlertMsg = 1054
    CmdOprlog = 1055
    CmdOprlogNew = 1056
    CmdOilReport = 1057

    Cmdptdel = 1058
    Cmdlndel = 1059
    Cmdzonedel = 1060

    Cmdvmas_del = 1061
    Cmdvmas_end = 1062
    Cmdvmas_list = 1063

    Cmdsorttable = 1064

    Cmdlnsave = 1065
    Cmdlnzips = 1066

    Cmdlnzipsl_begin = 1067
    Cmdlnzipsl_list = 1068
    Cmdlnzipsl_end = 1069

    Cmdzonesave = 1070

    vehicletrAck = 1071

    Cmdtangci_save = 1072
    Cmdtangci_list = 1073
    Cmdtangci_sql = 1074
    Cmdtangci_details = 1075

    CmdCheLiangBaoYang = 1076

    CmdOfflineDownload = 1077
    CmdOfflineBatch = 1078


    cmdpostquery = 1079

    cmdAccReport = 1080
    cmdReport = 1081
    cmdphorpt = 1082
    cmdzar = 1083
    cmddriver = 1084
    cmddrlog = 1085
    cmdllj = 1086
    cmdvehdisrep = 1087
    cmdtransdata = 1088
    ''' <summary>
    ''' Implicit values start here at 1089 (one past cmdtransdata). Adding or moving a member
    ''' anywhere in this run shifts every later code up to cmdMutiDetailReport.
    ''' </summary>
    Cmdlnzipsl
    Cmdoilsub
    cmdtskrpt
    cmdoflc
    ''' <summary>
    ''' cmdNone is 1093, not 0, so an unassigned EnumCommCmd (0) is not cmdNone.
    ''' </summary>
    cmdNone
    cmdtmsgAck
    cmdtmsgKeyPress '终端按键
    cmdlastall
    cmdgdian
    cmdoknavi
    naviroute
    cmdpt
    cmdln
    cmdzone
    cmdgetip2ll
    cmdposxin
    cmdCorrectTime
    ''' <summary>
    ''' Last implicit code, 1106. The values 1107–1199 are unused before the next block.
    ''' </summary>
    cmdMutiDetailReport

    ''' <summary>
    ''' The value restarts explicitly at 1200, so growth of the implicit run above cannot collide
    ''' with it unless that run passes 1199.
    ''' </summary>
    cmdsetshakealert = 1200
    cmdctrequ = 1201
    cmdsetltinterval = 1202
    cmdVoiceModiLtnChn = 1203
    cmdVoiceModiSvr = 1204
    cmdVoiceModiLckSta = 1205
    cmdVoiceQryPara = 1206
    cmdVoiceModiSpkChn = 1207
    cmdVoiceAdv = 1208
    cmdVoiceOpenClose = 1209
    cmdInfoPoint = 1210
    ''' <summary>
    ''' Highest command code, 1211.
    ''' </summary>
    cmdTaxiFeeSet = 1211
End Enum

Public Enum EnumCompressMode As Byte
    非压缩 = 0
    压缩 = 1
End Enum

''' <summary>
''' The values 0–5 are just labels. Their numeric order says nothing about which state follows
''' which.
''' </summary>
Public Enum EnumConnectState As Integer
    正在连接 = 0
    已连接 = 1
    正在断开 = 2
    已断开 = 3
    无法连接 = 4
    正在监听 = 5
End Enum

''' <summary>
''' Byte codes 0–8 identify which kind of peer a connection belongs to.
''' </summary>
Public Enum EnumConnectType As Byte
    网关 = 0
    客户端 = 1
    通讯服务器 = 2
    报警服务器 = 3
    数据服务器 = 4
    google客户端 = 5
    mapx客户端 = 6
    地址服务器 = 7
    顶级地址服务器 = 8
End Enum

''' <summary>
''' Integer map-cursor modes 0–16, all explicit and contiguous.
''' </summary>
Public Enum EnumCursorType As Integer
    AddLine = 0
    AddZone = 1
    AddPoint = 2
    AddInfoPoint = 3
    SearchRect = 4
    Distance = 5
    NaviStartPoint = 6
    NaviEndPoint = 7
    Arrow = 8
    ''' <summary>
    ''' IsNothing is a real member with value 9. An unset cursor (0) is AddLine, not IsNothing.
    ''' </summary>
    IsNothing = 9
    ZoomIn = 10
    ZoomOut = 11
    Pan = 12
    SearchPasshere = 13
    CarStatus = 14
    OneKeyNavi = 15
    NaviRoute = 16
End Enum
''' <summary>
''' Same numbers as EnumDstObjectType: 0 none, 1 user, 2 group.
''' </summary>
Public Enum EnumDataTransType As Byte
    无 = 0
    转发给用户 = 1
    转发给分组 = 2
End Enum

''' <summary>
''' Positive means success, 0 means a query found nothing, and negatives are failures, so callers
''' can branch on sign. Integer-backed because of the negative codes, with -999 as the catch-all.
''' </summary>
Public Enum EnumDatabaseOprFaultResult As Integer
    成功 = 1          '插入,更新,删除都可以用1表示
    无结果 = 0        'Select means == 0 无结果
    打开数据库失败 = -1
    插入失败 = -2
    删除失败 = -3
    更新失败 = -4
    已存在 = -5
    无车辆信息 = -6
    意外失败 = -999
End Enum

''' <summary>
''' 更新-插入-删除
''' 更新数据库状态,注意现在的问题,如何控制同一图层的line,point,zone不会重复往Map上加.
''' </summary>
<Serializable()> _
Public Enum EnumDatabaseOprState As Byte
    更新
    添加
    删除
    未知
End Enum

''' <summary>
''' The first 23 members take implicit values 0–22; the values 23–44 are unused, and an explicit 45
''' restarts the sequence.
''' </summary>
Public Enum EnumDefaultTtsContent As Byte
    请注意_您的车已超速请减速行驶
    前方陡坡_请注意行车安全
    请注意_前方急转弯请减速行驶
    请注意_您的车已偏离正常行驶路线
    前方设有休息站请需要休息
    前方设有休息站有需要_请休息
    请注意_您的车在上一站休息时间不足
    您已偏离路线
    您的行驶速度过快
    您的行驶里程
    前方属危险路段_请小心行驶
    请保持车距
    前方弯道请慢行
    前方陡坡请小心驾驶
    前方属事故多发地段
    您已驶入区域
    您已驶出区域
    对不起_您的停留时间不足
    对不起_您的停留时间过长
    此处不能停车_请迅速驶离
    前方有隧道_请注意安全
    前方有桥梁_请注意安全
    下坡减速路段_请缓行

    请注意_不要超员行驶 = 45
    您的车已超员行驶_请在下站停车卸客
    温馨提示_冰雪路面_请您谨慎驾驶
    请把摄像头方向调正
    请不要遮挡摄像头
    温馨提示_为保证春运期间旅客安全_请减速慢行_保证行车安全_并祝司乘人员全家幸福
    温馨提示_节日期间_减速慢行_保证行车安全
    温馨提示_阴雨天气_视线不好_请减速慢行
    温馨提示_能见度不好_注意了望_请保持车距_减速慢行

    温馨提示_雨大路滑_保持车距_保证行车安全
    祝司乘人员节日愉快_身体健康_全家幸福
    祝全体乘客周末愉快_高高兴兴乘车_平平安安回家
    向全体乘客问好_春运期间客流量大_为了保证您的安全_请不要乘座超员车辆
    向全体乘客问好_节日期间客流量大_为了保证您的安全_请不要乘座超员车辆

    监控中心提示_请您认真保护Gps设备_违者按管理制度处罚
    监控中心提示_请您连接好视频连接线
End Enum

''' <summary>
''' Manhole type is 0 unknown, 1 storm water or 2 sewage.
''' </summary>
Public Enum EnumDiJingType As Byte
    未知 = 0
    雨水 = 1
    污水 = 2
End Enum

''' <summary>
''' Here 0 clears, 1 queries and 2 sets. EnumSetModePara uses 0 for query instead, so values cannot
''' be passed between the two unchanged.
''' </summary>
Public Enum EnumDistanceMode As Byte
    清零 = 0
    查询 = 1
    设置 = 2
End Enum

''' <summary>
''' Reminders are based on distance (0) or time (1).
''' </summary>
Public Enum EnumDistanceTipsType As Byte
    基于里程 = 0
    基于时间 = 1
End Enum

''' <summary>
''' The numbers match EnumDistanceMode, but here 0 cancels the alert rather than clearing.
''' </summary>
Public Enum EnumDriveLongTimeAlertOprMode As Byte
    取消 = 0    '取消疲劳报警
    查询 = 1    '查询疲劳驾驶设置参数
    设置 = 2    '设置疲劳驾驶参数
End Enum

''' <summary>
''' Implicit values: success is 0 and failure reasons are 1–4.
''' </summary>
Public Enum EnumDriverCardReadStatus As Byte
    IC卡读卡成功
    读卡失败原因为卡片密钥认证未通过
    读卡失败原因为卡片已被锁定
    读卡失败原因为卡片被拔出
    读卡失败原因为数据校验错误
End Enum

''' <summary>
''' Driver state: 0 none, 1 signed in, 2 signed out.
''' </summary>
Public Enum EnumDriverWorkState As Byte
    无
    登签
    退签
End Enum

''' <summary>
''' Target kind: 0 none, 1 user, 2 group.
''' </summary>
Public Enum EnumDstObjectType As Byte
    无 = 0
    用户 = 1
    分组 = 2
End Enum

''' <summary>
''' Direction of an address lookup: 0 is name to coordinates, 1 the reverse.
''' </summary>
Public Enum EnumFindAddr As Byte
    根据地名查找经纬度 = 0
    根据经纬度查找地名 = 1
End Enum

''' <summary>
''' Implicit values 0–3, so ACC变化 is 1 and 掉电报警 is 3.
''' </summary>
Public Enum EnumI2MessageType As Integer
    紧急报警
    ACC变化
    自定义控制线变化
    掉电报警
End Enum

''' <summary>
''' 无 is -1, so an unset value (0) means 未知, not 无.
''' </summary>
Public Enum EnumI2Type As Integer
    无 = -1
    未知 = 0
    定时 = 1
    事件触发 = 2
End Enum

''' <summary>
''' 0 is not yet processed and 1 is processed.
''' </summary>
Public Enum EnumIsBatched As Byte
    未处理
    已处理
End Enum

''' <summary>
''' 客户端 is 0, so an unset value reads as client.
''' </summary>
Public Enum EnumIsClient As Integer
    客户端 = 0
    服务器端 = 1
End Enum

''' <summary>
''' 0 is disabled and 1 is enabled.
''' </summary>
Public Enum EnumIsEnabled As Byte
    未启用
    启用
End Enum

''' <summary>
''' Implicit values run from 无配置 = 0 to 从起点到终点 = 4.
''' </summary>
Public Enum EnumIsPointInRadius As Byte
    '坐标不在区域内
    无配置
    '坐标在起点范围内
    在起点范围内
    '坐标在终点范围内
    在终点范围内
    '不在起点也不在终点
    不在起点也不在终点
    '在两点之间
    从起点到终点
End Enum

''' <summary>
''' 255 (否) sits apart from the 0–2 states, at the top of the Byte range.
''' </summary>
Public Enum EnumIsPowerOn As Byte
    熄火 = 0
    点火 = 1
    未知 = 2
    否 = 255
End Enum

''' <summary>
''' 0 is normal and 1 is timed out.
''' </summary>
Public Enum EnumIsTimeOut As Byte
    正常 = 0
    超时 = 1
End Enum

''' <summary>
''' The same 255 sentinel as EnumIsPowerOn. Real accuracy states are 0–2.
''' </summary>
Public Enum EnumIsValideGps As Byte
    无效 = 0
    高精度 = 1
    粗精度 = 2
    否 = 255
End Enum

''' <summary>
''' 0 is offline and 1 is online.
''' </summary>
Public Enum EnumIsVehicleOnline As Byte
    离线 = 0
    在线 = 1
End Enum

''' <summary>
''' Manhole material codes 0–3, with 0 unknown.
''' </summary>
Public Enum EnumJingGaiType As Byte
    未知 = 0
    球墨 = 1
    水泥 = 2
    铸铁 = 3
End Enum

''' <summary>
''' The values are hex: 读模拟电压 is &amp;H10 = 16. After 定距跟踪 = &amp;H34 (52), the three
''' continuous-tracking members take 53, 54 and 55.
''' </summary>
Public Enum EnumKMHGPSCmdCmdPacket As Integer
    '=================================================================
    '非定位数据信息(20H~2FH)
    '=================================================================
    数据库更新通知 = &H0
    解除抢劫报警 = 1
    车载台复位 = &H2
    车载台缓冲区复位 = &H3
    查询位置 = &H4
    停止查询 = &H5
    锁门 = &H6
    开门 = &H7
    断油 = &H8
    通油 = &H9
    读模拟电压 = &H10
    定时跟踪 = &H33
    定距跟踪 = &H34
    '连续追踪命令：命令表未给出代码，取其后的值
    连续追踪On
    连续追踪Off
    连续追踪开关查询
End Enum

'=================================================================
'应用层命令请列表(0xA0~0xFF)
'=================================================================
Public Enum EnumKMHGPSCommand As Integer
    链路命令 = &HA0
    ''' <summary>
    ''' Declaration order is not numeric order. GPS数据包 is &amp;HDA (218), above SMS命令 &amp;HCA
    ''' (202).
    ''' </summary>
    GPS数据包 = &HDA
    SMS命令 = &HCA
    控制命令 = &HCC
    错误代码 = &HEE
End Enum


'=============================错误类型===========================
Public Enum EnumKMHGPSErrorCode As Integer
    协议报头错误 = &H0
    源节点类型无效 = &H1
    目标节点类型无效 = &H2
    消息ID无效_即命令类型无效 = &H3
    无监控权限_未给监控台分配监控权限 = &H4
    ''' <summary>
    ''' The error codes fill &amp;H0–&amp;HF (0–15) with no gaps, so a received code above 15
    ''' matches no member.
    ''' </summary>
    IP地址无效_非法节点用户 = &H5
    数据包信息无效_不完整_长度不一等等 = &H6
    时间格式无效 = &H7
    CRC校验值错误 = &H8
    数据传输失败_基础链路出现故障 = &H9
    系统忙_该时间段不允许_不能处理请求 = &HA
    数据包类型无效 = &HB
    非法用户 = &HC
    密码错误 = &HD
    服务器已达最大连接_请稍后再试 = &HE
    网络忙_发送失败_请稍候重试 = &HF
End Enum


'====================================================================
'(1)链路命令
'发送或接收到所有节点的命令类型都是"LINK",如果可以处理的话,
'接收所有发送到本节点中与"LINK"类型的命令,如果需要的话要立即返回响应。
'命令指令
'返回响应
'备注
'Send_CONN_REQ
'IP地址
'Receive_CONN_OK
'注册使用标识
'发送连接请求
'Receive_CONN_OK
'Send_CONN_OK
'接受连接请求
'Receive_CONN_REJECT
'连接请求被拒绝
'Send_CONN_BYE
'注销连接
'Receive_PING
'Send_PING_REPLY
'芯跳检测
Public Enum EnumKMHGPSLinkCmdPacket As Integer
    发送连接请求 = &H1
    接受连接请求 = &H2
    连接请求被拒绝 = &H3
    注销连接 = &H4
    芯跳检测 = &H5
    芯跳检测回应 = &H6
End Enum

''' <summary>
''' Codes 1–6 are followed by &amp;H10 and &amp;H11, which are 16 and 17, not 10 and 11.
''' </summary>
Public Enum EnumKMHGPSNodeType As Integer
    数据采集系统 = &H1
    数据记录系统 = &H2
    数据过滤系统 = &H3
    通讯服务器 = &H4
    信息数据库管理 = &H5
    监控终端 = &H6
    GPS网闸 = &H10
    GPS数据网关 = &H11
End Enum


'新增的命令,包括对车载台进行控制以及下发短消息,其命令列表如下:
Public Enum EnumKMHGPSSMSCmdPacket As Integer
    向车载台发送短信 = &H10
    设置车载台显示屏预设短信 = &H11
    设置车载台预设电话列表 = &H12
End Enum

''' <summary>
''' none (0) is not a protocol command; the wire codes run &amp;H1–&amp;HB.
''' </summary>
Public Enum EnumLedCommand As Integer
    none = 0
    LOGIN_REQ = &H1     '终端向服务器发送登录包
    LOGIN_RESP = &H2    '服务器响应终端登录
    GETONLINELIST_REQ = &H3    '终端请求在线车辆列表
    GETONLINELIST_RESP = &H4   '服务器返回在线车辆列表
    UPLOADDATA = &H5   '终端向服务器发送LED文本数据
    DOWNLOADDATA = &H6   '服务器选择在线车辆广播LED 文本数据，终端广播接收到的LED 文本数据
    CHANGEOFSTATE_INFO = &H7    '终端向服务器报告司机或乘客的上线信息
    LINK = &H8     'LED 终端向服务器发送的心跳包
    ''' <summary>
    ''' The extended request and response are 9 and 10, separate from the plain pair 3 and 4, so
    ''' both versions can be told apart by code alone.
    ''' </summary>
    GETONLINELIST_REQEx = &H9   '终端请求上线车辆列表扩展
    GETONLINELIST_RESPEx = &HA  '服务器返回上线车辆列表扩展
    CHANGEOFSTATE_INFOEx = &HB  '终端主动报告司机或乘客的上线信息扩展
End Enum

''' <summary>
''' Codes 0–3 query or set the listen number, set direct listening, or open a direct call.
''' </summary>
Public Enum EnumListenType As Byte
    查询监听号码 = 0
    设置监听号码 = 1
    设置直接监听 = 2
    直接通话 = 3
End Enum

''' <summary>
''' Serializable, with 0–5 as states and &amp;HFF (255) as 否, the same sentinel used by
''' EnumIsPowerOn.
''' </summary>
<Serializable()> _
Public Enum EnumLoadOnState As Byte
    反转 = &H0
    正转 = &H1
    停转 = &H2
    未知 = &H3
    接客 = &H4
    歇班 = &H5

    否 = &HFF
End Enum

''' <summary>
''' 0 means no base-station operation. Query and result are 2 and 3.
''' </summary>
Public Enum EnumLocOpr As Byte
    无 = 0
    主动发送基站信息 = 1
    ''' <summary>
    ''' 位置查询类型
    ''' </summary>
    查询基站信息 = 2
    ''' <summary>
    ''' 位置查询结果
    ''' </summary>
    返回基站信息查询结果 = 3
End Enum

''' <summary>
''' No As clause, so the underlying type is Integer. Implicit values run from 无 = 0 to the last
''' entry, 24, and inserting a member renumbers every map type after it.
''' </summary>
Public Enum EnumMapTypes
    无
    GoogleMap
    GoogleSat
    ''' <summary>
    ''' 混合图
    ''' </summary>
    Google混合图
    ''' <summary>
    ''' 中国地图
    ''' </summary>
    Google中国图
    Google中国混合图
    Google地形图
    Yahoo地图
    Yahoo卫星图
    Yahoo混合图
    Yahoo中国
    Bing地图
    Bing卫星图
    Bing混合图
    MapABC
    ArcGis
    高德地图
    高德混合图
    高德卫星图
    QQ地图
    QQ混合图
    QQ卫星图
    天地图地图
    天地图混合图
    天地图卫星图
End Enum

''' <summary>
''' 0 closes and 1 opens.
''' </summary>
Public Enum EnumMsgOprMode As Byte
    关闭 = 0
    打开 = 1
End Enum

''' <summary>
''' 0 means no encoding; image formats are 1–4.
''' </summary>
Public Enum EnumMultiMediaEnCodeType2 As Byte
    无 = 0
    JPEG = 1
    GIF = 2
    TIFF = 3
    PNG = 4
End Enum

''' <summary>
''' Media kinds 0–4, with text as 0.
''' </summary>
Public Enum EnumMultiMediaType As Byte
    文字 = 0
    语音 = 1
    图片 = 2
    视频 = 3
    文件 = 4
End Enum

''' <summary>
''' Only 无 is explicit (0). The rest follow as 稳定 = 1, 减少 = 2 and 增加 = 3.
''' </summary>
Public Enum EnumOilChangeType As Integer
    无 = 0   '默认
    稳定
    减少
    增加
End Enum

''' <summary>
''' The values are explicit and contiguous, 0–8: states 0–4 form one group and 5–8 another.
''' </summary>
Public Enum EnumOilState As Integer
    '实时速度模式下的4个值 溢油停车?
    正常增加 = 0
    正常减少 = 1
    正常浮动 = 2
    异常增加 = 3
    异常减少 = 4

    '采样速度模式下的5个值 按兵不动,结果完全一样
    '正常停车,加油停车,盗油停车,加油行驶中,盗油行驶中?
    正常 = 5
    未知 = 6
    未知1 = 7
    未知2 = 8
End Enum

''' <summary>
''' 无 is 0 and the resolutions are explicit values 1–8.
''' </summary>
Public Enum EnumPhotoResolution As Byte
    无 = 0
    R320_240 = 1
    R640_480 = 2
    R800_600 = 3
    R1024_768 = 4
    R176_144_QCIF = 5
    R352_288_CIF = 6
    R704_288_HALFD1 = 7
    R704_576_D1 = 8
End Enum

''' <summary>
''' Implicit 0–4, so an unset value is 无评价.
''' </summary>
Public Enum EnumPingJiaQi As Byte
    无评价
    满意
    一般
    不满意
    投诉
End Enum

''' <summary>
''' Hex codes &amp;H1–&amp;H9, then &amp;H10–&amp;H16 (16–22), leaving 10–15 unused. The final,
''' implicit member becomes &amp;H17 (23).
''' </summary>
Public Enum EnumQJLEDCmd As Byte
    LED平台发送透传命令给GPS = &H1
    LED平台发送透传命令给GPS确认 = &H2
    GPS平台收到透传数据给LED平台 = &H3
    GPS平台收到透传数据给LED平台的确认 = &H4
    LED平台获取在线车辆列表 = &H5
    LED平台获取在线车辆列表的回复 = &H6
    GPS平台返回在线车辆列表给LED平台 = &H7
    GPS平台返回在线车辆列表给LED平台的回复 = &H8
    GPS平台发送车辆实时在线信息到LED平台 = &H9
    LED平台申请登录 = &H10
    LED平台申请登录回复 = &H11
    LED平台发送的心跳包 = &H12
    GPS平台发送车辆ACC状态更新到LED平台 = &H13
    LED平台发送ACCON请求 = &H14
    LED平台发送ACCON请求的回复 = &H15
    GPS平台发送车辆ACC状态列表到LED平台 = &H16
    '登录结果的 ACK：命令表未给出代码，取其后的值
    GPS平台发送登录结果到LED平台的ACK
End Enum

''' <summary>
''' 0 requests every vehicle and 1 only online vehicles that are started.
''' </summary>
Public Enum EnumQJLedGetOnline As Byte
    获取全部车辆 = &H0
    获取在线启动车辆 = &H1
End Enum

''' <summary>
''' 0 is success and 1 is failure.
''' </summary>
Public Enum EnumQJLedResult As Byte
    成功 = &H0
    失败 = &H1
End Enum

''' <summary>
''' Implicit 0–11, with 无 at 0 and 版本号 at 11.
''' </summary>
Public Enum EnumQueryCommand As Byte
    无
    GPRS定位间隔
    GSM间隔
    心跳间隔
    指示灯状态
    当前IP
    端口号
    APN参数
    超速报警值
    GSM控制中心
    是否压缩
    版本号
End Enum


''' <summary>
''' ubyte- GPS数据包标识,车载台地址为00~~~为第1路流量计数据;01~~~为第2路流量计数据;
''' </summary>
Public Enum EnumReportSrcAddr As Byte
    流量计st = 0 '流量计
    流量计et = 1 '流量计
    流量计st1 = 2 '流量器(第二路)
    流量计et1 = 3 '流量器(第二路)

    精确统计 = 4 '停车
    开关点火统计 = 5 '开关点火状态
    综合统计 = 6
    综合统计结束 = 7
End Enum

''' <summary>
''' 所有状态 is 99, outside the 0–3 statuses, so a range test of 0–3 excludes it.
''' </summary>
Public Enum EnumReviewStatus As Byte
    未审核 = 0
    审核中 = 1
    审核通过 = 2
    审核失败 = 3
    所有状态 = 99
End Enum

''' <summary>
''' Sort by time (0) or distance (1).
''' </summary>
Public Enum EnumRoadInfoSortRule As Byte
    时间优先 = 0
    距离优先 = 1
End Enum

''' <summary>
''' Oil sensor is 0 and weighing sensor is 1.
''' </summary>
Public Enum EnumSensorType As Byte
    油量传感器 = 0
    称量传感器 = 1
End Enum

''' <summary>
''' Integer server selector: 0 or 1.
''' </summary>
Public Enum EnumServerName As Integer
    公众用户 = 0
    金风服务器 = 1
End Enum

''' <summary>
''' Here 0 queries, while EnumDistanceMode and EnumDriveLongTimeAlertOprMode use 1 for query.
''' </summary>
Public Enum EnumSetModePara As Byte
    查询 = 0
    设置或打开 = 1
    取消或清零或关闭 = 2
End Enum

''' <summary>
''' 女 is 0, so an unset value reads as 女. 未知 is 2.
''' </summary>
Public Enum EnumSex As Byte
    女 = 0
    男 = 1
    未知 = 2
End Enum

''' <summary>
''' 0 wakes and 1 sleeps.
''' </summary>
Public Enum EnumSleepMode As Integer
    唤醒 = 0
    休眠 = 1
End Enum

''' <summary>
''' Speed states 0–3, from stopped to overspeed.
''' </summary>
Public Enum EnumSpeedChangeType As Integer
    停止状态 = 0
    正常状态 = 1
    怠速状态 = 2
    超速状态 = 3
End Enum

''' <summary>
''' Sub-command steps 0–6: begin, list, end and error, then add, update and delete.
''' </summary>
Public Enum EnumSubCmdType As Integer
    _begin = 0
    _list = 1
    _end = 2
    _error = 3
    _add = 4
    _update = 5
    _delete = 6
End Enum

''' <summary>
''' 所有 (2) spans both fee directions.
''' </summary>
Public Enum EnumTaxiFeiType As Byte
    充值 = 0
    扣费 = 1
    所有 = 2
End Enum

''' <summary>
''' 0 is an immediate call and 1 a booked call.
''' </summary>
Public Enum EnumTaxiCallType As Byte
    及时叫车 = 0
    预约叫车 = 1

End Enum

''' <summary>
''' Declaration order is not numeric: 抢答 is &amp;H18 (24) and 取消 is &amp;H11 (17), while the send
''' states are &amp;HA0–&amp;HA2 (160–162).
''' </summary>
Public Enum EnumTaxiMsgStatusCode As Byte
    抢答 = &H18
    取消 = &H11
    正在发送 = &HA0
    已发送 = &HA1
    收到信息 = &HA2
End Enum

''' <summary>
''' Sparse codes 0, 1, 3, 7, 8, 9. Values 2, 4, 5 and 6 match no member.
''' </summary>
Public Enum EnumTaxiPayMode As Byte
    现金交易 = 0
    M1卡交易 = 1
    CPU卡交易 = 3          '逻辑
    支付宝支付 = 7         '逻辑
    微信支付 = 8
    其他 = 9
End Enum

''' <summary>
''' 0 is TCP and 1 is UDP.
''' </summary>
Public Enum EnumTerminalLoginMode As Byte
    tcp = 0
    udp = 1
End Enum

''' <summary>
''' Implicit values 0–6 run up to 运单进行中. A member inserted before 运单被删除 would push 运单进行中 to 7 and
''' duplicate that explicit value. 其它 is &amp;H63 = 99.
''' </summary>
Public Enum EnumTransState As Byte
    未开始
    ''' <summary>
    ''' 运单正常开始
    ''' </summary>
    运单开始
    ''' <summary>
    ''' 运单正常完成,包括是否超载,以及比对后运单完成
    ''' </summary>
    运单正常结束
    ''' <summary>
    ''' 中断,不完整的,严禁
    ''' </summary>
    人工取消
    人工结束
    调转  '一个运单的某个过程调转
    ''' <summary>
    ''' 运单不正常开始和结束,已经放在其中
    ''' 运单开始之后,有过卸料情况,就在[运单进行中]
    ''' </summary>
    运单进行中
    ''' <summary>
    ''' 已经不用了
    ''' </summary>
    运单被删除 = 7
    其它 = &H63
End Enum

''' <summary>
''' Grouped ranges: 0–5 are general clients, 30–31 transfer-depot apps, 50–53 ride-hailing driver
''' and passenger apps, and 99 all.
''' </summary>
Public Enum EnumUserLoginMode As Byte
    未知 = 0
    安卓 = 1
    苹果 = 2
    微信 = 3
    FLASH = 4
    BS = 5
    安卓中转库 = 30
    苹果中转库 = 31
    ''' <summary>
    ''' 网约车司机端
    ''' </summary>
    网约车安卓司机端 = 50
    网约车苹果司机端 = 51
    ''' <summary>
    ''' 网约车乘客端
    ''' </summary>
    网约车安卓乘客端 = 52
    网约车苹果乘客端 = 53


    所有 = 99
End Enum

''' <summary>
''' 权限列表,在添加,修改子帐号以及用户登录后使用
''' </summary>
Public Enum EnumUserRightsList As UInteger
    创建子帐户 = 0

    修改子帐户 = 1
    删除子帐户 = 2
    添加设备 = 3

    分配设备 = 4

    ''' <summary>
    ''' 修改设备信息权限
    ''' </summary>
    删除设备 = 5

    短间隔定位 = 6
    断油断电 = 7
    监听 = 8

    ''' <summary>
    ''' 删除或者修改设备权限
    ''' </summary>
    修改ID = 9
    修改IP = 10

    ''' <summary>
    ''' 可以修改设备到期时间以及搜索过期设备
    ''' </summary>
    修改设备到期时间 = 11

    ''' <summary>
    ''' 修改帐号到期时间以及可以搜索到期帐号
    ''' </summary>
    修改帐号到期时间 = 12
    修改设备 = 13
    设置采样值 = 14
    设置里程提醒 = 15
    处理GPS离线 = 16
    处理报警信息 = 17
    手动拍照 = 18
    自动拍照 = 19

    通用统计 = 20
    精确统计 = 21
    综合统计 = 22
    扩展统计 = 23
    设备里程统计 = 24
    ''' <summary>
    ''' 出租车管理中,车辆资料管理
    ''' </summary>
    车辆资料管理 = 25
    ''' <summary>
    ''' 出租车管理中,五联单管理
    ''' </summary>
    五联单管理 = 26
    ''' <summary>
    ''' 出租车管理中,合同报表管理
    ''' </summary>
    合同报表管理 = 27

    ''' <summary>
    ''' 点线面变更权限
    ''' </summary>
    点线面管理权限 = 28

    ''' <summary>
    ''' 封存与解封
    ''' </summary>
    封存权限 = 29

    ''' <summary>
    ''' 黑车管理
    ''' </summary>
    黑车管理权限 = 30

    ''' <summary>
    ''' 司机工作日报
    ''' </summary>
    日报权限 = 31

    ''' <summary>
    ''' 启运,并处理赋值吨位
    ''' </summary>
    启运权限 = 32

    ''' <summary>
    ''' 通过IMEI查询终端状态
    ''' </summary>
    IMEI信息查询权限 = 33
    中转库管理权限 = 34
    司机管理权限 = 35
    码表管理权限 = 36
    天气管理权限 = 37
    天气预警短信发送权限 = 38
    ''' <summary>
    ''' 调价
    ''' </summary>
    出租车调价权限 = 39
    ''' <summary>
    ''' 注册审核权限
    ''' </summary>
    注册审核权限 = 40
    ''' <summary>
    ''' 交易审核权限
    ''' </summary>
    交易审核权限 = 41

End Enum

''' <summary>
''' Implicit 0–6 with 无 last (6), so an unset value (0) means 添加, not 无.
''' </summary>
Public Enum EnumVehicleOpr As Integer
    添加
    添加老版本
    添加已存在
    修改
    '只将删除标记置为1
    删除
    '物理删除,从数据库中删除
    彻底删除
    无
End Enum

