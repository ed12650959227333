' Turns an asynchronous change notification into a blocking lookup. GetResult stores the wanted
' call id and phone, clears the match flag and the event, then waits up to 56 seconds. Meanwhile
' the monitor's change handler scans each reported acknowledgement; on a match it stores the
' record, sets the flag and signals the event. Both paths share taxiDriverAckInfo,
' hasRecFiveDataResult, _callId and _callPhone, so each instance tracks one pending lookup at a
' time.
Imports System.Data.SqlClient
Imports System.Threading

Public Class ClassTaxiDriverAckTmpInterfaceManager

#Region "ClassTaxiDriverAckInfoManager"
    Private WithEvents taxiDriverAckinfoTmpMonitor As ClassMonitorDriverAckInfoTmpChange
    Private hasRecFiveDataResult As Boolean = False
    ''' <summary>
    ''' Starts unsignaled; one Set releases the waiting GetResult, and the event then resets itself.
    ''' </summary>
    Private sp As New AutoResetEvent(False)
    Private taxiDriverAckInfo As New ClassTaxiDriverAckInfo
    Private taxiDriverAckInfoManager As New ClassTaxiDriverAckInfoManager

#End Region

    Public Property recStr As String  '记录异常信息的字符串

    Private _callId As Integer
    Private _callPhone As String

    Private _dbStr As String

    Public Sub New(ByVal sqlConn As SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        Me.taxiDriverAckinfoTmpMonitor = New ClassMonitorDriverAckInfoTmpChange(sqlConn, dbStr, isWriteLog)
        _dbStr = dbStr
        Me.recStr = ""
    End Sub
    Public Function GetResult(ByVal callID As Integer, ByVal callPhone As String) As ClassTaxiDriverAckInfo
        Try
            hasRecFiveDataResult = False
            taxiDriverAckInfo = New ClassTaxiDriverAckInfo
            sp.Reset()
            _callId = callID
            _callPhone = callPhone

            ' The WaitOne return value is ignored and the flag decides the outcome, so a timeout
            ' after 56000 ms yields a fresh object with success False.
            sp.WaitOne(56000)
            If hasRecFiveDataResult Then
                taxiDriverAckInfo.success = True
                Return taxiDriverAckInfo
            Else
                taxiDriverAckInfo.success = False
                Return taxiDriverAckInfo
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiDriverAckInfo_ GetResult")
        End Try
        ' Reached only after an exception is caught, so callers can receive Nothing.
        Return Nothing
    End Function
    Private Sub taxiDriverAckinfoTmpMonitor_taxiDriverAckinfoChangeEvent(ByVal sender As Object,
                                                                             ByVal e As System.Data.SqlClient.SqlNotificationEventArgs,
                                                                             ByVal taxiCallAckSmsList As System.Collections.Generic.List(Of ClassTaxiDriverAckInfo)) Handles taxiDriverAckinfoTmpMonitor.taxiDriverAckinfoChangeEvent
        Try
            recStr = recStr & String.Format("执行taxiDriverAckinfoChangeEvent,{0}", Now)

            For Each taxiDriverAck As ClassTaxiDriverAckInfo In taxiCallAckSmsList
                recStr = recStr & String.Format("判断callid:{0},callPhoneNum:{1},_callPhone:{2}", taxiDriverAck.callId, taxiDriverAck.callPhoneNum, _callPhone)
                ' callId is a UShort, so a _callId outside 0 to 65535, such as 70000, never
                ' matches. The loop does not exit on a match, so the last matching entry wins.
                If taxiDriverAck.callId = _callId And taxiDriverAck.callPhoneNum = _callPhone Then '有数据进来了
                    '进行赋值
                    taxiDriverAckInfo = taxiDriverAck
                    hasRecFiveDataResult = True
                    sp.Set()
                End If
            Next


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "taxiDriverAckinfoTmpMonitor_taxiDriverAckinfoChangeEvent")
        End Try
    End Sub

End Class
