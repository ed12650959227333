Namespace GBPlatform
''' <summary>
''' These enum values are the numbers carried in messages between platforms. Renumbering any member
''' changes what the other side receives.
''' </summary>
Public Class ClassGBMsgDefineUpPlatForm


    ''' <summary>
    ''' 报警类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DcspAlarm As UInt16
        ''' <summary>
        ''' 超速报警
        ''' </summary>
        ''' <remarks></remarks>
        超速报警 = 1
        ''' <summary>
        ''' 疲劳驾驶报警
        ''' </summary>
        ''' <remarks></remarks>
        疲劳驾驶报警 = 2
        ''' <summary>
        ''' 紧急报警
        ''' </summary>
        ''' <remarks></remarks>
        紧急报警 = 3
        ''' <summary>
        ''' 进入指定区域报警
        ''' </summary>
        ''' <remarks></remarks>
        进入指定区域报警 = 4
        ''' <summary>
        ''' 离开指定区域报警
        ''' </summary>
        ''' <remarks></remarks>
        离开指定区域报警 = 5
        ''' <summary>
        ''' 路段堵塞报警
        ''' </summary>
        ''' <remarks></remarks>
        路段堵塞报警 = 6
        ''' <summary>
        ''' 危险路段报警
        ''' </summary>
        ''' <remarks></remarks>
        危险路段报警 = 7
        ''' <summary>
        ''' 越界报警
        ''' </summary>
        ''' <remarks></remarks>
        越界报警 = 8
        ''' <summary>
        ''' 盗警报警
        ''' </summary>
        ''' <remarks></remarks>
        盗警 = 9
        ''' <summary>
        ''' 劫警报警
        ''' </summary>
        ''' <remarks></remarks>
        劫警 = 10
        ''' <summary>
        ''' 偏离路线报警
        ''' </summary>
        ''' <remarks></remarks>
        偏离路线报警 = 11
        ''' <summary>
        ''' 车辆移动报警
        ''' </summary>
        ''' <remarks></remarks>
        车辆移动报警 = 12
        ''' <summary>
        ''' 超时驾驶报警
        ''' </summary>
        ''' <remarks></remarks>
        超时驾驶报警 = 13
        ''' <summary>
        ''' 其它报警
        ''' </summary>
        ''' <remarks></remarks>
        其它报警 = &HFF
    End Enum
    ''' <summary>
    ''' 是否分包
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum IsPacketSplit As Byte
        ''' <summary>
        ''' 否
        ''' </summary>
        ''' <remarks></remarks>
        短消息不需分包 = 0
        ''' <summary>
        ''' 是
        ''' </summary>
        ''' <remarks></remarks>
        长消息需分包 = 1
    End Enum
    ''' <summary>
    ''' 通用下面的子业务数据类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum SubDataType As UInt16
        ''' <summary>
        ''' 上传车辆注册信息
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_REGISTER = &H1201
        ''' <summary>
        ''' 实时上传车辆定位信息
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_REAL_LOCATION = &H1202
        ''' <summary>
        ''' 上传车辆定位信息自动补发
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_HISTORY_LOCATION = &H1203
        ''' <summary>
        ''' 接收下级平台的应答
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_RETURN_STARTUP_ACK = &H1205
        ''' <summary>
        ''' 接收下级平台的应答
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_RETURN_END_ACK = &H1206
        ''' <summary>
        ''' 应答启动车辆定位信息交换
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_APPLY_FOR_MONITOR_STARTUP = &H1207
        ''' <summary>
        ''' 应答终止车辆定位信息交换
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_APPLY_FOR_MONITOR_END = &H1208
        ''' <summary>
        ''' 应答上传车辆定位信息请求
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_APPLY_HISGNSSDATA_REQ = &H1209
        ''' <summary>
        ''' 接收指令确认
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_REPORT_DRIVER_INFO_ACK = &H120A
        ''' <summary>
        ''' 上传电子运单应答
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_TAKE_EWAYBILL_ACK = &H120B
        ''' <summary>
        ''' 上报驾驶员身份信息（模拟方式上传）
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG_REPORT_DRIVER_INFO = &H120C
        ''' <summary>
        ''' Every 0x12xx subtype belongs to the 0x1200 group in DataType. Upward codes start with
        ''' 0x1 and downward codes with 0x9, and paired codes differ by 0x8000. For example, 0x1207
        ''' + 0x8000 = 0x9207.
        ''' </summary>
        UP_EXG_MSG_TAKE_EWAYBILL = &H120D


        ''' <summary>
        ''' 交换车辆定位信息
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_CAR_LOCATION = &H9202
        ''' <summary>
        ''' 查询区域或线路数据应答
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_HISTORY_ARCOSSAREA = &H9203
        ''' <summary>
        ''' 下发车辆报警信息
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_CAR_INFO = &H9204
        ''' <summary>
        ''' 下传车辆定位信息交换应答
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_RETURN_STARTUP = &H9205
        ''' <summary>
        ''' 下发车辆定位信息交换结束通知
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_RETURN_END = &H9206
        ''' <summary>
        ''' 下级平台请求启动车辆定位信息交换
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_APPLY_FOR_MONITOR_STARTUP_ACK = &H9207
        ''' <summary>
        ''' 下级平台请求终止车辆定位信息交换
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_APPLY_FOR_MONITOR_END_ACK = &H9208
        ''' <summary>
        ''' 下传车辆定位信息自动补发
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_APPLY_HISGNSSDATA_ACK = &H9209
        ''' <summary>
        ''' 上报车辆驾驶员身份识别信息
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_REPORT_DRIVER_INFO = &H920A
        ''' <summary>
        ''' 上传电子运单应答
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_EXG_MSG_TAKE_EWAYBILL_REQ = &H920B

        ''' <summary>
        ''' 平台查岗应答
        ''' </summary>
        ''' <remarks></remarks>
        UP_PLATFORM_MSG_POST_QUERY_ACK = &H1301
        ''' <summary>
        ''' 下发平台间报文应答
        ''' </summary>
        ''' <remarks></remarks>
        UP_PLATFORM_MSG_INFO_ACK = &H1302
        ''' <summary>
        ''' 平台查岗请求
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_PLATFORM_MSG_POST_QUERY_REQ = &H9301
        ''' <summary>
        ''' 下发平台间报文请求
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_PLATFORM_MSG_INFO_REQ = &H9302
        ''' <summary>
        ''' 报警督办应答
        ''' </summary>
        ''' <remarks></remarks>
        UP_WARN_MSG_URGE_TODO_ACK = &H1401
        ''' <summary>
        ''' 报警处理结果信息
        ''' </summary>
        ''' <remarks></remarks>
        UP_WARN_MSG_ADPT_INFO = &H1402
        ''' <summary>
        ''' 申请报警处理信息应答
        ''' </summary>
        ''' <remarks></remarks>
        UP_WARN_MSG_ADPT_TODO_INFO = &H1403
        ''' <summary>
        ''' 报警督办请求
        ''' </summary>
        ''' <remarks></remarks>
        Down_WARN_MSG_URGE_TODO_REQ = &H9401
        ''' <summary>
        ''' 报警预警
        ''' </summary>
        ''' <remarks></remarks>
        Down_WARN_MSG_INFORM_TIPS = &H9402
        ''' <summary>
        ''' 交换报警调度信息
        ''' </summary>
        ''' <remarks></remarks>
        Down_WARN_MSG_EXG_INFORM = &H9403
        ''' <summary>
        ''' These acknowledgements share their low byte with the DOWN_CTRL requests below, so 0x1502
        ''' answers 0x9502.
        ''' </summary>
        UP_CTRL_MSG_MONITOR_VEHICLE_ACK = &H1501
        UP_CTRL_MSG_TAKE_PHOTO_ACK = &H1502
        UP_CTRL_MSG_TEXT_INFO_ACK = &H1503
        UP_CTRL_MSG_TAKE_TRAVEL_ACK = &H1504
        UP_CTRL_MSG_EMERGENCY_MONITORING_ACK = &H1505
        ''' <summary>
        ''' 车辆单向监听
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_CTRL_MSG_MONITOR_VEHICLE_REQ = &H9501
        ''' <summary>
        ''' 车辆拍照
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_CTRL_MSG_TAKE_PHOTO_REQ = &H9502
        ''' <summary>
        ''' 下发车辆报警信息
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_CTRL_MSG_TEXT_INFO = &H9503
        ''' <summary>
        ''' 下发车辆行驶记录提取命令
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_CTRL_MSG_TAKE_TRAVEL_REQ = &H9504
        ''' <summary>
        ''' 实施监管
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_CTRL_MSG_EMERGENCY_MONITORING_REQ = &H9505
        ''' <summary>
        ''' 挂车上传车辆入网
        ''' </summary>
        ''' <remarks></remarks>
        UP_BASE_MSG_VEHICLE_ADDED_ACK = &H1601
        ''' <summary>
        ''' 下发挂车车辆入网
        ''' </summary>
        ''' <remarks></remarks>
        DOWN_BASE_MSG_VEHICLE_ADDED = &H9601
    End Enum

    ''' <summary>
    ''' These are the main message types. A SubDataType value carries its group's high byte, so
    ''' 0x1202 falls in group 0x1200 and 0x9502 falls in group 0x9500.
    ''' </summary>
    Public Enum DataType As UInt16
        ''' <summary>
        ''' The link-control codes run from 0x1001 to 0x1008. The DOWN codes 0x9001 to 0x9008 reuse
        ''' the same low byte.
        ''' </summary>
        UP_CONNECT_REQ = &H1001               '下级主机向上级主机进行连接请求时，需将该信息发往上级主机。
        UP_CONNECT_RSP = &H1002               '上级主机收到下级主机的登录请求消息之后进行合法性效验并向下级主机发送从链路连接应答消息，通知下级主机效验结果。
        UP_DISCONNECT_REQ = &H1003            '当下级主机向上级主机发起从链路断开请求时，需将该信息发往上级主机。
        UP_DISCONNECT_RSP = &H1004            '上级主机收到下级主机的从链路断开请求时，向下级主机发出从链路断开应答消息。
        UP_LINKTEST_REQ = &H1005              '空链接监测
        UP_LINKTEST_RSP = &H1006              '空链接监测应答
        UP_DISCONNECT_INFOR = &H1007          '上级主机因为某种原因需要向下级主机发起断开主从链路连接请求时，向下级主机发送主从链路断开请求消息，通知下级主机断开主从链路连接。
        UP_CloseLink_inform = &H1008          '当下级主机向上级主机发起关闭数据Data链路请求时，需将该信息发往上级主机。

        ''' <summary>
        ''' Each DOWN link code equals its UP counterpart plus 0x8000. For example, 0x1005 + 0x8000
        ''' = 0x9005.
        ''' </summary>
        DOWN_CONNECT_REQ = &H9001             '上级主机收到下级主机发送的主链路登录请求消息之后进行合法性检验并向下级主机发送主链路登录应答消息，通知下级主机请求主链路建链的结果。
        DOWN_CONNECT_RSP = &H9002             '下级主机向上级主机发起的主链路登录请求消息。查验密码登录请求，需将该信息发往上级主机。
        DOWN_DISCONNECT_Req = &H9003          '当上级主机接收到下级主机发来的主从链路断开请求时，向下级主机发出主从链路断开应答消息。
        DOWN_DISCONNECT_Rsp = &H9004          '当下级主机向上级主机发起主从链路断开请求时，需将该信息发往上级主机。
        DOWN_LINKTEST_REQ = &H9005            '空链接监测
        DOWN_LINKTEST_RSP = &H9006            '空链接监测应答
        DOWN_DISCONNECT_INFORM = &H9007       '当下级主机因为某种原因需要断开主从链路连接时，向上级主机发送断开主从链路连接请求消息。
        DOWN_CLOSELINK_INFORM = &H9008        '上级主机向下级主机发起的终止数据链路的通知，需将该信息发往下级主机。

        DOWN_TOTAL_RECV_BACK_MSG = &H9101     '该消息为应答消息。 发送方收到消息后，取出消息中的业务流水号(SN)，应答消息类型为(DataType | 0x1000)。用以接收方通知发送方已成功收到发送方所发的业务编号为MSG_ID的消息包，发送方收到该消息后可将其从队列中删除。    丙方应答包结构


        ''' <summary>
        ''' 交换车辆定位信息
        ''' </summary>
        ''' <remarks></remarks>
        UP_EXG_MSG = &H1200
        ''' <summary>
        ''' This is UP_EXG_MSG plus 0x8000. The same offset holds for each business group pair
        ''' below.
        ''' </summary>
        DOWN_EXG_MSG = &H9200
    
        ''' <summary>
        ''' Subtypes 0x1301 to 0x1302 and 0x9301 to 0x9302 belong to this platform group pair.
        ''' </summary>
        UP_PLATFORM_MSG = &H1300
        DOWN_PLATFORM_MSG = &H9300

        ''' <summary>
        ''' Subtypes 0x1401 to 0x1403 and 0x9401 to 0x9403 belong to this warning group pair.
        ''' </summary>
        UP_WARN_MSG = &H1400
        DOWN_WARN_MSG = &H9400

        ''' <summary>
        ''' Subtypes 0x1501 to 0x1505 and 0x9501 to 0x9505 belong to this control group pair.
        ''' </summary>
        UP_CTRL_MSG = &H1500
        DOWN_CTRL_MSG = &H9500

        ''' <summary>
        ''' The only subtypes in this base group pair are 0x1601 and 0x9601.
        ''' </summary>
        UP_BASE_MSG = &H1600
        DOWN_BASE_MSG = &H9600
    End Enum

    ''' <summary>
    ''' 是否需要知道
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum IsNeedAck
        ''' <summary>
        ''' 不用知道
        ''' </summary>
        ''' <remarks></remarks>
        不用确认 = 0
        ''' <summary>
        ''' 需要知道
        ''' </summary>
        ''' <remarks></remarks>
        需要确认 = 1
    End Enum

    ''' <summary>
    ''' IsNeedAck above declares no base type, so it is Integer-sized. This enum and IsPacketSplit
    ''' are single bytes.
    ''' </summary>
    Public Enum IsEncrypt As Byte
        ''' <summary>
        ''' 无加密
        ''' </summary>
        ''' <remarks></remarks>
        无加密 = 0
        ''' <summary>
        ''' RSA加密
        ''' </summary>
        ''' <remarks></remarks>
        RSA加密 = 1
    End Enum
End Class
End Namespace
