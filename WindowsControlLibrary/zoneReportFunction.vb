' Stores, queries and caches zone alert log records, and turns batches of zone alerts into report
' entries. ClassZoneAlertLogManager writes ClassZoneAlertLog rows to the zoneAlertLog SQL table
' and reads them back, either by terminal or by a zone name found in the alert text. It also keeps
' the latest record per terminal and zone in a hashtable that the mem-file helpers load and save.
' ClassZoneReportManager gathers ClassZoneAlert items and passes them to a ClassZoneReportFilter.
' The filter's events hand alerts back, and those are paired into ClassZoneAlertReport entries, so
' calls must go Clear, Add, Batch, then GetZoneReport.
Imports System.Data.SqlClient
Imports System.IO
Imports Microsoft.VisualBasic.Logging

Public Class ClassZoneAlertLogManager
    ''' <summary>
    ''' Latest record per terminal and zone, keyed by a KeyValuePair of terminalid and ZoneSN.
    ''' ReadAllLastZoneALertLog can replace this whole object rather than just its contents.
    ''' </summary>
    Private lastZoneAlertLogHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private myLog As New Log

    ''' <summary>
    ''' Returns a new list built from the cached values. Its order is the hashtable's internal
    ''' order, not time or key order, and later adds or removals in the cache do not change this
    ''' list.
    ''' </summary>
    Public Function GetlastZoneAlertLogList() As List(Of ClassZoneAlertLog)
        Return lastZoneAlertLogHash.Values.Cast(Of ClassZoneAlertLog)().ToList()
    End Function

    ''' <summary>
    ''' Opens a connection just for this query and closes it on return. Nothing means the connection
    ''' or the query failed, which callers must tell apart from an empty list meaning no rows
    ''' matched.
    ''' </summary>
    Public Function GetAlertLogListByZoneName(ByVal dbStr As String, ByVal zoneName As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassZoneAlertLog)
        Try
            Using sc As New SqlConnection(dbStr)
                sc.Open()
                Return GetAlertLogListByZoneName(sc, zoneName, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertLogListByZoneName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs on a connection the caller has already opened and still owns; it is not closed here.
    ''' </summary>
    Public Function GetAlertLogListByZoneName(ByVal sqlConn As SqlConnection, ByVal zoneName As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassZoneAlertLog)
        Try
            ' The zone name is matched as a substring of alertMsg, not of the zoneName column, and
            ' only zoneState 0 or 1 rows are kept. Both time bounds are exclusive: with startTime
            ' 08:00 and endTime 09:00, rows at exactly 08:00 or 09:00 are dropped. Results come
            ' oldest first.
            Dim sql As String = "SELECT * FROM zoneAlertLog WHERE (alertMsg like  '%' + @zoneName + '%') AND (systemTime > @startTime)" & " and (systemTime < @endTime)" & " and (zoneState=0 or zoneState=1) order by systemTime asc"
            Using cmd As New SqlCommand(sql, sqlConn)
                ' Trim turns a null name into an empty string, giving the pattern '%%', which
                ' matches every alertMsg. Any % or _ inside the name also acts as a LIKE wildcard.
                cmd.Parameters.AddWithValue("@zoneName", Trim(zoneName))
                cmd.Parameters.AddWithValue("@startTime", startTime)
                cmd.Parameters.AddWithValue("@endTime", endTime)
                Dim sr As SqlDataReader = cmd.ExecuteReader()
                Using sr
                    Dim az As New List(Of ClassZoneAlertLog)
                    While sr.Read
                        ' A row that fails to map comes back as Nothing and is skipped, so one bad
                        ' row shortens the result instead of failing the whole query.
                        Dim temp As ClassZoneAlertLog = GetZoneAlertLogFromDataReader(sr)
                        If Not (temp Is Nothing) Then
                            az.Add(temp)
                        End If
                    End While
                    ' An empty list means no rows matched; Nothing, returned below, means an
                    ' exception was logged.
                    Return az
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertLogListByZoneName")
        End Try
        Return Nothing
    End Function

    Public Function GetAlertLogList(ByVal dbStr As String, ByVal terminalid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassZoneAlertLog)
        Try
            Using sc As New SqlConnection(dbStr)
                sc.Open()
                Return GetAlertLogList(sc, terminalid, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertLogList")
        End Try
        Return Nothing
    End Function

    Public Function GetAlertLogList(ByVal sqlConn As SqlConnection, ByVal terminalid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassZoneAlertLog)
        Try
            ' Unlike the zone-name query, there is no zoneState filter here, so every state for
            ' the terminal is returned. Both time bounds are again exclusive, and results come
            ' oldest first.
            Dim sql As String = "SELECT * FROM zoneAlertLog WHERE (terminalid = @terminalid) AND (systemTime > @startTime)" & " and (systemTime < @endTime) order by systemTime asc"
            Using cmd As New SqlCommand(sql, sqlConn)
                ' A null terminalid is sent as an empty string, so the parameter always carries a
                ' value, and the query then matches only rows stored with an empty terminalid.
                cmd.Parameters.AddWithValue("@terminalid", If(terminalid, String.Empty))
                cmd.Parameters.AddWithValue("@startTime", startTime)
                cmd.Parameters.AddWithValue("@endTime", endTime)
                Dim sr As SqlDataReader = cmd.ExecuteReader()
                Using sr
                    Dim az As New List(Of ClassZoneAlertLog)
                    While sr.Read
                        Dim temp As ClassZoneAlertLog = GetZoneAlertLogFromDataReader(sr)
                        If Not (temp Is Nothing) Then
                            az.Add(temp)
                        End If
                    End While
                    Return az
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAlertLogList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the cache from memFile. If the loader returns Nothing, the current cache is emptied
    ''' instead. If the loader throws, the exception is logged and the old contents stay as they
    ''' were.
    ''' </summary>
    Public Sub ReadAllLastZoneALertLog(ByVal memFile As String)
        Try
            Dim ht As Hashtable = ReadMemFile2Hashtable(memFile)
            If Not (ht Is Nothing) Then
                ' The field now refers to the returned table object itself, so later Add and
                ' GetlastZoneAlertLogList calls work on that table, not on the one created at
                ' construction.
                lastZoneAlertLogHash = ht
            Else
                lastZoneAlertLogHash.Clear()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadAllLastZoneALertLog")
        End Try
    End Sub

    ''' <summary>
    ''' Hands the current cache table to SaveMemFileFromHashtable with FileMode.Create, the file
    ''' mode that replaces any existing file. ReadAllLastZoneALertLog is the matching load.
    ''' </summary>
    Public Sub SaveMem(ByVal memDir As String)
        SaveMemFileFromHashtable(memDir, lastZoneAlertLogHash, "ClassZoneAlertLogManager_SaveMem", FileMode.Create)
    End Sub

    ''' <summary>
    ''' Inserts one record on the caller's open connection. It returns ExecuteNonQuery's
    ''' affected-row count, 1 for a single inserted row, or -1 after a logged failure.
    ''' </summary>
    Public Function WriteZoneAlertLog(ByVal sqlConn As SqlConnection, ByVal zal As ClassZoneAlertLog) As Integer
        Try
            With zal
                ' LogSn is the only record property missing from the column list, so whatever
                ' LogSn the record holds is not stored. GetZoneAlertLogFromDataReader does read a
                ' LogSn column back.
                Dim sql As String = "INSERT INTO zoneAlertLog (vsn, speed, direction, loadOn, powerOn, systemTime, location, zoneState, zoneTimeOutAlert, zoneStayTime, alertMsg, " & " zoneSn, overspeed, lng, lat, gpsDate, " & " oil, mile, temp, voltage, weight, lockState, zoneName, terminalid, vehicleNo, ExtendInfo) " & " VALUES (@vsn, @speed, @direction, @loadOn, @powerOn, @systemTime, @location, @zoneState, @zoneTimeOutAlert, @zoneStayTime, @alertMsg, @zoneSn, @overspeed, @lng, @lat, @gpsDate, @oil, @mile, @temp, @voltage, @weight, @lockState, @zoneName, @terminalid, @vehicleNo, @ExtendInfo) "
                Using cmd As New SqlCommand(sql, sqlConn)
                    cmd.Parameters.AddWithValue("@vsn", .VSN)
                    cmd.Parameters.AddWithValue("@speed", .Speed)
                    cmd.Parameters.AddWithValue("@direction", .Direction)
                    cmd.Parameters.AddWithValue("@loadOn", .LoadOn)
                    cmd.Parameters.AddWithValue("@powerOn", .PowerON)
                    cmd.Parameters.AddWithValue("@systemTime", .SystemTime)
                    ' Null strings are sent as empty strings, so AddWithValue never receives
                    ' Nothing for text columns. A null Location, AlertMsg, name, id, vehicle
                    ' number or ExtendInfo therefore reads back as an empty string.
                    cmd.Parameters.AddWithValue("@location", If(.Location, String.Empty))
                    ' The enum is converted to Byte. A ZoneState value outside 0 to 255 throws
                    ' OverflowException, which is logged and makes the method return -1.
                    cmd.Parameters.AddWithValue("@zoneState", CByte(.ZoneState))
                    cmd.Parameters.AddWithValue("@zoneTimeOutAlert", .ZoneTimeOutAlert)
                    cmd.Parameters.AddWithValue("@zoneStayTime", .ZoneStayTime)
                    cmd.Parameters.AddWithValue("@alertMsg", If(.AlertMsg, String.Empty))
                    cmd.Parameters.AddWithValue("@zoneSn", .ZoneSN)
                    cmd.Parameters.AddWithValue("@overspeed", .OverSpeed)
                    cmd.Parameters.AddWithValue("@lng", .lng)
                    cmd.Parameters.AddWithValue("@lat", .lat)
                    cmd.Parameters.AddWithValue("@gpsDate", .gpsDate)
                    cmd.Parameters.AddWithValue("@oil", .oil)
                    cmd.Parameters.AddWithValue("@mile", .mile)
                    cmd.Parameters.AddWithValue("@temp", .temp)
                    cmd.Parameters.AddWithValue("@voltage", .voltage)
                    cmd.Parameters.AddWithValue("@weight", .weight)
                    cmd.Parameters.AddWithValue("@lockState", .lockState)
                    cmd.Parameters.AddWithValue("@zoneName", If(.zoneName, String.Empty))
                    cmd.Parameters.AddWithValue("@terminalid", If(.terminalid, String.Empty))
                    cmd.Parameters.AddWithValue("@vehicleNo", If(.vehicleNo, String.Empty))
                    cmd.Parameters.AddWithValue("@ExtendInfo", If(.ExtendInfo, String.Empty))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteZoneAlertLog")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens and closes a connection for a single insert. When writing many records, the connection
    ''' overload avoids reopening a connection for each one.
    ''' </summary>
    Public Function WriteZoneAlertLog(ByVal dbStr As String, ByVal zal As ClassZoneAlertLog) As Integer
        Try
            Using sc As New SqlConnection(dbStr)
                sc.Open()
                Return WriteZoneAlertLog(sc, zal)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteZoneAlertLog")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Copies named columns of the reader's current row into a new record through late-bound
    ''' conversion, so call it only after Read has returned True. A missing column, or a value that
    ''' cannot convert (such as DBNull into a numeric or Date property), throws. The error is logged
    ''' under its own label and the method returns Nothing, which both list readers skip.
    ''' </summary>
    Public Function GetZoneAlertLogFromDataReader(ByVal r As SqlDataReader) As ClassZoneAlertLog
        Try
            Dim temp As New ClassZoneAlertLog
            With temp
                .AlertMsg = r.Item("AlertMsg")
                .Direction = r.Item("Direction")
                .LoadOn = r.Item("LoadOn")
                .Location = r.Item("Location")
                .LogSn = r.Item("LogSn")
                .OverSpeed = r.Item("OverSpeed")
                .PowerON = r.Item("PowerON")
                .Speed = r.Item("Speed")
                .SystemTime = r.Item("SystemTime")
                .VSN = r.Item("VSN")
                .ZoneState = r.Item("ZoneState")
                .ZoneSN = r.Item("ZoneSN")
                .ZoneStayTime = r.Item("ZoneStayTime")
                .ZoneTimeOutAlert = r.Item("ZoneTimeOutAlert")
                .ExtendInfo = r.Item("ExtendInfo")
                .gpsDate = r.Item("gpsDate")
                .lat = r.Item("lat")
                .lng = r.Item("lng")
                .lockState = r.Item("lockState")
                .mile = r.Item("mile")
                .oil = r.Item("oil")
                .temp = r.Item("temp")
                .terminalid = r.Item("terminalid")
                .vehicleNo = r.Item("vehicleNo")
                .voltage = r.Item("voltage")
                .weight = r.Item("weight")
                .zoneName = r.Item("zoneName")
            End With
            Return temp
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadZoneAlertLogFromDataRead")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same as Add: the cached entry for the record's terminal and zone is inserted or replaced.
    ''' </summary>
    Public Sub Update(ByVal czal As ClassZoneAlertLog)
        Add(czal)
    End Sub

    ''' <summary>
    ''' Keeps at most one record per terminalid and ZoneSN pair. KeyValuePair is a structure, so two
    ''' pairs with equal terminalid and ZoneSN compare equal and reach the same entry. czal must not
    ''' be Nothing, because reading its properties would throw and nothing here catches it.
    ''' </summary>
    Public Sub Add(ByVal czal As ClassZoneAlertLog)
        Dim cz As KeyValuePair(Of String, Integer) = New KeyValuePair(Of String, Integer)(czal.terminalid, czal.ZoneSN)
        ' Hashtable.Item returns Nothing for an absent key, and Hashtable.Add throws when the key
        ' exists, so any old entry is removed first. Example: adding records for terminal "T1"
        ' zone 5 twice leaves one entry, holding the second record.
        Dim czaltempt As ClassZoneAlertLog = lastZoneAlertLogHash.Item(cz)
        If Not (czaltempt Is Nothing) Then
            lastZoneAlertLogHash.Remove(cz)
        End If
        lastZoneAlertLogHash.Add(cz, czal)
    End Sub

End Class

''' <summary>
''' One zoneAlertLog row, whose property names match the columns the manager reads and writes.
''' Marked Serializable so instances and all their fields can go through .NET serialization.
''' </summary>
<Serializable()> Public Class ClassZoneAlertLog
    Private vsnValue As Integer
    Private speedValue As Integer
    Private directionValue As Integer
    Private loadOnValue As Boolean
    Private powerONValue As Boolean
    Private systemTimeValue As Date
    Private locationValue As String
    Private zoneStateValue As EnumZoneState
    Private zoneTimeOutAlertValue As Boolean
    Private zoneStayTimeValue As Integer
    Private alertMsgValue As String
    Private logSnValue As Integer
    Private zoneSnValue As Integer
    Private overSpeedValue As Boolean
    Private ExtendInfoValue As String

    ''' <summary>
    ''' Builds a ClassSendMsg from the vehicle number, VSN, speed, position, GPS time and terminal
    ''' id, and puts AlertMsg into MyRemoteHostIP. No other record fields are carried over.
    ''' </summary>
    Public Function ToSendMsg() As ClassSendMsg
        Dim temp As New ClassSendMsg
        With temp
            .Vno = vehicleNo
            .VehicleSN = VSN
            .MyRecSpeed = Speed
            .MyRecLongtitude = lng
            .MyRecLatitude = lat
            .MyRecDate = gpsDate
            .MyRemoteHostIP = AlertMsg
            .MyTerminalID = terminalid
        End With
        Return temp
    End Function

    Public Property VSN() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property

    Public Property Speed() As Integer
        Get
            Return speedValue
        End Get
        Set(ByVal value As Integer)
            speedValue = value
        End Set
    End Property

    Public Property Direction() As Integer
        Get
            Return directionValue
        End Get
        Set(ByVal value As Integer)
            directionValue = value
        End Set
    End Property

    Public Property LoadOn() As Boolean
        Get
            Return loadOnValue
        End Get
        Set(ByVal value As Boolean)
            loadOnValue = value
        End Set
    End Property

    Public Property PowerON() As Boolean
        Get
            Return powerONValue
        End Get
        Set(ByVal value As Boolean)
            powerONValue = value
        End Set
    End Property

    Public Property SystemTime() As Date
        Get
            Return systemTimeValue
        End Get
        Set(ByVal value As Date)
            systemTimeValue = value
        End Set
    End Property

    Public Property Location() As String
        Get
            Return locationValue
        End Get
        Set(ByVal value As String)
            locationValue = value
        End Set
    End Property

    Public Property ZoneState() As EnumZoneState
        Get
            Return zoneStateValue
        End Get
        Set(ByVal value As EnumZoneState)
            zoneStateValue = value
        End Set
    End Property

    Public Property ZoneTimeOutAlert() As Boolean
        Get
            Return zoneTimeOutAlertValue
        End Get
        Set(ByVal value As Boolean)
            zoneTimeOutAlertValue = value
        End Set
    End Property

    Public Property ZoneStayTime() As Integer
        Get
            Return zoneStayTimeValue
        End Get
        Set(ByVal value As Integer)
            zoneStayTimeValue = value
        End Set
    End Property

    Public Property AlertMsg() As String
        Get
            Return alertMsgValue
        End Get
        Set(ByVal value As String)
            alertMsgValue = value
        End Set
    End Property

    Public Property LogSn() As Integer
        Get
            Return logSnValue
        End Get
        Set(ByVal value As Integer)
            logSnValue = value
        End Set
    End Property

    Public Property ZoneSN() As Integer
        Get
            Return zoneSnValue
        End Get
        Set(ByVal value As Integer)
            zoneSnValue = value
        End Set
    End Property

    Public Property OverSpeed() As Boolean
        Get
            Return overSpeedValue
        End Get
        Set(ByVal value As Boolean)
            overSpeedValue = value
        End Set
    End Property

    Public Property ExtendInfo() As String
        Get
            Return ExtendInfoValue
        End Get
        Set(ByVal value As String)
            ExtendInfoValue = value
        End Set
    End Property

    Private vehicleNoValue As String

    Public Property vehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property

    Private terminalidValue As String

    Public Property terminalid() As String
        Get
            Return terminalidValue
        End Get
        Set(ByVal value As String)
            terminalidValue = value
        End Set
    End Property

    Private zoneNameValue As String

    Public Property zoneName() As String
        Get
            Return zoneNameValue
        End Get
        Set(ByVal value As String)
            zoneNameValue = value
        End Set
    End Property

    Private lockStateValue As Byte

    Public Property lockState() As Byte
        Get
            Return lockStateValue
        End Get
        Set(ByVal value As Byte)
            lockStateValue = value
        End Set
    End Property

    Private weightValue As Double

    Public Property weight() As Double
        Get
            Return weightValue
        End Get
        Set(ByVal value As Double)
            weightValue = value
        End Set
    End Property

    Private voltageValue As Single

    Public Property voltage() As Single
        Get
            Return voltageValue
        End Get
        Set(ByVal value As Single)
            voltageValue = value
        End Set
    End Property

    Private tempValue As Single

    Public Property temp() As Single
        Get
            Return tempValue
        End Get
        Set(ByVal value As Single)
            tempValue = value
        End Set
    End Property

    Private mileValue As Double

    Public Property mile() As Double
        Get
            Return mileValue
        End Get
        Set(ByVal value As Double)
            mileValue = value
        End Set
    End Property

    Private oilValue As Double

    Public Property oil() As Double
        Get
            Return oilValue
        End Get
        Set(ByVal value As Double)
            oilValue = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other fields, gpsDate starts at the local time the record was created rather than
    ''' at Date's default. A record whose GPS time is never set is therefore written with its
    ''' creation time.
    ''' </summary>
    Private gpsDateValue As Date = Now

    Public Property gpsDate() As Date
        Get
            Return gpsDateValue
        End Get
        Set(ByVal value As Date)
            gpsDateValue = value
        End Set
    End Property

    Private latValue As Double

    Public Property lat() As Double
        Get
            Return latValue
        End Get
        Set(ByVal value As Double)
            latValue = value
        End Set
    End Property

    Private lngValue As Double

    Public Property lng() As Double
        Get
            Return lngValue
        End Get
        Set(ByVal value As Double)
            lngValue = value
        End Set
    End Property

End Class

''' <summary>
''' Reports are built in three steps: fill zrListTmp through Clear and Add, run Batch so the
''' filter's events refill zrList, then read GetZoneReport. Clear resets only the pending list;
''' Batch resets zrList.
''' </summary>
Public Class ClassZoneReportManager

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive FilterBegin and FilterChange, and those
    ''' two handlers are the only code that adds to zrList.
    ''' </summary>
    Dim WithEvents zoneReportFilter As New ClassZoneReportFilter
    Dim zrList As New List(Of ClassZoneAlert)
    ''' <summary>
    ''' Pending alerts gathered by Add and consumed by the parameterless Batch, which does not clear
    ''' them afterward.
    ''' </summary>
    Dim zrListTmp As New List(Of ClassZoneAlert)

    Public Sub Clear()
        zrListTmp.Clear()
    End Sub

    Public Sub Add(ByVal zr As ClassZoneAlert)
        Me.zrListTmp.Add(zr)
    End Sub

    ''' <summary>
    ''' zrList is cleared before filtering so each batch's results replace the previous ones, and
    ''' the filter's events then append to it. On failure the error is logged, and zrList keeps
    ''' whatever the handlers added before the exception.
    ''' </summary>
    Public Sub Batch()
        Try
            zrList.Clear()
            zoneReportFilter.BatchReport(zrListTmp)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZoneReportManager_Batch")
        End Try
    End Sub

    ''' <summary>
    ''' Filters the given list instead of the pending one, so zrListTmp stays untouched.
    ''' </summary>
    Public Sub Batch(ByVal cza As List(Of ClassZoneAlert))
        Try
            zrList.Clear()
            zoneReportFilter.BatchReport(cza)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZoneReportManager_Batch")
        End Try
    End Sub

    ''' <summary>
    ''' Builds one report per EnumZoneState.出区域 entry by position. The entry just before it becomes
    ''' InZoneAlert, and the entry two before it becomes LastOutZoneAlert, so zrList must be in
    ''' event order. Example: for entries 入区域, 出区域, 入区域, 出区域, index 1 gives InZoneAlert 0 and an
    ''' empty LastOutZoneAlert. Index 3 gives InZoneAlert 2 and LastOutZoneAlert 1.
    ''' EnumZoneState.入区域 entries produce no report of their own.
    ''' </summary>
    Public Function GetZoneReport() As List(Of ClassZoneAlertReport)
        Try
            Dim reports As New List(Of ClassZoneAlertReport)
            Dim i As Integer = 0
            While i < zrList.Count
                Dim za As ClassZoneAlert = zrList.Item(i)
                Select Case za.ZoneAlertType
                    Case EnumZoneState.出区域
                        If i > 0 Then
                            Dim czr As New ClassZoneAlertReport
                            czr.Vsn = za.Vsn
                            czr.InZoneAlert = zrList.Item(i - 1)
                            czr.OutZoneAlert = zrList.Item(i)
                            If i > 1 Then
                                czr.LastOutZoneAlert = zrList.Item(i - 2)
                            Else
                                czr.LastOutZoneAlert = New ClassZoneAlert
                            End If
                            reports.Add(czr)
                        Else
                            ' Reached only when the first entry of zrList is 出区域. No earlier entry
                            ' exists, so InZoneAlert and LastOutZoneAlert are new empty alerts.
                            Dim czr As New ClassZoneAlertReport
                            czr.Vsn = za.Vsn
                            czr.InZoneAlert = New ClassZoneAlert
                            czr.OutZoneAlert = zrList.Item(i)
                            If i > 1 Then
                                czr.LastOutZoneAlert = zrList.Item(i - 2)
                            Else
                                czr.LastOutZoneAlert = New ClassZoneAlert
                            End If
                            reports.Add(czr)
                            czr.ToString()
                        End If
                    Case EnumZoneState.入区域
                End Select
                za = Nothing
                i = i + 1
            End While
            Return reports
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZoneReport")
        End Try
        ' Nothing means an exception was logged; an empty list means zrList held no 出区域 entries.
        Return Nothing
    End Function

    ''' <summary>
    ''' Both handlers ignore zoneAlertType and append the alert as given. GetZoneReport therefore
    ''' relies on each alert's own ZoneAlertType and on the order in which the filter raises its
    ''' events.
    ''' </summary>
    Private Sub zoneReportFilter_FilterBegin(ByVal sender As Object, ByVal za As ClassZoneAlert, ByVal zoneAlertType As EnumZoneState) Handles zoneReportFilter.FilterBegin
        Try
            zrList.Add(za)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "zoneReportFilter_FilterBegin")
        End Try
    End Sub

    Private Sub zoneReportFilter_FilterChange(ByVal sender As Object, ByVal za As ClassZoneAlert, ByVal zoneAlertType As EnumZoneState) Handles zoneReportFilter.FilterChange
        Try
            zrList.Add(za)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "zoneReportFilter_FilterChange")
        End Try
    End Sub

End Class
