' Collects terminal state records in memory and writes them to the database in bulk on a timer.
' Add puts records into mainCache. On each tick, BatchTerminalStateStore swaps mainCache for an
' empty table under cacheLock, turns the swapped-out records into rows shaped by GetInitTable, and
' sends them with SqlBulkCopy through BeginWrite. If the bulk copy fails, the records go back into
' mainCache and are tried again on the next tick.
Imports System.Data.SqlClient
Imports System.Timers

Namespace MelmeMex
Public Class ClassMelmeMexStateDBManager
    ''' <summary>
    ''' Keys are KeyValuePair values of terminal ID and record. Add and the swap both take
    ''' cacheLock, so each record lands either in the table being written or in the fresh one.
    ''' </summary>
    Private mainCache As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private ReadOnly cacheLock As New Object
    Private WithEvents checkTimer As New Timers.Timer() ' 用于定期检查缓存数据库更新的定时器
    Private databaseConStr As String

    ''' <summary>
    ''' Interval is in milliseconds and the timer starts at once. Elapsed runs on a thread-pool
    ''' thread, so ticks run alongside calls to Add.
    ''' </summary>
    Public Sub New(ByVal interval As Integer, ByVal dbStr As String)

        ' 设置定时器
        With checkTimer
            .Interval = interval
            .Start()
        End With

        databaseConStr = dbStr
    End Sub


    Public Sub Add(ByVal dr As ClassMelmeMexState)
        Try
            If dr Is Nothing = False Then
                ' The key pairs the terminal ID with the record itself, so a record is skipped
                ' only when an equal pair is already cached.
                Dim kvp As New KeyValuePair(Of String, ClassMelmeMexState)(dr.TerminalID, dr)
                SyncLock cacheLock
                    If mainCache.ContainsKey(kvp) = False Then
                        mainCache.Add(kvp, dr) '当同一设备同一时刻发送多次相同数据时不添加，应对oilbox bug
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddTerminalState")
        End Try
    End Sub

    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchTerminalStateStore()
    End Sub

    Public Sub BatchTerminalStateStore()
        Try
            ' Count is read without the lock; a record added just after this check is picked up on
            ' the next tick.
            If mainCache.Count = 0 Then Exit Sub
            Dim tempCache As Hashtable = Hashtable.Synchronized(New Hashtable)
            SyncLock cacheLock
                ' Swapping references under the lock lets Add keep filling a fresh table while the
                ' old one is written without the lock held.
                tempCache = mainCache
                mainCache = Hashtable.Synchronized(New Hashtable)
            End SyncLock

            ' 开始批量入库
            Dim ie As IEnumerator = tempCache.GetEnumerator
            Dim dt As DataTable = GetInitTable()
            ' GetInitTable returns Nothing only after a logged exception, and in that case the
            ' swapped-out records are dropped, not restored.
            If dt Is Nothing Then
                tempCache = Nothing
                My.Application.Log.WriteEntry("datatable出错，退出")
                Exit Sub
            End If
            ' If the write fails, the swapped-out entries are put back into mainCache for the
            ' next tick.
            If Not BeginWrite(ie, dt, SqlBulkCopyOptions.KeepIdentity) Then
                SyncLock cacheLock
                    ' Only keys not added again since the swap are restored, so no entry ends up
                    ' in mainCache twice.
                    For Each entry As DictionaryEntry In tempCache
                        If mainCache.ContainsKey(entry.Key) = False Then mainCache.Add(entry.Key, entry.Value)
                    Next
                End SyncLock
            End If
            tempCache = Nothing
            dt = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_ElapsedTerminalState")
        End Try
    End Sub

    ''' <summary>
    ''' Turns every cached entry into a row, then sends all rows in one bulk copy. Returns False if
    ''' the copy fails. Any other exception is logged and also ends with False.
    ''' </summary>
    Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlBulkCopyOptions) As Boolean
        Try
            While ie.MoveNext
                Dim curDE As DictionaryEntry = ie.Current
                Dim sm As ClassMelmeMexState = curDE.Value
                SetValue(sm, dt)
            End While
            ' With no rows (an empty cache, or every SetValue failing), no connection is opened
            ' and the method reports True.
            If dt.Rows.Count > 0 Then
                Try
                    Using sbc As New SqlBulkCopy(databaseConStr, copyMode)
                        ' The destination comes from GetTableName for the current time, so records
                        ' go to whichever table it returns at write time, not at the time they
                        ' were added.
                        sbc.DestinationTableName = GetTableName(Now, EnumTableName.MelmeMexState)
                        ' A BatchSize equal to the row count sends all rows in one batch.
                        sbc.BatchSize = dt.Rows.Count
                        ' Columns map by name, so their order here need not follow GetInitTable;
                        ' the table's sn column has no mapping and is never copied.
                        sbc.ColumnMappings.Add("msgID", "msgID")
                        sbc.ColumnMappings.Add("cell", "cell")
                        sbc.ColumnMappings.Add("loc", "loc")
                        sbc.ColumnMappings.Add("GsmProvider", "GsmProvider")
                        sbc.ColumnMappings.Add("CountryCode", "CountryCode")
                        sbc.ColumnMappings.Add("terminalID", "terminalID")
                        sbc.ColumnMappings.Add("SerialNo", "SerialNo")
                        sbc.ColumnMappings.Add("ver", "ver")
                        sbc.ColumnMappings.Add("pass", "pass")
                        sbc.ColumnMappings.Add("lng", "lng")
                        sbc.ColumnMappings.Add("lat", "lat")
                        sbc.ColumnMappings.Add("workMode", "workMode")
                        sbc.ColumnMappings.Add("deviceState", "deviceState")
                        sbc.ColumnMappings.Add("alertState", "alertState")
                        sbc.ColumnMappings.Add("controlerID", "controlerID")
                        sbc.ColumnMappings.Add("uploadReason", "uploadReason")
                        sbc.ColumnMappings.Add("createDate", "createDate")
                        sbc.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteTerminalState" & ex.StackTrace)
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteTerminalState")
        End Try
    End Function

    ''' <summary>
    ''' Fills columns by position, so these indexes must follow the column order in GetInitTable
    ''' (createDate is 15, uploadReason 16). The row is added only after every assignment succeeds,
    ''' so a value that does not convert to its column type is logged and that record is left out of
    ''' the batch.
    ''' </summary>
    Public Sub SetValue(ByVal sm As ClassMelmeMexState, ByVal dt As DataTable)
        Try
            Dim dr As DataRow = dt.NewRow
            dr(0) = sm.MsgID
            dr(1) = sm.Cell
            dr(2) = sm.Loc
            dr(3) = sm.GsmProvider
            dr(4) = sm.CountryCode
            dr(5) = sm.TerminalID
            ' SerialNo passes through ClassMelmeMexManager.ToInt16Bits before going into the Short
            ' column.
            dr(6) = ClassMelmeMexManager.ToInt16Bits(sm.SerialNo)
            dr(7) = sm.ver
            dr(8) = sm.pass
            dr(9) = sm.lng
            dr(10) = sm.lat
            dr(11) = sm.workMode
            dr(12) = sm.deviceState
            dr(13) = sm.alertState
            dr(14) = sm.controlerID
            dr(15) = sm.createDate
            dr(16) = sm.uploadReason
            dt.Rows.Add(dr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetValueTerminalState")
        End Try


    End Sub

    ''' <summary>
    ''' These column types set the conversions SetValue relies on; the last column, sn, stays empty
    ''' in every row.
    ''' </summary>
    Public Function GetInitTable() As DataTable
        Try
            Dim dt As New DataTable
            dt.Columns.Add(New DataColumn("msgID", GetType(Byte)))
            dt.Columns.Add(New DataColumn("cell", GetType(Integer)))
            dt.Columns.Add(New DataColumn("loc", GetType(Integer)))
            dt.Columns.Add(New DataColumn("GsmProvider", GetType(Byte)))
            dt.Columns.Add(New DataColumn("CountryCode", GetType(Short)))
            dt.Columns.Add(New DataColumn("terminalID", GetType(String)))
            dt.Columns.Add(New DataColumn("SerialNo", GetType(Short)))
            dt.Columns.Add(New DataColumn("ver", GetType(Byte)))
            dt.Columns.Add(New DataColumn("pass", GetType(Integer)))
            dt.Columns.Add(New DataColumn("lng", GetType(Single)))
            dt.Columns.Add(New DataColumn("lat", GetType(Single)))
            dt.Columns.Add(New DataColumn("workMode", GetType(Byte)))
            dt.Columns.Add(New DataColumn("deviceState", GetType(Short)))
            dt.Columns.Add(New DataColumn("alertState", GetType(Short)))
            dt.Columns.Add(New DataColumn("controlerID", GetType(Byte)))
            dt.Columns.Add(New DataColumn("createDate", GetType(DateTime)))
            dt.Columns.Add(New DataColumn("uploadReason", GetType(Byte)))
            dt.Columns.Add(New DataColumn("sn", GetType(Integer)))
            Return dt
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInitTableTerminalState")
        End Try
        Return Nothing
    End Function

End Class


End Namespace
