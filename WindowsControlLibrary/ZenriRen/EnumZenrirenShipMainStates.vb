Namespace ZenriRen
''' <summary>
''' 运输的两个结束状态, 与五联单明细的 currentState 比较, 值取自 EnumFiveDataState:
''' 已卸货等待签收完成(卸货) 和 已签收确认(签收)。
''' </summary>
Public Enum ZenrirenShipMainStates As Byte
    ShipWaitingForRcvDone = EnumFiveDataState.卸货
    ReceiptConfirmed = EnumFiveDataState.签收
End Enum
End Namespace
