' Groups report rows for one call source, which defaults to 未知, with success and failure counts.
Namespace Voice
Public Class ClassTaxiCallRecordReportTotal
    Public Property callSrc As EnumAccessDeviceType = EnumAccessDeviceType.未知
    Public Property recordList As New List(Of ClassTaxiCallRecordReport)
    Public Property successCount As Integer
    Public Property failCount As Integer

End Class
End Namespace
