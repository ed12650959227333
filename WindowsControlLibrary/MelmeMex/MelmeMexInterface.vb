' Byte and UInt16 codes of a device protocol: message IDs for each direction, query-or-set,
' time-request reasons, upload reasons, login answers and command results. The state and alert
' types are single bits that combine in one word. The rest are plain codes.
Namespace MelmeMex

    Public Enum EnumMelmeMexUploadMsgID As Byte
        登录请求 = 0
        时间同步请求 = 1
        状态上报消息 = 2
        执行结果上报 = 3
        照片数据上传 = &H20
        分服务器发送心跳 = &H80
        分服务器回复下发命令确认 = &H81
        主服务器心跳确认 = &HF0
        主服务器下发命令 = &HF1
    End Enum
    Public Enum EnumMelmeMexQuerySetPara As Byte
        查询 = 0
        设置参数 = 1
    End Enum

    Public Enum EnumMelmeMexTimeRequestReason As Byte
        上电 = 0
        定期 = 1
        设防 = 2
    End Enum

    ''' <summary>
    ''' Members are not in value order. 警报 is 1, and each value from 1 to 8 is used once.
    ''' </summary>
    Public Enum EnumAppMsgType As Byte
        故障 = 2
        布撤防消息 = 3
        离线消息 = 4
        警报 = 1
        拍照图片 = 5
        主板掉电报警后又恢复正常通电 = 6
        主板电量低报警后又恢复正常通电 = 7
        设备登录 = 8
    End Enum

    ''' <summary>
    ''' The four server heartbeat and command codes repeat the values in EnumMelmeMexUploadMsgID, so
    ''' keep both lists in step.
    ''' </summary>
    Public Enum EnumMelmeMexDownloadMsgID As Byte
        点名 = 0
        时间同步应答 = 1
        警情确认 = 2
        启动设防 = 3
        启动撤防 = 4
        喷雾指令 = 5
        开通服务 = 6
        停止服务 = 7
        配置喷雾器 = 8
        去掉喷雾器 = 9
        远程升级指令 = 10
        查询设备参数 = 11
        登录回应 = 16
        开启报警喇叭 = 17
        关闭报警喇叭 = 18
        照片传输确认收到 = &H20
        请求重传照片数据 = &H21
        拍照 = &H22
        主服务器心跳确认 = &HF0
        主服务器下发命令 = &HF1

        分服务器发送心跳 = &H80
        分服务器回复下发命令确认 = &H81

    End Enum

    ''' <summary>
    ''' Each value is one bit, so several states share a word. For example, 请求设防 Or 探头1故障 gives
    ''' &amp;H11, and And tests each bit back. There is no Flags attribute, so ToString on &amp;H11
    ''' yields the number.
    ''' </summary>
    Public Enum EnumMelmeMexStateType As UInt16
        请求设防 = &H1
        请求撤防 = &H2
        请求SOS = &H4
        请求静音 = &H8
        探头1故障 = &H10
        探头2故障 = &H20
        喷雾器故障 = &H40
        取消SOS报警 = &H80
        拆机故障_主机被拆 = &H100

    End Enum


    ''' <summary>
    ''' Same bit scheme. The probe and sprayer fault bits &amp;H10, &amp;H20 and &amp;H40 match
    ''' EnumMelmeMexStateType.
    ''' </summary>
    Public Enum EnumMelmeMexAlertType As UInt16

        异常报警_有一个探头报警 = &H1
        喷雾报警_10秒内2个探头报警 = &H2 '10秒内2个探头报警
        主板掉电报警 = &H4
        主板电量低报警 = &H8
        探头1故障 = &H10
        探头2故障 = &H20
        喷雾器故障 = &H40
        ''' <summary>
        ''' The same bit &amp;H80 means 取消SOS报警 in EnumMelmeMexStateType, so read it according to
        ''' which word it came in.
        ''' </summary>
        SOS报警 = &H80
        拆机报警_主机被拆 = &H100
    End Enum

    Public Enum EnumMelmeMexUploadReason As Byte
        自动上传 = 0
        后台要求上传 = 1
        补传 = 2
        遥控器触发上传_过滤3秒内同一个按键事件 = 3
    End Enum

    Public Enum EnumMelmeMexLoginAck As Byte
        禁止登录 = 0
        允许登录 = 1
        修改参数 = 2
    End Enum

    Public Enum EnumMelmeMexCmdResult As Byte
        成功 = 0
        外设故障 = 1
        外设不存在 = 2
        其他原因 = 3
    End Enum

End Namespace
