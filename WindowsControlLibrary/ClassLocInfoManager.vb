''' <summary>
''' Keeps cell-site location records in memory, keyed by the (sub, cell) number pair, and backs that
''' cache with an XML file beside the executable and a SQL Server locinfo table. Lookups through
''' GetLocInfo and GetLocInfoInt reach IsContainsLocInfo and read only memory; the GetLocInfoFromDB
''' overloads fill the cache in bulk or from one stored-procedure row, and the Add overloads insert
''' missing records or refresh the timestamp of existing ones. Apart from ReadMemFile, inserts go
''' through WriteLocInfoToMemory under the table's SyncRoot, and the first record stored for a key
''' wins. A timer handler evicts entries over an hour old, so Add also acts as a keep-alive, and
''' most methods log errors and return Nothing or -1 instead of throwing.
''' </summary>
Public Class ClassLocInfoManager
    ''' <summary>
    ''' 基站名，基站编号，基站纬度，基站纬度，基站覆盖区域大小，基站所属运营商，经纬度 基站号 数据库
    ''' </summary>
    Dim LocList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Its Elapsed handler below is the only place entries are removed besides the Clear in
    ''' ReadMemFile.
    ''' </summary>
    Private WithEvents myTimer As New System.Timers.Timer
    Dim memFile As String
    Dim locXmlUit As ClassXmlUtil
    Public Function GetLocListCount() As Integer
        Return LocList.Count
    End Function
    Public Sub New()
        ' Cache file path, for example C:\App\locmem.xml when the executable lives in C:\App.
        memFile = My.Application.Info.DirectoryPath & "\locmem.xml"
        locXmlUit = New ClassXmlUtil(memFile, "loc")
    End Sub
    Public Sub ReadMemFile()
        Try
            If My.Computer.FileSystem.FileExists(memFile) Then
                Dim list As New List(Of ClassLocInfo)()
                ' Deserialization runs before the Clear, so a corrupt or unreadable file throws
                ' into the Catch and leaves the current cache untouched.
                list = locXmlUit.DeserializeFromXml(list.GetType())
                LocList.Clear()
                For Each locInfo As ClassLocInfo In list
                    Dim loc As New KeyValuePair(Of UInt32, UInt32)(locInfo.ILocSub, locInfo.ILocCell)
                    ' When the file holds two records with the same sub/cell pair, only the first
                    ' is kept.
                    If Not LocList.ContainsKey(loc) Then
                        LocList.Add(loc, locInfo)
                    End If
                Next
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadMemFile")
        End Try
    End Sub
    Public Sub SaveMemFile()
        Try
            With My.Computer.FileSystem
                Dim list As New List(Of ClassLocInfo)
                ' Holding the lock through enumeration and serialization stops the timer or an
                ' insert from changing the table mid-write, which would make the Hashtable
                ' enumerator throw.
                SyncLock LocList.SyncRoot
                    Dim ie As IEnumerator = LocList.Values.GetEnumerator()
                    Do While (ie.MoveNext())
                        list.Add(ie.Current)
                    Loop
                    locXmlUit.SerializeToXml(list)
                End SyncLock
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveMemFile")
        End Try
    End Sub
    Public Function GetLocInfo(ByVal locSub As String, ByVal locCell As String, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocInfo
        Try

            ' Both strings are parsed as hexadecimal, so "1A2B" becomes 6699; a non-hex or empty
            ' string throws here and the caller gets Nothing.
            Return GetLocInfoInt(Convert.ToUInt32(locSub, 16), Convert.ToUInt32(locCell, 16), mcc, mnc)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSubCell")
        End Try
        Return Nothing
    End Function
    Public Function GetLocInfoInt(ByVal ilocSub As UInt32, ByVal ilocCell As UInt32, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocInfo
        Try
            ' The pairs (0,0) and (1,1) are rejected before lookup and logged; (0,5) or (1,0)
            ' still reach the cache. And evaluates both sides, which is harmless for these
            ' comparisons.
            If ilocCell = 0 And ilocSub = 0 Then
                My.Application.Log.WriteEntry("locCell,locSub全为0")
                Return Nothing
            Else
                If ilocCell = 1 And ilocSub = 1 Then
                    My.Application.Log.WriteEntry("locCell,locSub全为1")
                    Return Nothing
                End If
            End If

            ' Note the argument order: cell first, then sub, matching IsContainsLocInfo's
            ' signature. mcc and mnc play no part in the key.
            Return IsContainsLocInfo(ilocCell, ilocSub, mcc, mnc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSubCell")
        End Try
        Return Nothing
    End Function
    Public Function GetLocInfo(ByVal locSub As String, ByVal locCell As String, ByVal dbStr As String, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocInfo
        Try

            ' Parses the hex strings and hands them to the UInt32 overload with the same
            ' arguments.
            Return GetLocInfo(Convert.ToUInt32(locSub, 16), Convert.ToUInt32(locCell, 16), dbStr, mcc, mnc)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSubCell")
        End Try
        Return Nothing
    End Function
    Public Function GetLocInfo(ByVal ilocSub As UInt32, ByVal ilocCell As UInt32, ByVal dbStr As String, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocInfo
        Try
            ' Unlike GetLocInfoInt, this path skips the (0,0) and (1,1) checks and reads memory
            ' only, never the database.
            Dim subCell As ClassLocInfo = IsContainsLocInfo(ilocCell, ilocSub, mcc, mnc)
            If subCell Is Nothing Then
                Return Nothing
            End If
            Return subCell

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSubCell")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The caller owns the connection and must open it first. Every row of locinfo is cached; rows
    ''' whose pair is already present leave the existing entry in place.
    ''' </summary>
    Public Sub GetLocInfoFromDB(ByVal myConn As SqlClient.SqlConnection)
        Try
            Using cmd As New SqlClient.SqlCommand
                With cmd
                    .Connection = myConn
                    .CommandType = CommandType.Text
                    .CommandText = "select * from locinfo"
                End With
                Using reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    Do While reader.Read()
                        Dim locInfo As New ClassLocInfo
                        With locInfo
                            .CurrentTime = Now
                            .Lat = reader("lat")
                            .Lng = reader("lng")
                            ' loclac and loccell hold hex text, trimmed before parsing; one bad
                            ' value throws out of the loop, so rows already read stay cached and
                            ' later rows are skipped.
                            Dim lac As String = Trim(reader("loclac"))
                            Dim cell As String = Trim(reader("loccell"))
                            .ILocCell = Convert.ToUInt32(cell, 16)
                            .ILocSub = Convert.ToUInt32(lac, 16)
                            .mnc = isIntDbNull(reader, "mnc")
                            .MCC = isStrDbNullReturnEmpty(reader, "MCC")
                        End With
                        WriteLocInfoToMemory(locInfo)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSubCellFromDB")
        End Try
    End Sub
    Public Sub GetLocInfoFromDB(ByVal db As String)
        Try
            ' Opens a connection for the bulk load and disposes it afterwards, even when the load
            ' fails.
            Using myConn As New SqlClient.SqlConnection(db)
                myConn.Open()
                GetLocInfoFromDB(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSubCellFromDB")
        End Try
    End Sub
    ''' <summary>
    ''' Returns nearby records without caching them: an empty list when nothing matches, Nothing
    ''' when the query or a conversion fails.
    ''' </summary>
    Public Overridable Function GetLocInfoFromDB(ByVal lng As Double, ByVal lat As Double, ByVal db As String) As List(Of ClassLocInfo)
        Try

            ' CLng rounds rather than truncates, so 116.387 becomes 11639 and then 116.39; the \ 1
            ' leaves the whole number unchanged.
            lng = (CLng(lng * 100) \ 1) / 100
            lat = (CLng(lat * 100) \ 1) / 100

            Using myconn As New SqlClient.SqlConnection(db)
                myconn.Open()
                Using cmd As New SqlClient.SqlCommand
                    With cmd
                        .Connection = myconn
                        .CommandType = CommandType.Text
                        .CommandText = "select * from locinfo where lng>=@lngMin and lng<=@lngMax and " & _
                                    "lat>=@latMin and lat <=@latMax"
                        ' Continuing the example, the box spans 116.38 to 116.40, about 0.02
                        ' degrees on each axis around the rounded point.
                        .Parameters.AddWithValue("@lngMin", lng - 0.01)
                        .Parameters.AddWithValue("@lngMax", lng + 0.01)
                        .Parameters.AddWithValue("@latMin", lat - 0.01)
                        .Parameters.AddWithValue("@latMax", lat + 0.01)
                    End With
                    Dim lst As New List(Of ClassLocInfo)
                    Using reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        Do While reader.Read()
                            Dim locInfo As New ClassLocInfo
                            With locInfo
                                .CurrentTime = Now
                                .Lat = reader("lat")
                                .Lng = reader("lng")
                                ' This query reads the numeric lac and cell columns directly,
                                ' whereas the bulk load parses the hex-text loclac and loccell
                                ' columns.
                                .ILocSub = reader("lac")
                                .ILocCell = reader("cell")
                                .MCC = isStrDbNullReturnEmpty(reader, "MCC")
                                .mnc = CType(isIntDbNull(reader, "mnc"), Byte)
                            End With
                            lst.Add(locInfo)
                        Loop
                    End Using
                    Return lst
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLocInfoFromDB")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fetches one record through a stored procedure, caches it and returns it; Nothing means no
    ''' row or a logged failure.
    ''' </summary>
    Public Overridable Function GetLocInfoFromDB(ByVal ilocCell As UInt32, ByVal ilocSub As UInt32, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom, ByVal db As String) As ClassLocInfo
        Try

            Using myconn As New SqlClient.SqlConnection(db)
                myconn.Open()
                Using cmd As New SqlClient.SqlCommand
                    With cmd
                        .Connection = myconn
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "GetLocInfoBySUBCELL"
                        ' The procedure receives at least four uppercase hex digits: sub 26
                        ' becomes Hex "1A", then "001A".
                        .Parameters.AddWithValue("@LocSub", FormatHex(Hex(ilocSub), 4))
                        .Parameters.AddWithValue("@LocCell", FormatHex(Hex(ilocCell), 4))
                        .Parameters.AddWithValue("@mcc", mcc)
                        ' The enum is narrowed to a Byte before it is bound as the @mnc parameter.
                        Dim m1 As Byte = mnc
                        .Parameters.AddWithValue("@mnc", m1)
                    End With
                    Using reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        Do While reader.Read()
                            Dim locInfo As New ClassLocInfo
                            With locInfo
                                .CurrentTime = Now
                                .Lat = reader("lat")
                                .Lng = reader("lng")
                                ' The key fields come from the arguments rather than the row, so
                                ' the cached entry sits under exactly the pair that was looked up.
                                .ILocSub = ilocSub
                                .ILocCell = ilocCell
                                .MCC = isStrDbNullReturnEmpty(reader, "MCC")
                                .mnc = isIntDbNull(reader, "mnc")
                            End With
                            WriteLocInfoToMemory(locInfo)
                            ' Returns from inside the loop, so only the first row counts when the
                            ' procedure yields several.
                            Return locInfo
                        Loop
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSubCellFromDB")
        End Try
        Return Nothing
    End Function
    Public Sub WriteLocInfoToMemory(ByVal li As ClassLocInfo)
        Try
            SyncLock LocList.SyncRoot
                Dim m As New KeyValuePair(Of UInt32, UInt32)(li.ILocSub, li.ILocCell)
                ' Existing entries are never replaced, so newer coordinates for a known pair are
                ' dropped; Add refreshes only CurrentTime.
                If Not LocList.ContainsKey(m) Then
                    LocList.Add(m, li)
                End If
            End SyncLock

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteLocInfoToMemory")
        End Try
    End Sub
    Public Function FormatHex(ByVal s As String, ByVal length As Integer) As String
        ' Left-pads with zeros to the given length: ("1A", 4) gives "001A", while ("ABCDE", 4)
        ' stays "ABCDE".
        If s.Length >= length Then
            Return s
        End If
        Return Strings.StrDup(length - s.Length, "0") & s
    End Function

    Public Function Add(ByVal locSub As String, ByVal locCell As String, ByVal lng As Single, ByVal lat As Single, ByVal db As String, ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer) As Integer
        Try
            ' -2 means a code shorter than four characters. Every other path, whether new,
            ' existing or failed, returns -1.
            If locCell.Length < 4 Then
                Return -2
            End If
            If locSub.Length < 4 Then
                Return -2
            End If

            Dim li As ClassLocInfo = GetLocInfo(locSub, locCell, db, mcc, mnc)
            If li Is Nothing Then

                ' The database row is written before the memory entry; WriteLocInfoToDB logs its
                ' own errors, so the record is cached even when that write fails.
                WriteLocInfoToDB(db, locSub, locCell, lng, lat, mnc, mcc)
                li = New ClassLocInfo
                li.ILocSub = Convert.ToUInt32(locSub, 16)
                li.ILocCell = Convert.ToUInt32(locCell, 16)
                li.CurrentTime = Now
                li.Lat = lat
                li.Lng = lng
                li.mnc = mnc
                li.MCC = mcc
                WriteLocInfoToMemory(li)
            Else
                With li
                    ' Refreshing the timestamp keeps a record from being evicted by the hourly
                    ' sweep.
                    li.CurrentTime = Now
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Add")
        End Try
        Return -1
    End Function
    Public Function Add(ByVal locSub As UInt32, ByVal locCell As UInt32, ByVal lng As Single, ByVal lat As Single, ByVal db As String, ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer) As Integer
        Try
            ' Padding to four digits always satisfies the length check, and the inner result is
            ' discarded, so this overload returns -1.
            Add(FormatHex(Hex(locSub), 4), FormatHex(Hex(locCell), 4), lng, lat, db, mnc, mcc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Add")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same flow as the database overload above, but memory only: new records never reach the
    ''' database.
    ''' </summary>
    Public Function Add(ByVal locSub As String, ByVal locCell As String, ByVal lng As Single, ByVal lat As Single, ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer) As Integer
        Try
            If locCell.Length < 4 Then
                Return -2
            End If
            If locSub.Length < 4 Then
                Return -2
            End If

            Dim li As ClassLocInfo = GetLocInfo(locSub, locCell, mcc, mnc)
            If li Is Nothing Then

                li = New ClassLocInfo
                li.ILocCell = Convert.ToUInt32(locCell, 16)
                li.ILocSub = Convert.ToUInt32(locSub, 16)
                li.CurrentTime = Now
                li.Lat = lat
                li.Lng = lng
                li.mnc = mnc
                li.MCC = mcc
                WriteLocInfoToMemory(li)
            Else
                With li
                    li.CurrentTime = Now
                End With
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Add")
        End Try
        Return -1
    End Function
    Public Function Add(ByVal locSub As UInt32, ByVal locCell As UInt32, ByVal lng As Single, ByVal lat As Single, ByVal mnc As EnumChinaTelcom, ByVal mcc As Integer) As Integer
        Try
            ' As in the other numeric overload, the padded hex always passes the length check, and
            ' this overload returns -1.
            Add(FormatHex(Hex(locSub), 4), FormatHex(Hex(locCell), 4), lng, lat, mnc, mcc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Add")
        End Try
        Return -1
    End Function
    Public Sub WriteLocInfoToDB(ByVal dbStr As String, ByVal subOff As String, ByVal cell As String, ByVal lng As Single, ByVal lat As Single, ByVal mnc As EnumChinaTelcom, ByVal MCC As Integer)
        Try
            Using mycon As New SqlClient.SqlConnection(dbStr)
                mycon.Open()
                Using cmd As New SqlClient.SqlCommand
                    With cmd
                        .Connection = mycon
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "WriteLocinfo"
                        .Parameters.AddWithValue("@LocSub", subOff)
                        .Parameters.AddWithValue("@LocCell", cell)
                        .Parameters.AddWithValue("@LocArea", "1")
                        .Parameters.AddWithValue("@longitude", lng)
                        .Parameters.AddWithValue("@latitude", lat)
                        ' The hex codes go both as text and as integers; Convert.ToInt32 with base
                        ' 16 turns eight-digit values with the high bit set, such as "80000000",
                        ' into negatives.
                        .Parameters.AddWithValue("@lac", Convert.ToInt32(subOff, 16))
                        .Parameters.AddWithValue("@cell", Convert.ToInt32(cell, 16))
                        .Parameters.AddWithValue("@mnc", mnc)
                        .Parameters.AddWithValue("@MCC", MCC)
                        ' The stored procedure's return value binds to this parameter.
                        .Parameters.Add("@rowCOunt", SqlDbType.Int)
                        .Parameters("@rowCOunt").Direction = ParameterDirection.ReturnValue
                        .ExecuteNonQuery()
                    End With
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteLocInfoToDB")
        End Try
    End Sub
    Private Function IsContainsLocInfo(ByVal locCell As UInt32, ByVal locSub As UInt32, ByVal mcc As Integer, ByVal mnc As EnumChinaTelcom) As ClassLocInfo
        Try

            ' The key is built as (sub, cell) even though the parameters arrive cell first;
            ' swapping them would miss every entry.
            Dim m As New KeyValuePair(Of UInt32, UInt32)(locSub, locCell)
            If LocList.ContainsKey(m) Then
                Return CType(LocList(m), ClassLocInfo)
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        Return Nothing
    End Function
    Private Sub myTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimer.Elapsed
        Try
            SyncLock LocList.SyncRoot
                Dim myList As List(Of ClassLocInfo) = New List(Of ClassLocInfo)
                Dim ie As IEnumerator = LocList.Values.GetEnumerator()
                Do While (ie.MoveNext())
                    Dim locinfoo As ClassLocInfo = CType(ie.Current, ClassLocInfo)
                    ' Entries whose CurrentTime is more than 60 minutes old by DateDiff are
                    ' collected for removal.
                    If DateDiff(DateInterval.Minute, locinfoo.CurrentTime, Now) > 60 Then
                        myList.Add(locinfoo)
                    End If
                Loop
                ' Removal happens after enumeration ends, because changing the Hashtable during
                ' enumeration would invalidate the enumerator; each evicted record is then
                ' disposed.
                For Each locinfo As ClassLocInfo In myList
                    Dim m As New KeyValuePair(Of UInt32, UInt32)(locinfo.ILocSub, locinfo.ILocCell)
                    LocList.Remove(m)
                    m = Nothing
                    locinfo.Dispose()
                Next
                myList = Nothing
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "myTimer_Elapsed")
        End Try
    End Sub
End Class
