' Buffers alert messages per terminal in memory and periodically bulk-copies them into a SQL
' Server alert table. Add appends each message to its terminal's list and stamps it with a
' strictly increasing per-terminal time. A repeating timer calls BatchAlertdataStore, which swaps
' out the whole buffer under cacheLock. It writes each terminal's first message with triggers
' enabled and the remaining messages in a second bulk copy without triggers. GetInitTable defines
' the column layout that SetValue fills by position and that both writers map by name; rows that
' fail the triggered write are appended to a per-day file.
Imports System.Threading
Imports System.Collections.Hashtable
Public Class ClassWriteAlert

    ''' <summary>
    ''' Maps terminal ID to a List(Of ClassSendMsg) in arrival order. BatchAlertdataStore replaces
    ''' the whole table under cacheLock, so readers must not keep a reference across a flush.
    ''' </summary>
    Private mainCache As Hashtable
    Private ReadOnly cacheLock As New Object
    ''' <summary>
    ''' Timers.Timer raises Elapsed on a pool thread, so flushes can run at the same time as Add
    ''' calls from other threads.
    ''' </summary>
    Private WithEvents checkTimer As Timers.Timer
    Private databaseConStr As String

    ''' <summary>
    ''' Holds messages from a failed triggered write until they are appended to the fail file and
    ''' cleared in the same flush.
    ''' </summary>
    Private failCache As Hashtable

    ''' <summary>
    ''' Builds one file per day, for example the startup folder, then the eight-digit yyyyMMdd day,
    ''' then failalert.Mem, so appends from the same day land in the same file.
    ''' </summary>
    Public Function GetFailFile() As String
        Return Application.StartupPath + "\" + Now.ToString("yyyyMMdd") + "failalert.Mem"
    End Function

    ''' <summary>
    ''' The timer starts immediately, so a flush can fire before the caller does anything else;
    ''' interval is in milliseconds.
    ''' </summary>
    Sub New(ByVal interval As Integer, ByVal dbStr As String)
        mainCache = Hashtable.Synchronized(New Hashtable)
        checkTimer = New Timers.Timer
        failCache = Hashtable.Synchronized(New Hashtable)

        With checkTimer
            .Interval = interval
            .Start()
        End With
        databaseConStr = dbStr
    End Sub

    ''' <summary>
    ''' Exceptions are logged and swallowed, so a bad message is dropped without notifying the
    ''' caller.
    ''' </summary>
    Public Sub Add(ByVal sm As ClassSendMsg)
        Dim dataList As List(Of ClassSendMsg), tempObj As ClassSendMsg
        Try
            If sm IsNot Nothing Then
                ' Altitude values of 32767 or more are stored as 0 before the message is cached.
                If sm.altitude >= 32767 Then
                    sm.altitude = 0
                End If
                ' The lock covers both the lookup and the insert, so two threads adding the first
                ' message for one terminal cannot both create a list.
                SyncLock cacheLock
                    dataList = mainCache(sm.MyTerminalID)
                    If dataList Is Nothing Then
                        dataList = New List(Of ClassSendMsg)
                        sm.SystemTime = Now
                        dataList.Add(sm)
                        mainCache.Add(sm.MyTerminalID, dataList)
                    Else
                        ' Later messages get the previous entry's SystemTime plus one second
                        ' instead of Now, so within one buffer times per terminal are unique and
                        ' increasing. Example: the first message is stamped 10:00:00, and the next
                        ' two become 10:00:01 and 10:00:02, however close together they arrived.
                        tempObj = dataList(dataList.Count - 1)
                        sm.SystemTime = DateAdd(DateInterval.Second, 1, tempObj.SystemTime)
                        dataList.Add(sm)
                        mainCache(sm.MyTerminalID) = dataList
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddAlert")
        End Try
    End Sub

    ''' <summary>
    ''' Each elapsed tick triggers a full flush of whatever has been buffered since the previous
    ''' swap.
    ''' </summary>
    Private Sub checkTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchAlertdataStore()
    End Sub

    Public Sub BatchAlertdataStore()
        Try
            ' An empty buffer returns before any DataTable or database work.
            If mainCache.Count = 0 Then
                Return
            End If
            Dim tempTable As Hashtable   'tempTable key 为字符串
            tempTable = Hashtable.Synchronized(New Hashtable)

            ' Swapping in a fresh table lets Add keep running while the old buffer is written
            ' outside the lock.
            SyncLock cacheLock
                tempTable = mainCache
                mainCache = Hashtable.Synchronized(New Hashtable())
            End SyncLock

            Dim ie As IEnumerator = tempTable.GetEnumerator
            Dim dt As DataTable = GetInitTable()
            ' GetInitTable returns Nothing only after logging an exception; in that case the
            ' swapped-out messages are discarded.
            If dt Is Nothing Then
                tempTable = Nothing
                My.Application.Log.WriteEntry("datatable出错，退出")
                Exit Sub
            End If

            ' Keyed by terminal ID, so it ends up holding the first message of each terminal's
            ' list. Example: a terminal with three buffered messages puts one here and two in
            ' sorted.
            Dim dis As New Dictionary(Of String, ClassSendMsg)()
            ' Keyed by the (SystemTime, terminal ID) pair; the one-second stamping in Add keeps
            ' these pairs distinct within a terminal's list.
            Dim sorted As Hashtable = Hashtable.Synchronized(New Hashtable)
            While ie.MoveNext
                Dim one As DictionaryEntry = ie.Current
                Dim dataList As List(Of ClassSendMsg) = one.Value
                If dataList IsNot Nothing Then
                    For Each sm As ClassSendMsg In dataList
                        If Not dis.ContainsKey(sm.MyTerminalID) Then
                            dis.Add(sm.MyTerminalID, sm)
                        Else
                            '将系统时间重复的数据暂缓写入数据库;
                            sorted.Add(New KeyValuePair(Of DateTime, String)(sm.SystemTime, sm.MyTerminalID), sm)
                        End If
                    Next
                End If
            End While
            ie = dis.GetEnumerator
            dt = GetInitTable()
            ' Only this first-message batch uses FireTriggers, and only its failure is recorded in
            ' failCache; its enumerator yields KeyValuePair, which BeginWriteTri expects.
            If Not BeginWriteTri(ie, dt, SqlClient.SqlBulkCopyOptions.FireTriggers, "trig") Then
                For Each kv As KeyValuePair(Of String, ClassSendMsg) In dis
                    failCache(kv.Key) = kv.Value
                Next
            End If

            ' Locking SyncRoot makes the save and clear one step relative to other code that locks
            ' the same root.
            SyncLock failCache.SyncRoot
                If failCache.Count > 0 Then
                    SaveMemFileFromHashtable(GetFailFile, failCache, "BatchAlertDataStore", IO.FileMode.Append)
                    failCache.Clear()
                End If
            End SyncLock

            ie.Reset()
            ie = sorted.GetEnumerator
            dt = GetInitTable()
            ' A Hashtable enumerator yields DictionaryEntry, which is the type BeginWrite casts
            ' to; the Boolean result is not used here.
            BeginWrite(ie, dt, SqlClient.SqlBulkCopyOptions.Default, "default")

            sorted = Nothing
            dis = Nothing
            tempTable = Nothing
            dt = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchAlertDataStore")
        End Try
    End Sub

    ''' <summary>
    ''' Fills dt from the enumerator, then sends all rows in one batch. It returns False if the bulk
    ''' copy or the row loop throws, and True when nothing needed writing.
    ''' </summary>
    Public Function BeginWriteTri(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlClient.SqlBulkCopyOptions, ByVal src As String) As Boolean
        Try
            Dim one As KeyValuePair(Of String, ClassSendMsg)
            Dim cm As ClassSendMsg
            ' Rows that SetValue skips or fails on are simply absent, so dt.Rows.Count can be less
            ' than the number of messages.
            While ie.MoveNext
                one = ie.Current
                cm = one.Value
                SetValue(cm, dt)
            End While

            If dt.Rows.Count > 0 Then
                Try
                    Dim dataBaseCmd As New SqlClient.SqlBulkCopy(databaseConStr, copyMode)
                    Using dataBaseCmd
                        ' The destination table is chosen from the current time at write time, not
                        ' from each message's time.
                        dataBaseCmd.DestinationTableName = GetTableName(Now, EnumTableName.alert)
                        ' Setting BatchSize to the row count sends the whole table as a single
                        ' batch.
                        dataBaseCmd.BatchSize = dt.Rows.Count
                        dataBaseCmd.ColumnMappings.Add("TerminalID", "TerminalID")
                        dataBaseCmd.ColumnMappings.Add("date", "date")
                        dataBaseCmd.ColumnMappings.Add("Message", "Message")
                        dataBaseCmd.ColumnMappings.Add("longititude", "longititude")
                        dataBaseCmd.ColumnMappings.Add("latitude", "latitude")
                        dataBaseCmd.ColumnMappings.Add("speed", "speed")
                        dataBaseCmd.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteAlert src11:" & src)
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWriteAlert.BeginWrite src22:" & src)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Same flow as BeginWriteTri, but it reads Hashtable entries (DictionaryEntry) instead of
    ''' KeyValuePair items.
    ''' </summary>
    Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlClient.SqlBulkCopyOptions, ByVal src As String) As Boolean
        Try
            Dim one As DictionaryEntry
            While ie.MoveNext
                one = ie.Current
                SetValue(one.Value, dt)
            End While

            If dt.Rows.Count > 0 Then
                Try
                    Dim dataBaseCmd As New SqlClient.SqlBulkCopy(databaseConStr, copyMode)
                    Using dataBaseCmd
                        dataBaseCmd.DestinationTableName = GetTableName(Now, EnumTableName.alert)
                        dataBaseCmd.BatchSize = dt.Rows.Count
                        dataBaseCmd.ColumnMappings.Add("TerminalID", "TerminalID")
                        dataBaseCmd.ColumnMappings.Add("date", "date")
                        dataBaseCmd.ColumnMappings.Add("Message", "Message")
                        dataBaseCmd.ColumnMappings.Add("longititude", "longititude")
                        dataBaseCmd.ColumnMappings.Add("latitude", "latitude")
                        dataBaseCmd.ColumnMappings.Add("speed", "speed")
                        dataBaseCmd.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteAlert src12:" & src)
                    Return False
                End Try
            End If
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWriteAlert.BeginWrite src22:" & src)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Adds one row only when MyRecBytesTotal is numeric; otherwise the message is silently
    ''' skipped.
    ''' </summary>
    Public Sub SetValue(ByVal sm As ClassSendMsg, ByVal dt As DataTable)
        Try
            Dim mss As String = ""
            If IsNumeric(sm.MyRecBytesTotal) Then
                mss = GetAlertStr(sm.MyRecBytesTotal, sm.MyRemoteHostIP)
                Dim dr As DataRow = dt.NewRow
                ' Columns are set by index, so this order must match the column order built in
                ' GetInitTable.
                dr(0) = sm.MyTerminalID
                dr(1) = sm.MyRecDate
                dr(2) = mss
                dr(3) = sm.MyRecLongtitude
                dr(4) = sm.MyRecLatitude
                dr(5) = sm.MyRecSpeed
                dt.Rows.Add(dr)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetValueAlert")
        End Try
    End Sub


    ''' <summary>
    ''' Column names here are the source names in the bulk-copy mappings and must keep the same
    ''' spelling, including longititude.
    ''' </summary>
    Public Function GetInitTable() As DataTable
        Try
            Dim dt As DataTable = New DataTable
            dt.Columns.Add(New DataColumn("TerminalID", GetType(String)))
            dt.Columns.Add(New DataColumn("date", GetType(DateTime)))
            dt.Columns.Add(New DataColumn("Message", GetType(String)))
            dt.Columns.Add(New DataColumn("longititude", GetType(Single)))
            dt.Columns.Add(New DataColumn("latitude", GetType(Single)))
            dt.Columns.Add(New DataColumn("speed", GetType(Single)))
            Return dt
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInitTableAlert")
        End Try
        Return Nothing
    End Function
End Class
