' Query result codes where 成功 is 1, so a default zero reads as 查询失败.
Namespace TELVILIN
Public Enum EnumErrorCode As Int32
    查询失败 = 0
    成功 = 1
    未知 = 2
    用户名密码错误 = 3
    查询超时 = 4
End Enum
End Namespace
