Namespace Voice

    Public Enum EnumCallType As Byte
        即时叫车 = 0
        预约叫车 = 1
    End Enum

    ''' <summary>
    ''' The &amp;H80 codes are the low codes plus &amp;H80, for example 登陆 1 and 登陆确认 &amp;H81, or 司机抢单
    ''' 17 and &amp;H91. Terminals send the &amp;H80 code (ModuleFunction builds them) and the voice server
    ''' answers with the same code; 注销 2 is used both ways. Codes 18, 20 and 22 are unused.
    ''' </summary>
    Public Enum EnumVoiceCmd As Byte

        心跳包_设备空闲 = 0
        登陆 = 1
        注销 = 2
        申请通话 = 3
        结束通话 = 4
        频道切换通知 = 5
        强插通话 = 6
        强制断开确认 = 7
        通话 = 8
        监听 = 9
        结束监听 = 10
        结束强插 = 11
        申请上传叫车语音 = 12
        上传叫车语音 = 13
        结束上传叫车语音 = 14
        叫车语音下发确认 = 15
        叫车语音下发结束确认 = 16
        司机抢单 = 17
        非语音叫车下发确认 = 19
        人工派单消息转发 = 21
        乘客取消订单应答 = 23
        强制接单 = 24

        心跳包确认 = &H80
        登陆确认 = &H81
        注销确认 = &H82
        申请通话确认 = &H83
        结束通话确认 = &H84
        频道切换通知确认 = &H85
        强插通话确认 = &H86
        强制断开 = &H87
        通话确认 = &H88
        监听确认 = &H89
        结束监听确认 = &H8A
        结束强插确认 = &H8B
        申请上传叫车语音确认 = &H8C
        上传叫车语音确认 = &H8D
        结束上传接车语音确认 = &H8E
        叫车语音下发 = &H8F
        叫车语音下发结束 = &H90
        司机抢单确认 = &H91
        派单已被抢 = &H92
        非语音叫车下发 = &H93
        司机抢单上传 = &H94
        人工派单消息转发确认 = &H95
        其他终端申请通话通知 = &H96
        乘客取消订单 = &H97
        司机抢单上传和确认 = &H98

        失败确认 = &H99

    End Enum


    ''' <summary>
    ''' Only 1 and 21 report success. Every other value is a failure.
    ''' </summary>
    Public Enum EnumVoiceCmdResult As Byte

        失败 = 0
        成功 = 1
        失败_通道被占用 = 2
        失败_内存表未初始化 = 3
        失败_服务端出错 = 4
        失败_通道添加出错 = 5
        失败_终端不存在 = 6
        失败_子内存表未初始化 = 7
        失败_通道不存在 = 8
        失败_用户不存在 = 9
        失败_用户添加出错 = 10
        失败_通话内容为空 = 11
        失败_数据包不完整 = 12
        失败_您已在通话中 = 13
        失败_别人在占用通道您无法结束 = 14
        失败_您未在通话无法结束 = 15
        失败_当前有人在强插 = 16
        失败_您已在监听中 = 17
        失败_您没有强插权限 = 18
        失败_您没有监听权限 = 19
        失败_电话号码不能为空 = 20
        成功_正在转发语音中 = 21
        失败_叫车语音不存在 = 22
        失败_叫车单号不存在 = 23
        失败_订单已被抢 = 24
        失败_叫车电话已禁止 = 25

        失败_频道内通话数量已满 = 26
        失败_乘客取消订单 = 27
    End Enum

    ''' <summary>
    ''' 0 stands for both unknown and failure (a call not yet acknowledged). 1 and 7 are success.
    ''' </summary>
    Public Enum EnumTaxiCallAckResult As Byte


        未知_失败 = 0
        已应答_成功确认 = 1
        超时无应答 = 2
        当地无服务 = 3
        系统服务失败 = 4
        用户取消订单 = 5
        司机取消订单 = 6
        司机抢到订单 = 7
        失败_已存在 = 8
        失败_已禁用 = 9
        失败_未找到司机信息 = 10
        失败_未找到企业信息 = 11
        失败_订单已被抢 = 12
        失败_订单已结束 = 13
        失败_正在接乘客途中 = 14
        失败_未找到订单 = 15
        已进入cdma调度 = 16
        失败_未找到对应车辆 = 17
        失败_订单已失效 = 18
        失败_更新失败 = 19
    End Enum

    ''' <summary>
    ''' 99 selects all user types.
    ''' </summary>
    Public Enum EnumTaxiUserType As Byte
        普通用户 = 0
        司机 = 1
        其它 = 2
        所有 = 99
    End Enum

    Public Enum EnumTaxiCallAckSmsType As Byte
        短信禁发 = 0
        短信已发 = 1
        全部 = 2
    End Enum

    Public Enum EnumTaxiZhengShuUpdateType As Byte
        驾驶证 = 0
        行驶证 = 1
        人车合影照 = 2
        网络预约出租车证 = 3
    End Enum

    Public Enum EnumTaxiCompanyCallMode As Byte
        语音叫车 = 0
        网约叫车 = 1
    End Enum


End Namespace
