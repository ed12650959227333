' Decodes the fixed header of terminal upload messages into ClassMelmeMexMsgBody. Its header
' fields are then copied into a login or state record by InitFromMsgBody. Login records are queued
' in ClassMelmeMexLoginDBManager through Add. A repeating timer calls BatchTerminalLoginStore,
' which swaps out the queue under a lock, builds one DataTable row per record through GetInitTable
' and SetValue, and bulk-copies the rows to SQL Server in BeginWrite. If the bulk write fails, the
' batch is merged back into the queue for the next tick.
Namespace MelmeMex
    ''' <summary>
    ''' 消息正式内容部分，dic：int sn, classTerminalMsg terminalMsg),用于非登录消息的解包
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class ClassMelmeMexMsgBody
        ''' <summary>
        ''' Reads the header fields in a fixed order, advancing position by each field's width: ver
        ''' 1, SerialNo 2, TerminalID 8 (as BCD), CountryCode 2, GsmProvider 1, Loc 2, Cell 2 and
        ''' MsgID 1, which is 19 bytes in all. Everything after those 19 bytes becomes MsgBody.
        ''' Input that is too short, or any exception, is logged and gives False; in the exception
        ''' case, fields already assigned before the failure keep their new values.
        ''' </summary>
        Public Function FromBytes(recBytes As Byte()) As Boolean
            Try
                ' 19 is exactly the header width, so a 19-byte input passes and yields an empty
                ' MsgBody. An 18-byte input is rejected before any field is touched.
                If recBytes.Length < 19 Then
                    My.Application.Log.WriteEntry(String.Format("ClassMelmeMexMsgBody收到的字节数量不足，小于19:{0}", BitConverter.ToString(recBytes)))
                    Return False
                End If
                Dim position As Integer = 0
                Me.ver = recBytes(position)
                position += 1
                Me.SerialNo = GetShortFromByteArray(recBytes, position)
                position += 2
                Me.TerminalID = GetBCDStr(recBytes, 8, position)
                position += 8
                Me.CountryCode = GetShortFromByteArray(recBytes, position)
                position += 2
                Me.GsmProvider = recBytes(position)
                position += 1
                Me.Loc = GetShortFromByteArray(recBytes, position)
                position += 2
                Me.Cell = GetShortFromByteArray(recBytes, position)
                position += 2
                ' The raw byte is stored as the enum value without checking that it is a defined
                ' member.
                Me.MsgID = recBytes(position)
                position += 1
                ' Sizes MsgBody to the bytes left after the header; for example, a 25-byte message
                ' leaves 25 - 19 = 6 body bytes. Array.Resize creates the array when MsgBody is
                ' Nothing.
                Array.Resize(Me.MsgBody, recBytes.Length - position)

                Array.Copy(recBytes, position, Me.MsgBody, 0, Me.MsgBody.Length)
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMelmeMexMsgBody_FromBytes")
            End Try
            Return False
        End Function
        ''' <summary>
        ''' 消息bodybyte重新组装，非登录消息，登录直接用byte数组转
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MsgBody As Byte()

        ''' <summary>
        ''' 消息类型（有些为功能码)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property MsgID As EnumMelmeMexUploadMsgID
        Public Property Cell As UInt16
        Public Property Loc As UInt16
        Public Property GsmProvider As Byte
        Public Property CountryCode As UInt16
        Public Property TerminalID As String
        Public Property SerialNo As UInt16
        Public Property ver As Byte
        ''' <summary>
        ''' FromBytes never fills pass, lng or lat, so they keep whatever value they already had.
        ''' InitFromMsgBody and SetValue still carry them into records and rows.
        ''' </summary>
        Public Property pass As UInt64
        Public Property lng As Single
        Public Property lat As Single
    End Class
    ''' <summary>
    ''' A login record holds the inherited header fields plus the requested and answered endpoints,
    ''' the modes and the result. ClassMelmeMexLoginDBManager stores each one as one database row.
    ''' </summary>
    Public Class ClassMelmeMexLogin
        Inherits ClassMelmeMexMsgBody

        Public Property sn As Integer
        Public Property reqLoginIp As String
        Public Property reqLoginPort As Int16
        Public Property reqLoginMode As EnumTerminalLoginMode
        Public Property ackLoginIp As String
        Public Property ackLoginPort As Int16
        Public Property ackLoginMode As EnumTerminalLoginMode
        Public Property loginResult As EnumMelmeMexLoginAck
        Public Property createDate As DateTime = Now
        ''' <summary>
        ''' 终端登录
        ''' </summary>
        ''' <param name="reqIp">终端发起登录的ip</param>
        ''' <param name="reqPort">终端发起登录的端口</param>
        ''' <param name="reqMode">终端发起登录的顺序（主备）</param>
        ''' <param name="ackIp">平台登录回复ip，如果登录失败，则为空字符串</param>
        ''' <param name="ackPort">平台登录回复监听的端口，登录失败，则为0</param>
        ''' <param name="ackMode">平台登录回复的顺序（主备)</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal reqIp As String, ByVal reqPort As Integer, ByVal reqMode As EnumTerminalLoginMode, ByVal ackIp As String, ByVal ackPort As Integer, ByVal ackMode As EnumTerminalLoginMode, ByVal result As EnumMelmeMexLoginAck)
            Me.reqLoginIp = reqIp
            Me.reqLoginMode = reqMode
            ' Ports keep their low 16 bits, so ports above 32767 are stored as negative Int16
            ' values.
            Me.reqLoginPort = CShort((reqPort << 16) >> 16)
            Me.ackLoginIp = ackIp
            Me.ackLoginMode = ackMode
            ' Follows the same low-16-bit rule as the request port: 8080 stays 8080, 40000 becomes
            ' 40000 - 65536 = -25536, and 70000 wraps to 4464.
            Me.ackLoginPort = CShort((ackPort << 16) >> 16)
            Me.loginResult = result
            Me.createDate = Now
        End Sub
        ''' <summary>
        ''' Copies only the header fields from a parsed body; MsgBody is not copied, so the login
        ''' record carries no payload bytes. Call it after construction, because the constructor
        ''' sets only the login-specific fields.
        ''' </summary>
        Public Sub InitFromMsgBody(mb As ClassMelmeMexMsgBody)
            With mb
                Me.Cell = .Cell
                Me.CountryCode = .CountryCode
                Me.GsmProvider = .GsmProvider
                Me.lat = .lat
                Me.lng = .lng
                Me.Loc = .Loc
                Me.MsgID = .MsgID
                Me.pass = .pass
                Me.SerialNo = .SerialNo
                Me.TerminalID = .TerminalID
                Me.ver = .ver
            End With
        End Sub
    End Class
    ''' <summary>
    ''' 登录管理类
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassMelmeMexLoginDBManager
        ''' <summary>
        ''' Holds the pending login records, keyed by a (TerminalID, record) pair. Add and
        ''' BatchTerminalLoginStore check, add to or replace this table only while holding
        ''' cacheLock, so a batch swap and a concurrent Add cannot interleave.
        ''' </summary>
        Dim mainCache As Hashtable
        Dim cacheLock As New Object
        ''' <summary>
        ''' interval is in milliseconds, and the timer starts at once. System.Timers.Timer repeats
        ''' by default and raises Elapsed on thread-pool threads, so each tick flushes whatever has
        ''' been queued since the last swap.
        ''' </summary>
        Public Sub New(ByVal interval As Integer, ByVal dbStr As String)
            Me.mainCache = Hashtable.Synchronized(New Hashtable)
            checkTimer = New System.Timers.Timer
            With checkTimer
                .Interval = interval
                .Start()
            End With
            Me.databaseConStr = dbStr
        End Sub
        ''' <summary>
        ''' 添加
        ''' </summary>
        ''' <param name="dr"></param>
        ''' <remarks></remarks>
        Public Sub Add(ByVal dr As ClassMelmeMexLogin)
            Try
                If Not dr Is Nothing Then
                    Dim Key As KeyValuePair(Of String, ClassMelmeMexLogin) = New KeyValuePair(Of String, ClassMelmeMexLogin)(dr.TerminalID, dr)
                    SyncLock cacheLock
                        If Not Me.mainCache.ContainsKey(Key) Then
                            Me.mainCache.Add(Key, dr)
                        End If
                    End SyncLock
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddTerminalLogin")
            End Try
        End Sub
        ''' <summary>
        ''' 计时写入sqlserver
        ''' </summary>
        ''' <remarks></remarks>
        Private WithEvents checkTimer As System.Timers.Timer
        Private databaseConStr As String
        Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
            BatchTerminalLoginStore()
        End Sub

        ''' <summary>
        ''' An empty queue returns at once without touching the database. Because the method is
        ''' public, it can also be called outside the timer; the lock-guarded swap still gives each
        ''' swapped-out table to only one caller.
        ''' </summary>
        Public Sub BatchTerminalLoginStore()
            Try
                If Me.mainCache.Count = 0 Then
                    Return
                Else
                    Dim cacheToWrite As Hashtable = Hashtable.Synchronized(New Hashtable)
                    ' Swap in an empty table under cacheLock, which Add also takes. New Add
                    ' calls then fill the fresh table while this batch is written outside the
                    ' lock.
                    SyncLock cacheLock
                        cacheToWrite = Me.mainCache
                        Me.mainCache = Hashtable.Synchronized(New Hashtable)
                    End SyncLock
                    Dim itor As IEnumerator = cacheToWrite.GetEnumerator()
                    Dim dt As DataTable = GetInitTable()
                    ' If the staging table cannot be built, the swapped-out records are dropped
                    ' rather than restored to mainCache.
                    If dt Is Nothing Then
                        cacheToWrite = Nothing
                        My.Application.Log.WriteEntry("datatable出错，退出")
                        Return
                    End If
                    ' If the write fails, the records of this batch are put back into mainCache
                    ' for the next tick.
                    If Not BeginWrite(itor, dt, SqlClient.SqlBulkCopyOptions.KeepIdentity) Then
                        SyncLock cacheLock
                            For Each entry As DictionaryEntry In cacheToWrite
                                ' Keys already present in the new table are skipped, so a record
                                ' added again in the meantime is not queued twice.
                                If Not Me.mainCache.ContainsKey(entry.Key) Then
                                    Me.mainCache.Add(entry.Key, entry.Value)
                                End If
                            Next
                        End SyncLock
                    End If
                    cacheToWrite = Nothing
                    dt = Nothing
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_ElapsedTerminalLogin")
            End Try
        End Sub
        ''' <summary>
        ''' Turns every entry of the enumerator into a row through SetValue, then bulk-copies the
        ''' table, mapping each column by name. It returns True when there are no rows or the write
        ''' succeeds, and False when the bulk copy or anything else throws. Rows that SetValue left
        ''' out are not reported, so they are neither written nor restored by the caller.
        ''' </summary>
        Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal copyMode As SqlClient.SqlBulkCopyOptions) As Boolean
            ' An exception outside the bulk write is logged, and the function
            ' returns False, its default value.
            Try
                Dim v As DictionaryEntry
                While ie.MoveNext()
                    v = ie.Current
                    ' Each value is assumed to be a ClassMelmeMexLogin, as Add stores it. Any
                    ' other type would throw here and make the function return False.
                    Dim smv As ClassMelmeMexLogin = v.Value
                    Me.SetValue(smv, dt)
                End While
                If dt.Rows.Count > 0 Then
                    Try
                        Using bulkWriter As New SqlClient.SqlBulkCopy(Me.databaseConStr, copyMode)
                            ' The destination name is computed from Now at flush time, not from
                            ' each record's createDate.
                            bulkWriter.DestinationTableName = GetTableName(Now, EnumTableName.MelmeMexLogin)
                            ' Setting the batch size to the row count sends all rows in a single
                            ' batch.
                            bulkWriter.BatchSize = dt.Rows.Count
                            ' sn is not mapped, so the DBNull left at index 0 is never sent to the
                            ' server.
                            bulkWriter.ColumnMappings.Add("msgID", "msgID")
                            bulkWriter.ColumnMappings.Add("cell", "cell")
                            bulkWriter.ColumnMappings.Add("loc", "loc")
                            bulkWriter.ColumnMappings.Add("GsmProvider", "GsmProvider")
                            bulkWriter.ColumnMappings.Add("CountryCode", "CountryCode")

                            bulkWriter.ColumnMappings.Add("terminalID", "terminalID")
                            bulkWriter.ColumnMappings.Add("SerialNo", "SerialNo")
                            bulkWriter.ColumnMappings.Add("ver", "ver")
                            bulkWriter.ColumnMappings.Add("pass", "pass")
                            bulkWriter.ColumnMappings.Add("lng", "lng")
                            bulkWriter.ColumnMappings.Add("lat", "lat")

                            bulkWriter.ColumnMappings.Add("reqLoginIp", "reqLoginIp")
                            bulkWriter.ColumnMappings.Add("reqLoginPort", "reqLoginPort")
                            bulkWriter.ColumnMappings.Add("reqLoginMode", "reqLoginMode")
                            bulkWriter.ColumnMappings.Add("ackLoginIp", "ackLoginIp")
                            bulkWriter.ColumnMappings.Add("ackLoginPort", "ackLoginPort")
                            bulkWriter.ColumnMappings.Add("ackLoginMode", "ackLoginMode")
                            bulkWriter.ColumnMappings.Add("loginResult", "loginResult")
                            bulkWriter.ColumnMappings.Add("createDate", "createDate")

                            bulkWriter.WriteToServer(dt)
                        End Using
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteTerminalLogin" & ex.StackTrace)
                        Return False
                    End Try
                End If
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "BeginWriteTerminalLogin" & ex.StackTrace)
            End Try
        End Function
        ''' <summary>
        ''' Adds one row to dt for a login record. Any exception is logged, and the row is left out
        ''' without telling the caller.
        ''' </summary>
        Public Sub SetValue(ByVal sm As ClassMelmeMexLogin, ByVal dt As DataTable)
            Try
                Dim dr As DataRow = dt.NewRow
                Dim i As Integer = 0
                ' Indexes 1 to 19 must follow the column order of GetInitTable; index 0 is sn,
                ' which stays DBNull. If a value does not fit its column type, the assignment
                ' throws and the row is left out of the batch. SerialNo keeps its 16 bits in the
                ' Short column.
                dr(1) = CByte(sm.MsgID)

                dr(2) = sm.Cell
                dr(3) = sm.Loc
                dr(4) = sm.GsmProvider
                dr(5) = sm.CountryCode
                dr(6) = sm.TerminalID
                dr(7) = ClassMelmeMexManager.ToInt16Bits(sm.SerialNo)
                dr(8) = sm.ver
                dr(9) = sm.pass
                dr(10) = sm.lng
                dr(11) = sm.lat

                dr(12) = sm.reqLoginIp
                dr(13) = sm.reqLoginPort
                ' The modes pass through a Byte local so that the Byte column receives a Byte. A
                ' mode value that does not fit in a Byte throws here and drops the row.
                Dim reqLoginMode As Byte = sm.reqLoginMode
                dr(14) = reqLoginMode
                dr(15) = sm.ackLoginIp
                dr(16) = sm.ackLoginPort
                Dim ackLoginMode As Byte = sm.ackLoginMode
                dr(17) = ackLoginMode
                dr(18) = sm.loginResult
                dr(19) = sm.createDate

                dt.Rows.Add(dr)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetValueTerminalLogin")
            End Try
        End Sub
        ''' <summary>
        ''' Builds the empty staging table; its column order fixes the indexes that SetValue writes
        ''' to. A new table is built for every batch, so rows from one flush never mix with another.
        ''' It returns Nothing if construction fails, and BatchTerminalLoginStore then abandons the
        ''' batch.
        ''' </summary>
        Public Function GetInitTable() As DataTable
            Try
                Dim TempDataTable As New DataTable

                TempDataTable.Columns.Add(New DataColumn("sn", GetType(Integer)))

                TempDataTable.Columns.Add(New DataColumn("MsgID", GetType(Byte)))
                TempDataTable.Columns.Add(New DataColumn("Cell", GetType(Integer)))
                TempDataTable.Columns.Add(New DataColumn("Loc", GetType(Integer)))
                TempDataTable.Columns.Add(New DataColumn("GsmProvider", GetType(Byte)))
                TempDataTable.Columns.Add(New DataColumn("CountryCode", GetType(Short)))
                TempDataTable.Columns.Add(New DataColumn("TerminalID", GetType(String)))
                TempDataTable.Columns.Add(New DataColumn("SerialNo", GetType(Short)))
                TempDataTable.Columns.Add(New DataColumn("ver", GetType(Byte)))
                TempDataTable.Columns.Add(New DataColumn("pass", GetType(UInt32)))
                TempDataTable.Columns.Add(New DataColumn("lng", GetType(Single)))
                TempDataTable.Columns.Add(New DataColumn("lat", GetType(Single)))

                TempDataTable.Columns.Add(New DataColumn("reqLoginIp", GetType(String)))
                TempDataTable.Columns.Add(New DataColumn("reqLoginPort", GetType(Short)))
                TempDataTable.Columns.Add(New DataColumn("reqLoginMode", GetType(Byte)))

                TempDataTable.Columns.Add(New DataColumn("ackLoginIp", GetType(String)))
                TempDataTable.Columns.Add(New DataColumn("ackLoginPort", GetType(Short)))
                TempDataTable.Columns.Add(New DataColumn("ackLoginMode", GetType(Byte)))
                TempDataTable.Columns.Add(New DataColumn("loginResult", GetType(Byte)))
                TempDataTable.Columns.Add(New DataColumn("createDate", GetType(Date)))
                Return TempDataTable
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInitTableTerminalLogin" & ex.StackTrace)
            End Try
            Return Nothing

        End Function
    End Class
    ''' <summary>
    ''' A state record holds the inherited header fields plus the work mode, device state, alert
    ''' state, controller and upload-reason values. Unlike the login record it is marked
    ''' Serializable, and this code never queues or stores it.
    ''' </summary>
    <Serializable()> Public Class ClassMelmeMexState
        Inherits ClassMelmeMexMsgBody
        Public Property sn As Integer
        Public Property createDate As DateTime = Now
        Public Property workMode As Byte
        Public Property deviceState As Short
        Public Property alertState As Short
        Public Property controlerID As Byte
        Public Property uploadReason As EnumMelmeMexUploadReason
        ''' <summary>
        ''' uploadReason arrives as a raw Byte and is stored as the enum without a range check.
        ''' </summary>
        Public Sub New(ByVal workMode As Byte, ByVal deviceState As Short, ByVal alertState As Short, ByVal controlerID As Byte, ByVal uploadReason As Byte)
            Me.createDate = Now
            Me.workMode = workMode
            Me.deviceState = deviceState
            Me.alertState = alertState
            Me.controlerID = controlerID
            Me.uploadReason = uploadReason
        End Sub
        ''' <summary>
        ''' Makes the same header-only copy as the login record; MsgBody is not carried over, so
        ''' call it after the constructor has set the state fields.
        ''' </summary>
        Public Sub InitFromMsgBody(mb As ClassMelmeMexMsgBody)
            With mb
                Me.Cell = .Cell
                Me.CountryCode = .CountryCode
                Me.GsmProvider = .GsmProvider
                Me.lat = .lat
                Me.lng = .lng
                Me.Loc = .Loc
                Me.MsgID = .MsgID
                Me.pass = .pass
                Me.SerialNo = .SerialNo
                Me.TerminalID = .TerminalID
                Me.ver = .ver
            End With
        End Sub
    End Class

End Namespace
