Namespace Voice
    ''' <summary>
    ''' 一个呼叫来源的叫车次数；callSrc 为 所有 时是合计。
    ''' </summary>
    Public Class ClassTaxiCallCountReport
        Public Property callSrc As EnumAccessDeviceType
        Public Property callCount As Integer
    End Class
End Namespace
