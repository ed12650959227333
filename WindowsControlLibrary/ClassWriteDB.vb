' Buffers vehicle position messages in memory and regularly bulk-copies them into a SQL Server
' table. Add clones each message into mainCache, a per-terminal list, while holding cacheLock. The
' timer's Elapsed handler calls BatchPlanetdataStore, which swaps mainCache for an empty table so
' Add can go on filling it. It then splits the records it took into the first record per remote
' port and all the rest. The first group is written with triggers fired and the rest without, both
' through BeginWrite, which fills a GetInitTable table row by row with SetValue. Failed rest-group
' writes are retried in halves by BatchWriteData, and records that still fail gather in failCache,
' which is appended to a per-day file and emptied each cycle.
Imports System.Timers

Public Class ClassWriteDB
    ''' <summary>
    ''' Maps a terminal ID to a List(Of ClassSendMsg) in arrival order; it is replaced as a whole by
    ''' BatchPlanetdataStore, so it is only read or swapped while cacheLock is held.
    ''' </summary>
    Dim mainCache As Hashtable
    ''' <summary>
    ''' Holds records that could not be written in the current cycle, keyed by a (remote port,
    ''' SystemTime) pair; it is saved to the fail file and cleared at the end of each
    ''' BatchPlanetdataStore.
    ''' </summary>
    Dim failCache As Hashtable
    ''' <summary>
    ''' Guards both the list update in Add and the swap of mainCache; the Synchronized wrapper alone
    ''' does not make Add's read-then-write of a list atomic.
    ''' </summary>
    Dim cacheLock As New Object

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread and repeats by default, so every
    ''' interval starts a new write cycle.
    ''' </summary>
    WithEvents checkTimer As Timers.Timer
    Dim databaseConStr As String
    ''' <summary>
    ''' interval is in milliseconds, and the timer starts here, so the first cycle can run one
    ''' interval after construction.
    ''' </summary>
    Public Sub New(ByVal interval As Integer, ByVal dbStr As String)
        Me.mainCache = Hashtable.Synchronized(New Hashtable())
        Me.failCache = Hashtable.Synchronized(New Hashtable())

        checkTimer = New Timers.Timer
        With checkTimer
            .Interval = interval
            .Start()
        End With
        Me.databaseConStr = dbStr
    End Sub
    Public Sub Add(ByVal sm1 As ClassSendMsg)
        Try
            ' Every change below, such as SystemTime and altitude, is made on the object returned
            ' by Clone, not on sm1.
            Dim sm = sm1.Clone
            SyncLock cacheLock
                If Not sm Is Nothing Then
                    ' The altitude column is Int16 in GetInitTable, so values of 32767 and above
                    ' are stored as 0 instead.
                    If sm.altitude >= Short.MaxValue Then sm.altitude = 0
                    Dim temp_list As List(Of ClassSendMsg) = Me.mainCache(sm.MyTerminalID)
                    ' The Hashtable indexer returns Nothing for a missing key, which marks the
                    ' first message for this terminal since the last swap.
                    If temp_list Is Nothing Then
                        temp_list = New List(Of ClassSendMsg)
                        ' Only the first message of a terminal in a cycle takes the wall clock.
                        sm.SystemTime = Now
                        temp_list.Add(sm)
                        mainCache.Add(sm.MyTerminalID, temp_list)
                    Else
                        ' Each later message is placed one second after the last list entry,
                        ' whatever its arrival time: if the first is stamped T, the next two get
                        ' T+1s and T+2s, which keeps times within one list distinct.
                        sm.SystemTime = DateAdd(DateInterval.Second, 1, temp_list(temp_list.Count - 1).SystemTime)
                        temp_list.Add(sm)
                        mainCache(sm.MyTerminalID) = temp_list
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            ' Any failure, including a Nothing sm1 reaching Clone, is logged and the message is
            ' dropped.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWriteDB_Add")
        End Try
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        BatchPlanetdataStore()
    End Sub

    Public Sub BatchPlanetdataStore()
        Try
            '-1.合并数据
            Dim writeCache1 = Hashtable.Synchronized(New Hashtable)
            SyncLock cacheLock
                ' The cache is swapped under the cache lock so that Add keeps filling a fresh table
                ' while this cycle writes the old one.
                writeCache1 = Me.mainCache
                mainCache = Hashtable.Synchronized(New Hashtable)
            End SyncLock

            Dim ie1 As IEnumerator = writeCache1.GetEnumerator
            Dim dt As DataTable = GetInitTable()
            ' This table only checks that GetInitTable works, since each write below builds its
            ' own. When it fails, the swapped-out records are dropped, not put back.
            If dt Is Nothing Then
                writeCache1 = Nothing
                My.Application.Log.WriteEntry("datatable出错，退出")
                Exit Sub
            End If
            ' writeCache2 keeps one record per remote port, the first one met, to be written with
            ' triggers; writeCacheTmp takes every further record, keyed by (port, SystemTime).
            Dim writeCacheTmp = Hashtable.Synchronized(New Hashtable)
            Dim writeCache2 = Hashtable.Synchronized(New Hashtable)
            While (ie1.MoveNext())
                Dim de1 As DictionaryEntry = ie1.Current
                '-2.按车载号获取数据,先拒绝无用数据
                Dim temp_list As List(Of ClassSendMsg) = de1.Value

                ' Records are deduplicated by MyRemotePort across all terminal lists, not by
                ' mainCache's terminal key. Hashtable enumeration order is not defined, so when
                ' lists share a port that order decides which record counts as first.
                If Not IsNothing(temp_list) Then
                    For Each mm In temp_list
                        Dim iepp As ClassSendMsg = writeCache2(mm.MyRemotePort)
                        If iepp Is Nothing Then
                            ' Oil is forced into the range 0 to 1: a non-numeric value is logged
                            ' and set to 0, and so is any value outside the range, so 1.5 becomes
                            ' 0 while 0.3 is kept.
                            If Not IsNumeric(mm.Oil) Then
                                My.Application.Log.WriteEntry(String.Format("sm.oil isnot num,oil:{0},sm.tostr:{1}", mm.Oil, mm.ToString))
                                mm.Oil = 0
                            ElseIf mm.Oil > 1 Or mm.Oil < 0 Then
                                mm.Oil = 0
                            End If
                            writeCache2.Add(mm.MyRemotePort, mm)
                        Else
                            If Not IsNumeric(mm.Oil) Then
                                My.Application.Log.WriteEntry(String.Format("sm.oil isnot num,oil:{0},sm.tostr:{1}", mm.Oil, mm.ToString))
                                mm.Oil = 0
                            ElseIf mm.Oil > 1 Or mm.Oil < 0 Then
                                mm.Oil = 0
                            End If

                            ' Where (port, SystemTime) pairs repeat, only the first record is
                            ' kept.
                            Dim key_mm As New Generic.KeyValuePair(Of Integer, DateTime)(mm.MyRemotePort, mm.SystemTime)
                            Dim iepp_failed As ClassSendMsg = writeCacheTmp(key_mm)
                            If iepp_failed Is Nothing Then
                                writeCacheTmp.Add(key_mm, mm)
                            End If
                        End If
                    Next
                End If
            End While
            ie1 = writeCache2.GetEnumerator
            dt = GetInitTable()
            ' BeginWrite uses up the enumerator while filling the table, so Reset is needed before
            ' the records can be copied into failCache. This group is not retried in halves.
            If Not BeginWrite(ie1, dt, SqlClient.SqlBulkCopyOptions.FireTriggers, "FireTriggers") Then
                ie1.Reset()
                While (ie1.MoveNext())
                    Dim de3 As DictionaryEntry = ie1.Current
                    Dim mm3 As ClassSendMsg = de3.Value
                    failCache(New Generic.KeyValuePair(Of Integer, DateTime)(mm3.MyRemotePort, mm3.SystemTime)) = mm3
                End While
            End If
            ie1 = writeCacheTmp.GetEnumerator
            dt = GetInitTable()
            ' The remaining records are written without FireTriggers, and BatchWriteData splits
            ' the set when the write fails.
            BatchWriteData(ie1, dt, writeCacheTmp, "writeCacheTmp")

            ' failCache holds records from writeCacheTmp groups that still failed and from a failed
            ' FireTriggers write. It is appended to the day's file and cleared every cycle.
            SyncLock failCache.SyncRoot
                If failCache.Count > 0 Then
                    SaveMemFileFromHashtable(GetFailFile, failCache, "BatchPlanetDataStore", IO.FileMode.Append)
                    My.Application.Log.WriteEntry("failCache:" & failCache.Count)
                    failCache.Clear()
                End If
            End SyncLock

            ' This empties the swapped-out table, which Add no longer reaches since mainCache was
            ' replaced.
            writeCache1.Clear()
            writeCache1 = Nothing
            writeCacheTmp = Nothing
            writeCache2 = Nothing
            dt = Nothing

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchPlanetdataStore_checkTimer_Elapsed")
        End Try
    End Sub
    Public Function GetFailFile() As String
        ' Builds the path from the startup folder and today's date as eight digits followed by
        ' failPlanet.Mem, so all failures of one day append to the same file.
        Return Application.StartupPath & "\" & Now.ToString("yyyyMMdd") & "failPlanet.Mem"
    End Function
    ''' <summary>
    ''' Writes the set through BeginWrite. On failure, a set of four or fewer goes to failCache and
    ''' a larger one is split in two, each half retried recursively. For 10 records, a failure gives
    ''' halves of 5 and 5; a failing 5 splits into 3 and 2, which go to failCache if they fail too,
    ''' so a bad row takes only its small group with it.
    ''' </summary>
    Public Sub BatchWriteData(ByVal ie As IEnumerator, ByVal dt As DataTable, ByVal writeCacheTmp As Hashtable, ByVal cacheName As String)
        Try
            Dim success As Boolean
            success = BeginWrite(ie, dt, SqlClient.SqlBulkCopyOptions.Default, "Default-" & cacheName)
            If Not success Then
                Dim oldCount As Integer = writeCacheTmp.Count
                If oldCount < 5 Then
                    ie.Reset()
                    While (ie.MoveNext())
                        Dim de1 As DictionaryEntry = ie.Current
                        ' Hashtable.Add throws on a key already present, and the Catch below logs
                        ' it, which ends this group's transfer.
                        failCache.Add(de1.Key, de1.Value)
                    End While
                    Return
                End If

                Dim writeCacheTmp1 = Hashtable.Synchronized(New Hashtable)
                Dim writeCacheTmp2 = Hashtable.Synchronized(New Hashtable)
                ' BeginWrite has used up the enumerator, so it is rewound before splitting.
                ie.Reset()
                Dim ii As Integer = 0
                While (ie.MoveNext())
                    Dim de2 As DictionaryEntry = ie.Current
                    ' oldCount / 2 is floating division, so an odd count puts the extra record in
                    ' the first half: 7 records split into 4 and 3.
                    If ii < oldCount / 2 Then
                        writeCacheTmp1.Add(de2.Key, de2.Value)
                    Else
                        writeCacheTmp2.Add(de2.Key, de2.Value)
                    End If
                    ii += 1
                End While
                ie = writeCacheTmp1.GetEnumerator
                ' Each half needs a new table because dt still holds the rows of the failed
                ' attempt.
                dt = GetInitTable()
                BatchWriteData(ie, dt, writeCacheTmp1, "BatchWriteData-writeCacheTmp1")
                ie = writeCacheTmp2.GetEnumerator
                dt = GetInitTable()
                BatchWriteData(ie, dt, writeCacheTmp2, "BatchWriteData-writeCacheTmp2")
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchWriteData")
        End Try
    End Sub

    ''' <summary>
    ''' Turns every record in ie into a row of dt through SetValue and bulk-copies the table.
    ''' Returns True when the copy succeeds or there are no rows, and False when the copy fails or
    ''' filling the table throws.
    ''' </summary>
    Public Function BeginWrite(ByVal ie As IEnumerator, ByVal dt As DataTable, copyMode As SqlClient.SqlBulkCopyOptions, ext As String) As Boolean
        Dim success As Boolean
        Try
            While (ie.MoveNext())
                Dim de1 As DictionaryEntry = ie.Current
                Dim pp As ClassSendMsg = de1.Value
                ' SetValue logs and skips a record whose row cannot be built, so dt can end up
                ' with fewer rows than the enumerator had.
                SetValue(pp, dt)
            End While

            '-4.写入数据库
            If dt.Rows.Count > 0 Then
                Try
                    ' SqlBulkCopy opens its own connection from the connection string and closes
                    ' it when disposed.
                    Using bcp As New SqlClient.SqlBulkCopy(databaseConStr, copyMode)

                        ' The destination comes from GetTableName with the current time, not from
                        ' the records' SystemTime.
                        bcp.DestinationTableName = GetTableName(Now, EnumTableName.planetdata)
                        ' A batch size equal to the row count sends all rows in one batch.
                        bcp.BatchSize = dt.Rows.Count
                        ' Source names match GetInitTable's columns. With explicit mappings,
                        ' unmapped source columns are not copied, so a new column there also needs
                        ' a mapping here.
                        bcp.ColumnMappings.Add("VehicleSN", "VehicleSN")
                        bcp.ColumnMappings.Add("SystemTime", "SystemTime")
                        bcp.ColumnMappings.Add("IsNavigation", "IsNavigation")
                        bcp.ColumnMappings.Add("PlanetTime", "PlanetTime")
                        bcp.ColumnMappings.Add("Longitude", "Longitude")
                        bcp.ColumnMappings.Add("Latitude", "Latitude")
                        bcp.ColumnMappings.Add("Speed", "Speed")
                        bcp.ColumnMappings.Add("Direction", "Direction")
                        bcp.ColumnMappings.Add("EnterArea", "EnterArea")
                        bcp.ColumnMappings.Add("LeaveArea", "LeaveArea")
                        bcp.ColumnMappings.Add("AreaName", "AreaName")
                        bcp.ColumnMappings.Add("oil", "oil")
                        bcp.ColumnMappings.Add("BigLongitude", "BigLongitude")
                        bcp.ColumnMappings.Add("mile", "mile")
                        bcp.ColumnMappings.Add("BigLatitude", "BigLatitude")
                        bcp.ColumnMappings.Add("AreaOverSpeed", "AreaOverSpeed")
                        bcp.ColumnMappings.Add("OverSpeed", "OverSpeed")
                        bcp.ColumnMappings.Add("Alert", "Alert")
                        bcp.ColumnMappings.Add("CutElectricity", "CutElectricity")
                        bcp.ColumnMappings.Add("LowerVoltage", "LowerVoltage")
                        bcp.ColumnMappings.Add("ConnectedElectricity", "ConnectedElectricity")
                        bcp.ColumnMappings.Add("LoadedOn", "LoadedOn")
                        bcp.ColumnMappings.Add("PowerOn", "PowerOn")
                        bcp.ColumnMappings.Add("temp", "temp")
                        bcp.ColumnMappings.Add("altitude", "altitude")
                        bcp.ColumnMappings.Add("voltage", "voltage")

                        bcp.WriteToServer(dt)
                    End Using
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "FireTriggers " & ext)
                    Return False
                End Try
            End If
            success = True

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FireTriggers2" & ext)
        End Try
        Return success
    End Function
    Public Sub SetValue(ByVal sm As ClassSendMsg, ByVal dt As DataTable)
        Try
            ' The raw coordinates go to Longitude and Latitude, while these local copies are
            ' passed to CorrectLngLat and then written to BigLongitude and BigLatitude.
            Dim Longitude As Single = sm.MyRecLongtitude
            Dim Latitude As Single = sm.MyRecLatitude
            Mapx.ModuleMapx.CorrectLngLat(Mapx.EnumIsGoogleMap.notGoogleSate,
                                               Longitude, Latitude)

            Dim dr As System.Data.DataRow
            dr = dt.NewRow
            ' Rows are filled by position, so these indices must follow GetInitTable's column
            ' order: 0 is VehicleSN, 10 AreaName, 12 BigLongitude, 14 BigLatitude and 24 altitude.
            dr(0) = sm.MyRemotePort
            dr(1) = sm.SystemTime
            dr(2) = sm.IsValideGpsInfo
            dr(3) = sm.MyRecDate ' 车载时间 
            dr(4) = sm.MyRecLongtitude
            dr(5) = sm.MyRecLatitude
            dr(6) = sm.MyRecSpeed
            dr(7) = sm.MyRecAngel
            ' EnterArea and LeaveArea are always written as False.
            dr(8) = False
            dr(9) = False
            Dim LastOnState As Byte = sm.LastLoadOnState
            ' The AreaName column holds no area name here but 19 comma-separated values: the state
            ' and load times, the load state as a byte, usage, pressure, weight, the three
            ' accelerations and the ps and pd fields.
            dr(10) = String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11},{12},{13},{14},{15},{16},{17},{18}", sm.LastAccStateTime,
                                   sm.CurAccStateTime, LastOnState, sm.LastLoadOnTime,
                                    sm.CurLoadOnTime, sm.DataUsage, sm.presure, sm.weight, sm.AccX, sm.AccY, sm.AccZ, sm.ps1, sm.ps2, sm.ps3, sm.ps4, sm.pd1, sm.pd2, sm.pd3, sm.pd4)
            dr(11) = sm.Oil
            dr(12) = Longitude
            dr(13) = sm.Distance
            dr(14) = Latitude
            ' AreaOverSpeed through ConnectedElectricity are always written as False.
            dr(15) = False
            dr(16) = False
            dr(17) = False
            dr(18) = False
            dr(19) = False
            dr(20) = False
            dr(21) = sm.IsLoadOn
            dr(22) = sm.IsPowerOn

            dr(23) = sm.temp
            dr(24) = sm.altitude
            dr(25) = sm.voltage

            ' If any assignment above throws, the row is not added, and apart from the log entry
            ' the record is simply missing from the copy.
            dt.Rows.Add(dr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetValueWriteDB")
        End Try
    End Sub


    ''' <summary>
    ''' Builds an empty table whose column names match the bulk-copy mappings in BeginWrite and
    ''' whose order matches the indices in SetValue; returns Nothing if building fails.
    ''' </summary>
    Public Function GetInitTable() As DataTable
        Try
            Dim result = New DataTable
            result.Columns.Add(New DataColumn("VehicleSN", GetType(Integer)))
            result.Columns.Add(New DataColumn("SystemTime", GetType(DateTime)))
            result.Columns.Add(New DataColumn("IsNavigation", GetType(Byte)))
            result.Columns.Add(New DataColumn("PlanetTime", GetType(DateTime)))
            result.Columns.Add(New DataColumn("Longitude", GetType(Single)))
            result.Columns.Add(New DataColumn("Latitude", GetType(Single)))
            result.Columns.Add(New DataColumn("Speed", GetType(Integer)))
            result.Columns.Add(New DataColumn("Direction", GetType(Integer)))
            result.Columns.Add(New DataColumn("EnterArea", GetType(Boolean)))
            result.Columns.Add(New DataColumn("LeaveArea", GetType(Boolean)))
            result.Columns.Add(New DataColumn("AreaName", GetType(String)))
            result.Columns.Add(New DataColumn("oil", GetType(Single)))
            result.Columns.Add(New DataColumn("BigLongitude", GetType(Single)))
            result.Columns.Add(New DataColumn("mile", GetType(Single)))
            result.Columns.Add(New DataColumn("BigLatitude", GetType(Single)))
            result.Columns.Add(New DataColumn("AreaOverSpeed", GetType(Boolean)))
            result.Columns.Add(New DataColumn("OverSpeed", GetType(Boolean)))
            result.Columns.Add(New DataColumn("Alert", GetType(Boolean)))
            result.Columns.Add(New DataColumn("CutElectricity", GetType(Boolean)))
            result.Columns.Add(New DataColumn("LowerVoltage", GetType(Boolean)))
            result.Columns.Add(New DataColumn("ConnectedElectricity", GetType(Boolean)))

            result.Columns.Add(New DataColumn("LoadedOn", GetType(Byte)))
            result.Columns.Add(New DataColumn("PowerOn", GetType(Byte)))

            result.Columns.Add(New DataColumn("temp", GetType(Single)))
            ' This Int16 type is why Add replaces altitudes of 32767 and above with 0.
            result.Columns.Add(New DataColumn("altitude", GetType(Int16)))
            result.Columns.Add(New DataColumn("voltage", GetType(Single)))

            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetInitTable")
        End Try
        Return Nothing
    End Function


End Class
