Namespace ZenriRen
''' <summary>
''' Unnumbered members follow 5 as 6 to 12, so 未卸货状态 is 12. All values stay within a Byte
''' (0 to 255); From_Stock_Arrived is the same state as 到货.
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
    ''' <summary>
    ''' Takes 9 by counting on from 未签收状态 = 5 through 到货 (6), 卸货 (7) and 拒绝签收 (8), so inserting a
    ''' member above it shifts every implicit value after it.
    ''' </summary>
    ERP正在处理
    ERP部分签收
    ''' <summary>
    ''' ERP取消 is 11, and explicit numbering resumes at 21, leaving 13 to 20 unused.
    ''' </summary>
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
    '五联单流程(表头/明细)的状态
    None = 50
    ''' <summary>
    ''' The flow codes 51 to 65 are consecutive with no gaps.
    ''' </summary>
    Create = 51
    ReceiveConfirm = 52
    SupervisorConfirm = 53
    SupervisorConfirmApproved = 54
    ReceiveGoods = 55
    RejectSucess = 56
    PartialReceive = 57
    WaitReceive = 58
    NotAllReceived = 59
    SotoWarehouse = 60
    SotoWarehouseComplete = 61
    IncompleteDelivery = 62
    completeDelivery = 63
    GodownLevelOneApprove = 64
    GodownLevelTwoApprove = 65
    '签收的状态
    AlreadySign = 70
    ''' <summary>
    ''' The signing codes 71 to 75 follow AlreadySign without gaps.
    ''' </summary>
    ReadyToRun = 71
    AlreadyUpload = 72
    AlreadySignInField = 73
    AlreadySignOutField = 74
    AlreadySignInStore = 75
    '中转库(站)的状态
    InTransitWaitForSealing = 80
    ''' <summary>
    ''' The transfer-station codes 81 to 91 are consecutive.
    ''' </summary>
    InTransitIsSealed = 81
    InTransitWaitForOut = 82
    InTransitWaitForStore = 83
    StationIsUnloaded = 84
    StationIsUnloadOver = 85
    StationIsAck = 86
    StationIsLoading = 87
    StationIsLoadOver = 88
    StationSpecialShipment = 89
    SystemArchive = 90
    FiveDoc = 91
    '统计报表的状态: 到货、在安装中、已安装
    From_Stock_Arrived = 到货
    ''' <summary>
    ''' The report codes start at 96 because From_Stock_Arrived reuses 6 from 到货, so the values 92
    ''' to 95 stay unused.
    ''' </summary>
    From_Infactory_InSite = 96
    From_Infactory_Installed = 97
    '分线运输的状态
    分线出站 = 100
    分线入站 = 101
    在站 = 102
    转厂 = 103
    成功 = 104
    待转派 = 105
    配送中 = 106
    配载路由 = 107
    通提返回 = 108
    通提已完成 = 109
    问题件 = 110
    问题件入站 = 111
    问题件出站 = 112
    问题件返货入库 = 113
    问题件返货出库 = 114
    '手机端上报的运输环节
    转移 = 120
    装车 = 121
    未确认 = 122
    配载 = 123
    送达 = 124
    预计送达 = 125
    延期送达 = 126
    延期预计送达 = 127
    完成卸货 = 128
    延期完成卸货 = 129
    拒收 = 130
    拒收签收 = 131
    拒收完成签收 = 132
    延期完成签收 = 133
End Enum
End Namespace
