''' <summary>
''' Walks a list of zone alerts in order, remembering the previous item's state. It raises
''' FilterBegin for the first known state and FilterChange each time 出区域 and 入区域 alternate, while
''' repeated states raise nothing. Both events pass the whole list as sender, the current alert and
''' its new state.
''' </summary>
Public Class ClassZoneReportFilter

    ''' <summary>
    ''' 开始过滤事件
    ''' </summary>
    Public Event FilterBegin(ByVal sender As Object, ByVal za As ClassZoneAlert, ByVal zoneAlertType As EnumZoneState)

    ''' <summary>
    ''' 过滤改变 从出到入或从入到出
    ''' </summary>
    Public Event FilterChange(ByVal sender As Object, ByVal za As ClassZoneAlert, ByVal zoneAlertType As EnumZoneState)

    ''' <summary>
    ''' 批量处理一堆数据
    ''' </summary>
    Public Sub BatchReport(ByVal cza As List(Of ClassZoneAlert))
        Try
            Dim index = 0
            ' Example: 出区域, 出区域, 入区域, 未知, 入区域 raises Begin(出区域), then Change(入区域), then
            ' Begin(入区域), because an 未知 item resets oldState.
            Dim oldState As EnumZoneState = EnumZoneState.未知
            While index < cza.Count
                Dim temp = cza(index)
                Select Case temp.ZoneAlertType
                    Case EnumZoneState.出区域
                        '上一次是出区域不做处理否则是从入到出改变了
                        Select Case oldState
                            Case EnumZoneState.出区域
                            Case EnumZoneState.入区域
                                RaiseEvent FilterChange(cza, cza(index), EnumZoneState.出区域)
                            Case EnumZoneState.未知
                                RaiseEvent FilterBegin(cza, cza(index), EnumZoneState.出区域)
                        End Select

                    Case EnumZoneState.入区域
                        '第一个入的时候
                        Select Case oldState
                            Case EnumZoneState.出区域
                                RaiseEvent FilterChange(cza, cza(index), EnumZoneState.入区域)
                            Case EnumZoneState.入区域
                            Case EnumZoneState.未知
                                RaiseEvent FilterBegin(cza, cza(index), EnumZoneState.入区域)
                        End Select
                    Case EnumZoneState.未知
                End Select
                '计算一个新的状态
                oldState = temp.ZoneAlertType
                temp = Nothing
                index += 1
            End While
        Catch ex As Exception
            ' A Nothing list, or an exception thrown by an event handler, ends the batch here, and
            ' the remaining items are not processed.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchReport")
        End Try
    End Sub

End Class
