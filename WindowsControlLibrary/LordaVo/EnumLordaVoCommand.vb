' Int32 protocol command codes. The hex values are sparse (for example &H15, &H16 and &H19 are
' absent), so casting an unlisted code gives an unnamed value rather than an error.
Namespace LordaVo
Public Enum EnumLordaVoCommand As Int32
    测试网络连接状态 = &H0
    上传接收到正确命令的确认信息 = &H10
    非压缩的定位信息 = &H11
    压缩的定位信息 = &H12
    短消息 = &H13
    上传接收到错误命令的信息格式 = &H14
    紧急报警信息 = &H17
    车台向控制中心发送点名定位信息 = &H18
    车台向控制中心上传盲区补偿数据包 = &H1A
    参数应答 = &H22
    设置时间间隔 = &H30
    断油断电 = &H31
    下发短消息 = &H32
    修改固定短消息 = &H33
    设置车台发送对象的IP地址 = &H34
    设置车台ID号码 = &H35
    设置允许通话号码 = &H37
    点名 = &H38
    监听 = &H39
    设置超速报警门限 = &H3A
    控制中心设置车台发送数据格式命令 = &H3F
    参数查询 = &H4A
    下发确认信息 = &H60
    透明传输 = &H80
    黄工透传板 = &H81
End Enum
End Namespace
