Namespace ZJXL

    ''' <summary>
    ''' Only 1001 reports success. Codes 1007 to 1009 are undefined.
    ''' </summary>
    Public Enum EnumLoginResult

        接口执行成功 = 1001
        参数不正确_参数为空或查询时间范围不正确或参数数量不正确 = 1002
        车辆调用数量已达上限 = 1003
        接口调用次数已达上限 = 1004
        该API账号未授权指定所属行政区划数据范围 = 1005
        无结果 = 1006

        用户名或密码不正确 = 1010
        ''' <summary>
        ''' The value 1011 is set explicitly, as every member here is, so adding or removing members
        ''' nearby leaves it unchanged; without it, it would be 1011 anyway, following 1010.
        ''' </summary>
        IP不在白名单列表 = 1011
        账号已禁用 = 1012
        账号已过有效期 = 1013
        无接口权限 = 1014
        用户认证系统已升级_请使用令牌访问 = 1015
        令牌失效 = 1016
        系统异常 = 9001

    End Enum

End Namespace
