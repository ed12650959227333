Imports System.Data.SqlClient
Imports System.Timers
''' <summary>
''' 油量变化记录的缓存写库：Add 把超过油量门限的定位记录放入缓存，每个定时周期批量写入 OilData 表。
''' </summary>
Public Class ClassWriteOilDB
    ''' <summary>
    ''' Maps a running number to each pending ClassSendMsg. BatchOilStore swaps the whole table out,
    ''' so Add always writes to the current instance.
    ''' </summary>
    Private mainCache As Hashtable
    Private WithEvents checkTimer As System.Timers.Timer
    Private databaseConStr As String
    ''' <summary>
    ''' This is the next cache key. It is reset to 0 with each swap, so keys stay unique within one
    ''' cache.
    ''' </summary>
    Private sn As Integer = 0
    ''' <summary>
    ''' Guards Add and the swap together, so no record is added to a cache that has already been
    ''' taken for writing.
    ''' </summary>
    Private ReadOnly cacheLock As New Object
    Public Const OilTableName As String = "OilData"

    Public Sub New(ByVal interval As Integer, ByVal dbStr As String)
        mainCache = Hashtable.Synchronized(New Hashtable)
        checkTimer = New System.Timers.Timer
        With checkTimer
            ' The interval is in milliseconds. Elapsed fires on a thread-pool thread, so writes
            ' run alongside Add.
            .Interval = interval
            .Start()
        End With
        databaseConStr = dbStr
    End Sub

    Public Sub Add(ByVal sm As ClassSendMsg)
        Try
            If sm Is Nothing = False Then
                SyncLock cacheLock
                    mainCache.Add(sn, sm)
                    sn = sn + 1
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWriteOilDB_Add")
        End Try
    End Sub

    Private Sub checkTimer_Elapsed(sender As System.Object, e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchOilStore()
    End Sub

    '将缓存中的油量记录存到数据库中
    Public Sub BatchOilStore()
        Try
            ' This check runs outside the lock. A record added just after it is picked up on the
            ' next tick.
            If mainCache.Count = 0 Then
                Exit Sub
            End If
            Dim writeCacheTmp As Hashtable
            SyncLock cacheLock
                writeCacheTmp = mainCache
                sn = 0
                mainCache = Hashtable.Synchronized(New Hashtable)
            End SyncLock
            Dim dt As DataTable = GetInitTable()
            ' Hashtable enumeration does not follow insertion order, so rows reach the table in no
            ' fixed order.
            Dim ie As IEnumerator = writeCacheTmp.GetEnumerator
            While (ie.MoveNext())
                Dim de As DictionaryEntry = ie.Current
                SetValue(de.Value, dt)
            End While
            If dt.Rows.Count > 0 Then
                ' Columns are mapped by name, so OilData must have columns named as in
                ' GetInitTable. All rows go in one batch.
                Using sqlCopy As New SqlBulkCopy(databaseConStr, SqlBulkCopyOptions.Default)
                    sqlCopy.DestinationTableName = OilTableName
                    sqlCopy.BatchSize = dt.Rows.Count
                    For Each dc As DataColumn In dt.Columns
                        sqlCopy.ColumnMappings.Add(dc.ColumnName, dc.ColumnName)
                    Next
                    sqlCopy.WriteToServer(dt)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchOilStore")
        End Try
    End Sub

    Public Sub SetValue(ByVal sm As ClassSendMsg, ByVal dt As DataTable)
        Try
            ' The column indexes follow the order in GetInitTable. A message whose values fail to
            ' convert is logged and left out of the batch.
            Dim dr As DataRow = dt.NewRow()
            dr(0) = sm.MyTerminalID
            dr(1) = sm.MyRecDate
            dr(2) = sm.Oil
            dr(3) = sm.MyRecLongtitude
            dr(4) = sm.MyRecLatitude
            dr(5) = sm.MyRecSpeed
            dr(6) = Now
            dt.Rows.Add(dr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetValueWriteOilDB")
        End Try
    End Sub

    Public Function GetInitTable() As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add(New DataColumn("tid", GetType(String)))
        dt.Columns.Add(New DataColumn("recDate", GetType(DateTime)))
        dt.Columns.Add(New DataColumn("oil", GetType(Single)))
        dt.Columns.Add(New DataColumn("Longitude", GetType(Single)))
        dt.Columns.Add(New DataColumn("Latitude", GetType(Single)))
        dt.Columns.Add(New DataColumn("Speed", GetType(Integer)))
        dt.Columns.Add(New DataColumn("createDate", GetType(DateTime)))
        Return dt
    End Function
End Class
