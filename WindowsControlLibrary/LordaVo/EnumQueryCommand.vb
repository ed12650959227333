Namespace LordaVo
''' <summary>
''' 参数查询（&amp;H4A）的查询类型，也是参数应答（&amp;H22）内容的第一个字节
''' </summary>
Public Enum EnumQueryCommand As Byte
    查询车台地址 = 1
    查询车台ID号 = 2
    查询车台发送时间间隔 = 3
    查询速度报警门限阀制 = 4
    查询模拟量值 = 5
    查询车台端口号 = 6
    查询车台所在的位置信息 = 7
    查询车台设置的IP地址 = 8
    查询压缩码非压缩码 = 9
    查询各种开关量状态 = 10
    查询车台状态 = 11
End Enum
End Namespace
