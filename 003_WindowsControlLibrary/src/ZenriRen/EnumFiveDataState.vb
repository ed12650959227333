Namespace ZenriRen
''' <summary>
''' Unnumbered members follow 5 as 6 to 12, so 未卸货状态 is 12.
''' </summary>
Public Enum EnumFiveDataState As Byte
    未出发 = 0
    在途 = 1
    签收 = 2
    未知 = 3
    '过滤
    所有状态 = 4
    '过滤签收
    未签收状态 = 5
    到货
    卸货
    拒绝签收
    ERP正在处理
    ERP部分签收
    ERP取消
    未卸货状态
    中转库车辆解绑 = 21
    中转库卸货确认 = 22
    中转库启运 = 23
    港口车辆解绑 = 31
    港口卸货确认 = 32
    战略中转库车辆解绑 = 41
    战略中转库卸货确认 = 42
    战略中转库启运 = 43
End Enum
End Namespace
