' Numeric codes for two device protocols, kept as enums so that raw integers and bytes can be cast
' to named values and back. MC8000 holds channel and terminal operation codes and the one-byte
' terminal command and reply codes. TordaTor holds result codes, dispatch-call results and command
' bytes. Only the values matter, so renumbering a member changes what is sent.
Namespace MC8000

    ''' <summary>
    ''' Codes 5 to 8 are not defined, so a received 5 casts to an unnamed value; Enum.IsDefined
    ''' tells such values apart.
    ''' </summary>
    Public Enum EnumOprCode

        connectChannel = 1 '连接数据通道()
        closeChannnel = 2  '关闭数据通道()
        openTerminal = 3   '打开指定终端()
        CloseTerminal = 4  '关闭指定终端()
        openAllTerminal = 9 '连接打开所有终端()
        openSectionTerminal = 10 '连接打开部分终端()
        queryTerminalState = 11     '查询所有终端当前通道状态()
        queryTerminalBuffer = 12    '查询所有终端当前缓存数据量()
        clearTerminalBuffer = 13    '清空所有终端缓存数据()

        heart = 99

    End Enum


    ''' <summary>
    ''' Several replies are their command plus one, for example IC卡查询 &amp;H93 and IC卡查询响应 &amp;H94,
    ''' or 检查硬件状态 &amp;HA7 and 硬件状态检测结果 &amp;HA8. Every value fits in the Byte.
    ''' </summary>
    Public Enum EnumTerminalCommand As Byte

        照相 = &H76 '118
        设置自动照相间隔时间 = &H77 '119

        显示调度中心的调度命令 = &H72 '114
        应答内容 = &H73
        主动上传短语 = &H75
        发送货号 = &H81

        断油断电 = &H98
        取消断油断电 = &H99

        校时 = &HA0
        更改心跳间隔时间 = &HA2
        双向数据透明传输通道1 = &HA1
        双向数据透明传输通道2 = &HA6
        查询照片目录 = &HA3
        查询指定序号的照片 = &HA5
        检查硬件状态 = &HA7
        硬件状态检测结果 = &HA8
        清空NANDFLASH = &HA9

        双向数据透明传输通道3 = &HB1
        双向数据透明传输通道4 = &HC1


        监听 = &H97
        IC卡查询 = &H93
        IC卡查询响应 = &H94
        设置固定短语 = &H71
        设置固定短语证实 = &H74
        预设中心号码 = &H8F
        点名 = &H8E
        圆形区域范围设置 = &H90
        矩形区域范围设置 = &H91
        区域限制取消 = &H95

        手动报警取消 = &H96
        设置IO信号触发照相后照片的处理方式 = &H9B
        设置触发照相用IO信号的触发电平 = &H9D
        设置超速的持续时间 = &H9C

        设置允许呼入的电话号码 = &H92
        设置允许呼出的电话号码 = &H9A
        '10.1 终端应答（V1.6）
        GPS信息 = &H1 '1 GPS信息 选择通道号 GPS信息结构
        GPS信息1 = &H2 '2 GPS信息1 选择通道号 GPS信息结构1
        照片_未结束 = &H3 '3 照片 选择通道号 照片结构 照片 小于1000个字节时的回复
        照片_结束 = &H4 '4 照片 选择通道号 照片结构 照片 大于1000个字节时最后一个回复
        照片目录查询结果_未结束 = &H5 '5 照片目录查询 选择通道号 照片目录查询结果结构
        照片目录查询结果_结束 = &H6 '6 照片目录查询 选择通道号 照片目录查询结果结构
        设置车辆点火且运动时GPS传输方式 = &H79 ' 121 GPS传输方式设置 选择通道号 GPS传输方式设置结构
        设置车辆熄火或静止时GPS传输方式 = &H89 '137
        设置超速报警命令 = &H8A ' 138
        设置判断车辆静止的速度阈值 = &H8B '139

    End Enum


End Namespace

Namespace TordaTor

    Public Enum EnumResult As Byte
        成功 = 0
        校验错误 = 1
        长度错误 = 2
        不支持此命令 = 3
        长度过长 = 4

        取消报警成功 = 32
        切断油电成功 = 48
        恢复油电成功 = 64
    End Enum

    Public Enum EnumDianZhaoResult As Byte
        终端收到电召信息 = 0
        车辆熄火 = 1
        车辆抢答 = 2
        车辆放弃 = 3
    End Enum

    ''' <summary>
    ''' 设备注册包 and 要求注册 share 20, and 报警包 and 取消报警_切断油电_恢复油电 share 188, so ToString or Enum.GetName
    ''' on those values gives only one of the two names. Values mix hex and decimal, so check a new
    ''' value against all of them. 设备重启 &amp;HFF is the largest value a Byte holds.
    ''' </summary>
    Public Enum EnumCommand As Byte
        设备注册包 = 20
        要求注册 = 20
        定位点名 = 14
        电召命令 = 30       '智能车载终端 语音电召或自己抢答
        经纬度包 = 37

        报警包 = 188 ' 0xbc
        取消报警_切断油电_恢复油电 = 188

        超速限制设置 = 51
        疲劳驾驶设置 = 67
        检测时间设置 = 57
        有效设置 = &H45 '69
        设备版本 = 42
        GPRS模块序列号 = 45
        同步包 = 244
        设备编码设置 = &H31 ' 49
        IP端口设置 = &H36 '54
        命令号码设置 = 27
        短信中心设置 = 59
        控制中心设置 = 60
        本机号码设置 = 62
        监听 = 252
        下发GPRS短信 = 11
        设备重启 = &HFF '255

    End Enum


End Namespace
