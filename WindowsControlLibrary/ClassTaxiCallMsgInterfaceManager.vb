''' <summary>
''' Turns a table-change notification into a blocking call: GetResult stores a row id and phone
''' number in shared fields, clears the flag and result, then waits on an AutoResetEvent. The
''' monitor raises taxiCallMsgTableChanged with a SqlNotificationEventArgs. The handler looks up a
''' record by the stored row id and phone, and if it finds one it stores the record, sets the flag
''' and signals the event, which releases the wait. The fields have no locking, so the handler reads
''' whatever values the last GetResult wrote.
''' </summary>
Public Class ClassTaxiCallMsgInterfaceManager
    Private WithEvents taxiCallMsgMonitor As ClassMonitorTaxiCallMsgChange
    Private hasRecFiveDataResult As Boolean = False '记录是否获取了所需的数据
    Private sp As New Threading.AutoResetEvent(False)
    Private taxiCallMsg As New ClassTaxiCallMsg '记录取得的结果
    Private taxiCallMsgManager As New ClassTaxiCallMsgManager
    Private recStrValue As String '记录事件收到的cellMsg
    Private _rowIdValue As Integer
    Private _callPhoneValue As String = ""
    Private _dbStr As String

    Public Property _rowId() As Integer
        Get
            Return _rowIdValue
        End Get
        Set(ByVal value As Integer)
            _rowIdValue = value
        End Set
    End Property

    Public Property _callPhone() As String
        Get
            Return _callPhoneValue
        End Get
        Set(ByVal value As String)
            _callPhoneValue = value
        End Set
    End Property

    Public Property recStr() As String
        Get
            Return recStrValue
        End Get
        Set(ByVal value As String)
            recStrValue = value
        End Set
    End Property

    Public Sub New(ByVal sqlConn As SqlClient.SqlConnection, ByVal dbStr As String, ByVal isWriteLog As Boolean)
        taxiCallMsgMonitor = New ClassMonitorTaxiCallMsgChange(sqlConn, dbStr, isWriteLog)
        _dbStr = dbStr
    End Sub

    Public Function GetResult(ByVal monitorLine As Integer, ByVal callPhone As String) As ClassTaxiCallMsg
        Try
            _rowId = monitorLine
            _callPhone = callPhone
            ' These are cleared before waiting so that a result or signal from an earlier event
            ' cannot end this wait or mark it successful.
            hasRecFiveDataResult = False
            taxiCallMsg = New ClassTaxiCallMsg
            sp.Reset()
            ' The wait ends when the handler calls Set or after 56000 ms. Its return value is not
            ' used; the flag alone decides success.
            sp.WaitOne(56000) '56秒超时
            If hasRecFiveDataResult Then '如果获取到了5条数据
                taxiCallMsg.success = True
                Return taxiCallMsg
            Else
                taxiCallMsg.success = False
                Return taxiCallMsg '返回结果
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallMsgInterfaceManager_GetTaxiCallMsg")
        End Try
        ' This is reached only after an exception was logged, so callers get Nothing instead of a
        ' result with success set to False.
        Return Nothing
    End Function


    Private Sub taxiCallMsgMonitor_taxiCallMsgTableChanged(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlNotificationEventArgs, ByVal sqlconn As System.Data.SqlClient.SqlConnection) Handles taxiCallMsgMonitor.taxiCallMsgTableChanged
        Try
            Dim sb As New Text.StringBuilder
            sb.AppendLine(String.Format("taxiCallMsgTableChanged,rowid:{0},callPhone:{1}", _rowId, _callPhone))
            Dim tmpStr As String = ""
            ' A Nothing result leaves the flag and event untouched, so GetResult keeps waiting for
            ' a later change or its timeout.
            Dim t As ClassTaxiCallMsg = taxiCallMsgManager.GetClassBySnCallPhone(sqlconn, _rowId, _callPhone, tmpStr)
            If Not t Is Nothing Then
                sb.AppendLine("tcmm:" & t.ToString)
                sb.AppendLine("sqlStr:" & tmpStr)
                taxiCallMsg = t
                ' Text is appended on every successful lookup and never cleared here, so recStr
                ' grows across calls.
                recStr = recStr & sb.ToString '记录事件收到的cellMsg
                hasRecFiveDataResult = True '收到了需要的记录
                sp.Set() '设置借口返回结果
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "taxiCallMsgMonitor_taxiCallMsgTableChanged")
        End Try
    End Sub

End Class
