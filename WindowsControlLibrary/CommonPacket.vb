''' <summary>
''' Named numeric codes for the kinds of messages a terminal or centre can send and for the
''' acknowledgements of each command. The file has only enums and no behaviour. AckInfo holds the
''' message and reply types. EnumACKResult holds the outcome of an acknowledgement. EmptyFlag,
''' AddDel and the three address enums hold small flags for record edits, multi-part transfers and
''' address lookup requests.
''' </summary>
Public Enum AckInfo
    None = 0 '暂时未定义的
    RecAckCmd = &H10  '平台或客户端需接收的终端或中心应答
    RecIntervalPosition = &H11 '接收定时定位信息
    RecCompressPosition = &H12 '接收压缩定位信息
    RecMessage = &H13  '接收短消息
    RecPowerOnState = &H14 '接收启动状态及应答比例信息，便于对准监控视频
    recTaxiInfo = &H15  '接收出租车信息
    RecAlert = &H17  '接收报警
    RecAckPosition = &H18 '接收应答的定位信息
    RecHistoryPosition = &H1A '接收补传定位信息
    RecAccPosition = &H1B '接收点火定位信息
    DisAccPosition = &H1C '接收熄火定位信息
    ''' <summary>
    ''' Written in decimal, unlike its neighbours: 33 equals &amp;H21, so it sits between &amp;H1C
    ''' and &amp;H62, not after &amp;H32.
    ''' </summary>
    RecParaAnswer = 33 '接收中心设置应答及终端设置应答
    RecTerminalExtInfo = &H62  '接收终端扩展信息
    RecTerminalOffline = &H63  '接收终端离线

    AckPositionOk = &H64
    AckNotOnline = &H65
    AckQueryOk = &H66
    AckIntervalOk = &H67
    AckOverspeedOk = &H68

    AckSendMsgOk = &H69
    AckCutOk = &H6A
    AckModifyMsgOk = &H6B
    AckModifyIdOk = &H6C
    AckModifyIPOk = &H6D
    AckCancelAlertOk = &H6E
    AckStopAlertOk = &H6F
    AckDriveLongTimeAlertOk = &H70
    AckLowSpdAlertOk = &H71

    AckPositionSendAnswer = &H73 '定位返回结果，但还不是最后结果
    AckSleepOk = &H74
    AckListenOk = &H75
    AckResetOk = &H76
    AckTakePhotoOk = &H77
    AckReadPhotoOk = &H78
    AckPhotoLightOk = &H79
    AckPhotoContrastOk = &H7A
    AckPhotoColor = &H7B
    AckPhotoTestOk = &H7C
    SendPhoto = &H7D
    AckZoneDownOk = &H7E
    AckCompressOk = &H7F '返回6位运营状况
    AckMsgOk = &H80
    AckGetPosForMobile = &H81
    AckAtpOpenOk = &H82
    AckAtpSetOk = &H83
    AckAccAlertOk = &H84
    AckModeSelectOk = &H85
    ExtendInfo = &H86 '扩展信息
    AckDistanceOk = &H87
    AckJZAreaOk = &H88 '基站定位
    DailyReport = &H89 '停车、运行统计
    AckCHAlertOk = &H8A
    AckPhoneSetOk = &H8B
    AckOilAlertOk = &H8C '车辆数据报
    AckCmdSetDistance = &H8D '设置行驶里程
    AckCmdDriverCard = &H8E

    ackLiuLiangJi = &H8F
    ackComControl = &H90   '串口控制
    cmdoilom = &H91
    cmdupdate = &H92
    cmdtmsg = &H93 '租赁车格式信息
    cmdgdian = &H94      '设置里程挂电接口
    cmdoknavi = &H95     '设置路线
    NaviRoute = &H96     '路线查车
    AckLedOpenCloseOk = &HA0 'LED命令回复
    AckLedMsgBoxDeleteOk = &HA1
    AckLedTimeOk = &HA2
    AckLedAlertOk = &HA3
    AckLedLightOk = &HA4
    AckConvertOil = &HA5 '长油电连接状态
    ZoneSortCast = &HA6
    ZoneMobileAlert = &HA7
    TtsOrMsgPlayAlert = &HA8
    cheLiangBaoYang = &HA9
    getVehicleInfo = &HAA
    TtsOrMsgPlayInForBusStation = &HAB
    TtsOrMsgPlayOutForBusStation = &HAC
    PGISExchange = &HAD '信息交互
    transitData = &HAE
    TtsOrMsgPlay = &HAF
    cmdshakealert = &HB0   '设置震动检测报警
    cmdsetltinterval = &HB1 '设置大瓦灵敏度报警
    AckDemoInfo = &HC5
    ReportResult = &HC6 '模板数据结果
    GateWayNotSupport = &HC7
    MobilePosition = &HC8 '网关接收手机定位
    SyncWithDatabase = &HC9 '网关支持数据检索信息

    SyncWithAlert = &HCA
    ''' <summary>
    ''' The values switch to decimal from here: 210 to 213 equal &amp;HD2 to &amp;HD5 and follow
    ''' SyncWithAlert (&amp;HCA).
    ''' </summary>
    broadCastInfo = 210 '广播信息
    voiceCastInfo = 211 '语音广播信息
    weatherYujingAlert = 212 '气象预警
    cmdTaxiFeeSet = 213 '设置计价器
End Enum

''' <summary>
''' Byte-backed, so every member fits in one byte; the members after 成功_确认 take 1 through 7 in
''' declaration order, so 结束 is 7.
''' </summary>
Public Enum EnumACKResult As Byte
    成功_确认 = 0
    失败
    消息有误
    不支持
    报警处理确认
    已存在
    开始
    结束
End Enum

Public Enum EmptyFlag
    FF = &HFF
    零 = 0
End Enum
''' <summary>
''' Values 0 to 2 edit a single record, while 3, 4 and 5 mark the begin, data and end steps of a
''' transfer sent in several parts.
''' </summary>
Public Enum AddDel
    add = 0
    del = 1
    update = 2
    transBegin = 3 '传输开始
    transList = 4 '传输数据
    transEnd = 5 '传输结束
End Enum

''' <summary>
''' Byte-backed; 无 (&amp;H0) means no source, and 1 to 9 are contiguous, ending at 手动定位.
''' </summary>
Public Enum EnumAddrReqCmdSrc As Byte
    无 = &H0
    实时监控 = &H1
    轨迹回放 = &H2
    统计报表 = &H3
    导航 = &H4
    短信查车 = &H5
    路线查车 = &H6
    其他1 = &H7
    其他2 = &H8
    手动定位 = &H9
End Enum

''' <summary>
''' Byte-backed: 1 asks for an address, 2 carries the answer and 3 forces a lookup.
''' </summary>
Public Enum EnumAddrCmd As Byte
    无 = &H0
    请求地址 = &H1
    返回地址请求结果 = &H2
    强制查询 = &H3
End Enum

Public Enum EnumAddrResult As Byte
    无 = &H0
    有 = &H1
End Enum
