' Reassembles photos that terminals send in numbered packets, returns each accepted packet as a
' framed byte array, and reads or deletes stored photo rows in SQL Server. Add keeps one
' ClassCamera per terminal id and camera number in cameraList, starting one only on a packet that
' begins with the JPEG start marker and completing it when the end marker has arrived and
' CheckRequireList reports nothing outstanding. Two timers drive the rest: timerCheck sweeps
' cameraList for incomplete or stalled photos, and checkTimer handles entries that
' CheckResendPhoto registers in checkList once they are more than three seconds old. Results reach
' callers through the NeedResendEvent, RecEntirePhotoData and RecDataError events, and finished or
' dropped entries are removed and disposed. The query methods do not touch this state; they catch
' and log their own failures.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Text
Imports System.Timers
Imports System.Data.SqlClient

Public Class ClassPhotoManager
    ''' <summary>
    ''' Maps a (terminal id, camera) pair to the time CheckResendPhoto registered it;
    ''' checkTimer_Elapsed reads and prunes it.
    ''' </summary>
    Private checkList As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' Ticks every 3000 ms when built with the parameterless constructor; it is enabled on demand
    ''' by CheckResendPhoto and disables itself once checkList is empty.
    ''' </summary>
    Private WithEvents checkTimer As System.Timers.Timer = New System.Timers.Timer
    ''' <summary>
    ''' Photos being assembled, keyed by KeyValuePair(tid, camera). KeyValuePair is a structure
    ''' compared by value, so a fresh pair with the same id and camera finds the same entry.
    ''' </summary>
    Private cameraList As Hashtable = Hashtable.Synchronized(New Hashtable())
    ''' <summary>
    ''' 定时查询终端多媒体数据是否完整
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents timerCheck As System.Timers.Timer = New Timers.Timer

    Function DeletePhotoByVsnSystemTime(ByVal dbStr As String, ByVal vsn As Integer, ByVal systemtime As Date) As Integer
        Try
            Using myconn As New SqlConnection(dbStr)
                myconn.Open()
                ' The opened connection is passed to the overload below and disposed by Using when
                ' it returns; a failure to open is logged and yields -1.
                Return DeletePhotoByVsnSystemTime(myconn, vsn, systemtime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePhotoByVsnSystemTime")
        End Try
        Return -1
    End Function

    Function DeletePhotoByVsnSystemTime(ByVal sqlconn As SqlClient.SqlConnection, ByVal vsn As Integer, ByVal systemtime As Date) As Integer
        Try
            ' The table is chosen from systemtime, so the delete only reaches the table that holds
            ' that date.
            Dim tablename As String = GetTableName(systemtime, EnumTableName.photos)
            ' Both bounds are exclusive and one second either side. For systemtime 10:00:05 this
            ' deletes the vehicle's rows strictly between 10:00:04 and 10:00:06, so an exact or
            ' sub-second match is caught.
            Dim sqlstr = "delete from " & tablename & " where VehicleSN=" & vsn & " and systemtime>'" & DateAdd(DateInterval.Second, -1, systemtime) & "' and systemtime<'" & DateAdd(DateInterval.Second, 1, systemtime) & "'"
            ' The row count from SqlExecuteNonQuery is returned as is; -1 is returned only after a
            ' logged exception.
            Return SqlExecuteNonQuery(sqlconn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePhotoByVsnSystemTime")
        End Try
        Return -1
    End Function

    Function CmdGetLastPhotoData(ByVal vsn As Integer, ByVal myconn As SqlConnection, ByVal cameraNum As Integer) As ClassSendMsg
        Try
            ' Unlike the date queries, this reads the fixed table photos rather than one picked by
            ' date.
            Dim sqlstr = "select * from photos where vehiclesn= " & CStr(vsn)
            Dim sqlstr2 = String.Empty
            ' Camera filter: 0 also matches rows with no camera number, 99 matches every camera,
            ' any other value matches that camera exactly.
            Select Case cameraNum
                Case 0
                    sqlstr2 = sqlstr & " and (camerano=" & cameraNum & " or camerano is null) order by systemTime desc"
                Case 99
                    sqlstr2 = sqlstr & " order by systemTime desc"
                Case Else
                    sqlstr2 = sqlstr & " and camerano=" & cameraNum & " order by systemTime desc"
            End Select
            Dim result As New List(Of ClassSendMsg)
            Using dr As SqlDataReader = SqlGetReader(myconn, sqlstr2, "CmdGetLastPhotoData")
                Try
                    With dr
                        ' Rows come newest first; the first row that maps without an exception is
                        ' returned, and a row that throws is logged and the next one tried.
                        Do While .Read
                            Dim msg As ClassSendMsg
                            Try
                                msg = New ClassSendMsg
                                msg.MyRecDate = .Item("SystemTime")
                                msg.Tag = .Item("photo")
                                msg.MyRecLongtitude = isSingleDbNull(dr, "longititude")
                                msg.MyRecLatitude = isSingleDbNull(dr, "latitude")
                                msg.MyRecSpeed = isUshortDbNull(dr, "speed")
                                ' The camera number column is stored in MyRecInterval.
                                msg.MyRecInterval = isIntDbNull(dr, "camerano")
                                result.Add(msg)
                                Return msg
                            Catch ex As Exception
                                My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLastPhotoData2")
                            End Try
                        Loop
                    End With
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetLastPhotoData1")
                End Try
            End Using
        Catch ex As Exception
            Try
                My.Application.Log.WriteEntry("CmdGetLastPhotoData" & ex.Message & "stack:---" & ex.StackTrace)
            Catch ex2 As Exception
                My.Application.Log.WriteEntry("CmdGetLastPhotoData ShowStackTrace Error")
            End Try
        End Try
        ' Reached when no row could be mapped, including an empty result, or after a logged
        ' failure.
        Return Nothing
    End Function

    Function CmdGetPhotoDataByDate(ByVal vsn As Integer, ByVal myconn As SqlConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal cameraNum As Integer, ByVal vi As ClassVehicleInfo) As List(Of ClassSendMsg)
        Try
            ' Only the table for startTime is read, so rows up to endTime are found only when they
            ' live in the same table.
            Dim tableName = GetTableName(startTime, EnumTableName.photos)
            ' Both time bounds are exclusive. The closing quote after endTime is added in each
            ' camera branch below.
            Dim sqlstr = "select * from " & tableName & " where vehiclesn= " & vsn & " and systemTime > '" & ToSqlDateText(startTime) & "' and systemtime < '" & ToSqlDateText(endTime)
            Dim sqlstr2 = String.Empty
            ' Same camera filter as CmdGetLastPhotoData: 0 includes null camera numbers, 99 means
            ' all cameras.
            Select Case cameraNum
                Case 0
                    sqlstr2 = sqlstr & "' and (camerano=" & cameraNum & " or camerano is null) order by systemTime asc"
                Case 99
                    sqlstr2 = sqlstr & "' order by systemTime asc"
                Case Else
                    sqlstr2 = sqlstr & "' and camerano=" & cameraNum & " order by systemTime asc"
            End Select
            Dim result As New List(Of ClassSendMsg)
            Using dr As SqlDataReader = SqlGetReader(myconn, sqlstr2, "CmdGetPhotoDataByDate")
                Try
                    With dr
                        Do While .Read
                            Dim msg As ClassSendMsg
                            Try
                                msg = New ClassSendMsg
                                msg.MyRecDate = .Item("SystemTime")
                                msg.Tag = .Item("photo")
                                msg.MyRecLongtitude = isSingleDbNull(dr, "longititude")
                                msg.MyRecLatitude = isSingleDbNull(dr, "latitude")
                                msg.MyRecSpeed = isUshortDbNull(dr, "speed")
                                msg.MyRecInterval = isIntDbNull(dr, "camerano")
                                ' The photoindex column is carried in MyRecBytesTotal.
                                msg.MyRecBytesTotal = .Item("photoindex")
                                ' vi is optional; without it the messages carry no vehicle number,
                                ' serial or group name.
                                If vi IsNot Nothing Then
                                    msg.Vno = vi.VehicleNO
                                    msg.VehicleSN = vi.Vsn
                                    msg.MyRemoteHostIP = vi.groupName
                                End If
                                result.Add(msg)
                            Catch ex As Exception
                                My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPhotoDataByDate2")
                            End Try
                        Loop
                        ' An empty result returns Nothing rather than an empty list, so callers
                        ' must test for Nothing.
                        If result.Count > 0 Then Return result
                    End With
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPhotoDataByDate1")
                End Try
            End Using
        Catch ex As Exception
            Try
                My.Application.Log.WriteEntry("CmdGetPhotoDataByDate" & ex.Message & "stack:---" & ex.StackTrace)
            Catch ex2 As Exception
                My.Application.Log.WriteEntry("CmdGetPhotoDataByDate ShowStackTrace Error")
            End Try
        End Try
        Return Nothing
    End Function

    Function CmdGetPhotoDataByDate(ByVal myconn As SqlConnection, ByVal startTime As Date, ByVal endTime As Date, ByVal cameraNum As Integer) As List(Of ClassSendMsg)
        Try
            Dim tableName = GetTableName(startTime, EnumTableName.photos)
            ' Reads every vehicle's photos in the range, joined to Vehicle for the vehicle number.
            ' The times go in as parameters while the table name is concatenated; both bounds are
            ' exclusive.
            Dim sqlstr = "SELECT     " & tableName & ".*,Vehicle.VehicleNO  FROM " & tableName & " INNER JOIN  Vehicle ON " & tableName & ".VehicleSN = Vehicle.VehicleSN where " & tableName & ".systemTime > @startTime and " & tableName & ".systemTime < @endTime "
            Dim sqlstr2 = String.Empty
            ' Camera filter as in the other queries, with every column qualified by the table name
            ' because of the join.
            Select Case cameraNum
                Case 0
                    sqlstr2 = sqlstr & " and (" & tableName & ".camerano=" & cameraNum & " or " & tableName & ".camerano is null) order by " & tableName & ".systemTime asc"
                Case 99
                    sqlstr2 = sqlstr & " order by " & tableName & ".systemTime asc"
                Case Else
                    sqlstr2 = sqlstr & " and " & tableName & ".camerano=" & cameraNum & " order by " & tableName & ".systemTime asc"
            End Select
            Dim result As New List(Of ClassSendMsg)
            Using cmd As New SqlCommand(sqlstr2, myconn)
                cmd.Parameters.AddWithValue("@startTime", startTime)
                cmd.Parameters.AddWithValue("@endTime", endTime)
            Using dr As SqlDataReader = cmd.ExecuteReader()
                Try
                    With dr
                        Do While .Read
                            Dim msg As ClassSendMsg
                            Try
                                msg = New ClassSendMsg
                                msg.MyRecDate = .Item("SystemTime")
                                msg.Tag = .Item("photo")
                                msg.MyRecLongtitude = isSingleDbNull(dr, "longititude")
                                msg.MyRecLatitude = isSingleDbNull(dr, "latitude")
                                msg.MyRecSpeed = isUshortDbNull(dr, "speed")
                                msg.MyRecInterval = isIntDbNull(dr, "camerano")
                                msg.MyRecBytesTotal = .Item("photoindex")
                                ' VehicleNO and VehicleSN come from each row here, not from a
                                ' ClassVehicleInfo as in the overload above.
                                msg.Vno = CStr(.Item("VehicleNO"))
                                msg.VehicleSN = CInt(.Item("VehicleSN"))
                                result.Add(msg)
                            Catch ex As Exception
                                My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPhotoDataByDate3")
                            End Try
                        Loop
                        ' Nothing again stands for an empty result.
                        If result.Count > 0 Then Return result
                    End With
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetPhotoDataByDate4")
                End Try
            End Using
            End Using
        Catch ex As Exception
            Try
                My.Application.Log.WriteEntry("CmdGetPhotoDataByDate" & ex.Message & "stack:---" & ex.StackTrace)
            Catch ex2 As Exception
                My.Application.Log.WriteEntry("CmdGetPhotoDataByDate ShowStackTrace Error")
            End Try
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' 获取摄像头状态信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetMem() As String
        Return String.Format("Photo checkList:{0},cameraList:{1}", checkList.Count, cameraList.Count)
    End Function

    Sub New()
        ' Neither timer is started here, so the periodic sweep in timerCheck_Elapsed does not run
        ' for an instance built this way.
        checkTimer.Interval = 3000
    End Sub

    ''' <summary>
    ''' Sub New()重载构造，并Start定时服务
    ''' </summary>
    ''' <param name="interval"></param>
    ''' <remarks></remarks>
    Sub New(ByVal interval As Integer)
        ' Starts the periodic sweep at the given interval in milliseconds; checkTimer keeps the
        ' Timer's default interval because only the parameterless constructor sets 3000.
        With timerCheck
            .Interval = interval
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' The sender passed with these events is a time (recDate or Now), not this manager. For
    ''' NeedResendEvent the camera's Tag holds the packet number to request again.
    ''' </summary>
    Event NeedResendEvent(ByVal sender As Object, ByVal c As ClassCamera)
    Event RecDataError(ByVal sender As Object, ByVal c As ClassCamera)
    Event RecEntirePhotoData(ByVal sender As Object, ByVal c As ClassCamera)
    ''' <summary>
    ''' Raised for each non-empty packet handed to Add, before it is known whether the packet is
    ''' kept.
    ''' </summary>
    Event RecProcess(ByVal camera As Int32, ByVal packet As Int32, ByVal tid As String, ByVal data As Array)

    ''' <summary>
    ''' 构建发送数据数据包
    ''' </summary>
    ''' <param name="tid">终端id</param>
    ''' <param name="camera">摄像头号</param>
    ''' <param name="imgNo">图片流水号</param>
    ''' <param name="packNo">包流水号</param>
    ''' <param name="packData">数据包内容</param>
    ''' <param name="recDate">收到时间</param>
    ''' <remarks></remarks>
    Function GetPhotoSendBytes(ByVal tid As String, ByVal camera As Byte, ByVal imgNo As Byte, ByVal packNo As UInt16, ByVal packData() As Byte, ByVal recDate As DateTime, ByVal EmptyFlag As EmptyFlag, Optional ByVal lng As Single = 0, Optional ByVal lat As Single = 0, Optional ByVal speed As UInt16 = 0) As Array
        Try
            Dim cc As ClassCamera = GetCamera(tid, camera)
            Dim index As Int32 = 0
            Dim pdLen As UInt16
            ' The buffer holds packData.Length + 39 bytes: a 21-byte header when the formatted id
            ' takes 15 bytes, then the data, 4 + 4 + 2 bytes of longitude, latitude and speed, and
            ' 8 bytes of date.
            Dim rv(21 + packData.Length + 4 + 4 + 2 - 1 + 8) As Byte
            ' Layout: id, camera byte, image number byte, packet number (2 bytes), data length (2
            ' bytes), data, then the trailer. Every multi-byte field uses BitConverter and
            ' therefore the machine's byte order.
            Dim t() As Byte = FormatData(tid, 15)
            Array.Copy(t, 0, rv, index, t.Length)
            index += t.Length
            rv(index) = camera
            index += 1
            rv(index) = imgNo
            index += 1
            t = BitConverter.GetBytes(packNo)
            Array.Copy(t, 0, rv, index, t.Length)
            index += t.Length
            ' The length field is 16 bits, so a 600-byte packet is written as the two bytes of
            ' 600.
            pdLen = CType(packData.Length, UInt16)
            t = BitConverter.GetBytes(pdLen)
            Array.Copy(t, 0, rv, index, t.Length)
            index += t.Length
            Array.Copy(packData, 0, rv, index, packData.Length)
            index += packData.Length
            t = BitConverter.GetBytes(lng)
            Array.Copy(t, 0, rv, index, t.Length)
            index += t.Length
            t = BitConverter.GetBytes(lat)
            Array.Copy(t, 0, rv, index, t.Length)
            index += t.Length
            t = BitConverter.GetBytes(speed)
            Array.Copy(t, 0, rv, index, t.Length)
            index += t.Length
            ' The date is stored as its DateTime.ToBinary Int64, which DateTime.FromBinary turns
            ' back into the same DateTime.
            t = BitConverter.GetBytes(recDate.ToBinary)
            Array.Copy(t, 0, rv, index, t.Length)

            Return rv
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SubSendMsgToCom")
        End Try

        ' Nothing means the frame could not be built; the failure has already been logged.
        Return Nothing
    End Function

    Function GetCameraListCount() As Integer
        Return cameraList.Count
    End Function

    Function GetCamera(ByVal tid As String, ByVal camera As Int32) As ClassCamera
        Try
            ' Returns Nothing both for an unknown pair and after a logged failure.
            Dim key As KeyValuePair(Of String, Int32) = New KeyValuePair(Of String, Integer)(tid, camera)
            If cameraList.ContainsKey(key) Then
                Return cameraList(key)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCamera")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 添加图片信息
    ''' 转换时间需注意，
    ''' 0.0005S相对1900年，不具有统一性，
    ''' </summary>
    ''' <param name="tid">终端手机ID</param>
    ''' <param name="camera">Camera number</param>
    ''' <param name="photoSerialNum">照片流水号</param>
    ''' <param name="photoPackNum">照片包流水号</param>
    ''' <param name="photoData">照片包内容</param>
    ''' <param name="recDate">收到时间</param>
    ''' <remarks></remarks>
    Function Add(ByVal tid As String, ByVal camera As Integer, ByVal photoSerialNum As Integer, ByVal photoPackNum As Integer, ByVal photoData As Array, ByVal emptyFlag As EmptyFlag, ByVal recDate As Date, Optional ByVal lng As Decimal = 0, Optional ByVal lat As Decimal = 0, Optional ByVal speed As Integer = 0) As Byte()
        Try
            ' A packet whose bytes all equal the empty flag is dropped; a zero-length packet
            ' counts as empty too.
            If IsEmptyPhoto(photoData, CByte(emptyFlag)) Then Return Nothing
            RaiseEvent RecProcess(camera, photoPackNum, tid, photoData)

            Dim key As KeyValuePair(Of String, Int32) = New KeyValuePair(Of String, Integer)(tid, camera)
            ' The Hashtable indexer yields Nothing for a missing key, which selects the new-photo
            ' branch below.
            Dim cc As ClassCamera = cameraList(key)
            If cc IsNot Nothing Then
                Dim pp As ClassPhoto = New ClassPhoto With {.PhotoNum = photoPackNum, .PhotoData = photoData}
                With cc
                    '更新最后收到时间
                    .LastRecTime = Now
                    '添加数据包
                    .BathPhotoPack(photoPackNum, pp)
                    ' Captured before CheckJPEGEndFlag, which may remove and dispose cc. The copy
                    ' drops milliseconds, so later packets carry the creation time to the whole
                    ' second.
                    Dim createTime As Date = New DateTime(.CreateTime.Year, .CreateTime.Month, .CreateTime.Day, .CreateTime.Hour, .CreateTime.Minute, .CreateTime.Second)
                    '检查是否有结尾标记
                    CheckJPEGEndFlag(cc, photoData, recDate)
                    ' The same key is written back after the packet is added and the end marker
                    ' has been checked, only while the entry is still present.
                    If cameraList.ContainsKey(key) Then cameraList(key) = cc
                    ' The frame carries the photo's creation time, not recDate; recDate is only
                    ' the sender passed when the end-marker check completes the photo.
                    Return GetPhotoSendBytes(tid, CByte(camera), CByte(photoSerialNum), CUShort(photoPackNum), photoData, createTime, emptyFlag, lng, lat, speed)
                End With
            Else
                ' Only the first two bytes are tested against the JPEG start marker FF D8 (216 is
                ' D8). Because of Or, a first packet is dropped when either byte does not match.
                ' Both sides are always evaluated, so a one-byte packet throws, is logged, and
                ' yields Nothing.
                If photoData(0) <> &HFF Or photoData(1) <> 216 Then
                    Return Nothing
                End If

                ' The end marker is not checked in this branch, so a photo that fits in its first
                ' packet is completed only by a later packet or by the timers.
                cc = New ClassCamera
                With cc
                    .CameraNo = camera
                    .Lng = lng
                    .Lat = lat
                    .Speed = speed
                    .PhotoNum = photoSerialNum
                    .LastRecTime = Now
                    .CreateTime = Now
                    Dim pp As ClassPhoto = New ClassPhoto With {.PhotoNum = photoPackNum, .PhotoData = photoData}
                    .BathPhotoPack(photoPackNum, pp)
                    .Terminalid = tid
                End With
                ' Later packets for the same terminal and camera find this entry through the
                ' value-compared key.
                cameraList.Add(key, cc)
                ' Unlike the branch above, the first packet's frame carries CreateTime with its
                ' milliseconds.
                Return GetPhotoSendBytes(tid, CByte(camera), CByte(photoSerialNum), CUShort(photoPackNum), photoData, cc.CreateTime, emptyFlag, lng, lat, speed)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCameraManager_Add")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 是否有jpg结束符标记
    ''' </summary>
    ''' <param name="cc"></param>
    ''' <param name="photoData"></param>
    ''' <remarks></remarks>
    Sub CheckJPEGEndFlag(ByVal cc As ClassCamera, ByVal photoData As Array, ByVal recDate As DateTime)
        Try
            ' Any FF D9 pair in the packet counts as the end marker, wherever it sits.
            Dim endflagIndex As Int32 = GetEndFlagIndex(photoData)
            If endflagIndex <> -1 Then
                cc.IsRecEndFlag = True
                ' An empty list from CheckRequireList completes the photo at once; a non-empty
                ' list leaves it for the timers to request resends; Nothing leaves only the flag
                ' set.
                Dim result As List(Of Integer) = cc.CheckRequireList
                If result IsNot Nothing Then
                    If result.Count = 0 Then
                        ' Handlers must use the camera during this event, because it is removed
                        ' from cameraList and disposed right after.
                        RaiseEvent RecEntirePhotoData(recDate, cc)
                        cc.IsRaised = True
                        cameraList.Remove(New KeyValuePair(Of String, Int32)(cc.Terminalid, cc.CameraNo))
                        cc.Dispose()
                    End If
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckJPEGEndFlag")
        End Try
    End Sub

    ''' <summary>
    ''' 检查是否空内容照片
    ''' </summary>
    ''' <param name="photoData"></param>
    ''' <param name="flag"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsEmptyPhoto(ByVal photoData As Array, ByVal flag As Byte) As Boolean
        ' Stops at the first byte that differs from the flag, so only an all-flag packet is
        ' treated as empty.
        For Each d As Byte In photoData
            If d <> flag Then
                Return False
            End If
        Next
        Return True
    End Function

    Function GetEndFlagIndex(ByVal photoData As Array) As Int32
        Try
            ' The loop stops at the second-to-last index so i + 1 stays in range; packets shorter
            ' than two bytes return -1.
            For i As Int32 = 0 To photoData.Length - 2
                If photoData(i) = &HFF And photoData(i + 1) = &HD9 Then
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEndFlagIndex")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' 定时查询实时照片数据接收情况
    ''' 每条间隔小于5秒，结合收到照片包最后时间判断
    ''' 大于30秒，判断为异常照片数据，移除缓存
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub timerCheck_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles timerCheck.Elapsed
        Try
            Dim rmList As New List(Of ClassCamera)
            ' The loop runs over an ArrayList copy of the entries, so CheckIsEntirePhoto can
            ' remove finished photos from cameraList without breaking the iteration.
            SyncLock cameraList.SyncRoot
                For Each c In New ArrayList(cameraList)
                    If c IsNot Nothing Then
                        CheckIsEntirePhoto(CType(c.Value, ClassCamera), rmList)
                    End If
                Next
            End SyncLock

            ' Stalled photos are removed after the lock is released, each with a log entry, and
            ' then disposed.
            For Each c As ClassCamera In rmList
                cameraList.Remove(New KeyValuePair(Of String, Int32)(c.Terminalid, c.CameraNo))
                My.Application.Log.WriteEntry("remove" & c.Terminalid & Now())
                c.Dispose()
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "photo_timerCheck_Elapsed")
        End Try
    End Sub

    ''' <summary>
    ''' 设置pack数据包，用于循环检测是否有未收到的数据包，发送重传指令
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <param name="camera"></param>
    ''' <remarks></remarks>
    Public Sub CheckResendPhoto(ByVal tid As String, ByVal camera As Int32, ByVal mapBlock As Byte)
        Try
            SyncLock cameraList.SyncRoot
                Dim key As KeyValuePair(Of String, Int32) = New KeyValuePair(Of String, Integer)(tid, camera)
                ' Only a photo still being assembled is registered. A second call for the same
                ' pair is ignored, so the time of the first call is kept.
                If cameraList.ContainsKey(key) Then
                    If Not checkList.ContainsKey(key) Then
                        checkList.Add(key, Now())
                        With checkTimer
                            .Enabled = True
                        End With
                    End If

                Else
                    key = Nothing
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ResendPhoto")
        End Try
    End Sub
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            ' cameraList is locked before checkList, the same order CheckResendPhoto uses when it
            ' adds to checkList under the cameraList lock.
            SyncLock cameraList.SyncRoot
            SyncLock checkList.SyncRoot
                If checkList.Count > 0 Then
                    Dim tmpList As Hashtable = Hashtable.Synchronized(New Hashtable())
                    For Each item As Object In checkList
                        Dim entry As DictionaryEntry = item
                        '超过3秒检测
                        If DateDiff(DateInterval.Second, entry.Value, Now) > 3 Then
                            ' The photo may already have been completed or removed since it was
                            ' registered; then the entry is just dropped.
                            If cameraList(entry.Key) IsNot Nothing Then
                                CheckIsEntirePhotoNow(cameraList(entry.Key))
                            End If
                            ' Handled keys are collected and removed after the loop, because
                            ' removing from a Hashtable while enumerating it makes the enumeration
                            ' throw.
                            tmpList.Add(entry.Key, entry.Value)
                        End If
                    Next

                    For Each item As Object In tmpList
                        Dim entry As DictionaryEntry = item
                        checkList.Remove(entry.Key)
                    Next
                    tmpList = Nothing
                Else
                    ' The timer stops itself once nothing is registered; CheckResendPhoto enables
                    ' it again.
                    checkTimer.Enabled = False
                End If
            End SyncLock
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ResendPhoto")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try
    End Sub

    ''' <summary>
    ''' 定时查询实时照片数据接收情况
    ''' </summary>
    ''' <param name="cc">数据缓存对象</param>
    ''' <param name="cl">回收list</param>
    ''' <remarks></remarks>
    Sub CheckIsEntirePhoto(ByVal cc As ClassCamera, ByRef cl As List(Of ClassCamera))
        Try
            With cc
                Dim key As KeyValuePair(Of String, Int32) = New KeyValuePair(Of String, Integer)(cc.Terminalid, cc.CameraNo)
                ' With the end marker received, missing packets are requested one per call in a
                ' cycle. For missing packets [3, 7]: Tag 3, then 7, then the position wraps and
                ' Tag is 3 again.
                If .IsRecEndFlag Then
                    Dim result As List(Of Integer) = cc.CheckRequireList
                    If result IsNot Nothing Then
                        If result.Count > 0 Then
                            If .ResendPosition >= result.Count Then
                                .ResendPosition = 0
                            End If
                            cc.Tag = result(.ResendPosition)
                            .RetryCount += 1
                            ' RetryCount is counted per photo across both check methods; the call
                            ' that brings it to 5 stops requesting and raises completion even
                            ' though packets are still missing.
                            If .RetryCount < 5 Then
                                RaiseEvent NeedResendEvent(Now, cc)
                                .ResendPosition += 1
                            Else
                                RaiseEvent RecEntirePhotoData(Now, cc)
                                cameraList.Remove(key)
                                .IsRaised = True
                                .ResendPosition = 0
                                .Dispose()
                            End If
                        Else
                            RaiseEvent RecEntirePhotoData(Now, cc)
                            cameraList.Remove(key)
                            .IsRaised = True
                            .ResendPosition = 0
                            .Dispose()
                        End If
                    End If
                Else
                    ' Without the end marker, the seconds since the last packet decide: up to 20
                    ' nothing happens, 21 to 30 raise completion once guarded by IsRaised, 31 to
                    ' 40 raise RecDataError and queue the entry for removal. Past 40 no case
                    ' matches, so the sweep interval must be short enough to land inside that
                    ' window.
                    Dim timespan As Int32 = DateDiff(DateInterval.Second, .LastRecTime, Now)
                    Select Case timespan
                        Case 21 To 30
                            If Not .IsRaised Then
                                RaiseEvent RecEntirePhotoData(Now, cc)
                                My.Application.Log.WriteEntry("raise RecEntirePhotoData" & Now())
                                .IsRaised = True
                                .ResendPosition = 0
                            End If
                        Case 31 To 40
                            .IsRaised = False
                            .ResendPosition = 0
                            RaiseEvent RecDataError(Now, cc)
                            ' The caller removes and disposes queued entries after its loop.
                            cl.Add(cc)
                            My.Application.Log.WriteEntry("error remove" & .Terminalid & Now())
                    End Select
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "photo_timerCheck_Elapsed2")
        End Try
    End Sub
    ''' <summary>
    ''' 定时查询实时照片数据接收情况
    ''' </summary>
    ''' <param name="cc">数据缓存对象</param>
    ''' <remarks></remarks>
    Sub CheckIsEntirePhotoNow(ByVal cc As ClassCamera)
        Try
            If cc Is Nothing Then Exit Sub
            With cc
                Dim key As KeyValuePair(Of String, Int32) = New KeyValuePair(Of String, Integer)(cc.Terminalid, cc.CameraNo)
                ' Same handling as CheckIsEntirePhoto when the end marker has been received,
                ' sharing the same RetryCount and ResendPosition.
                If .IsRecEndFlag Then
                    Dim result As List(Of Integer) = cc.CheckRequireList
                    If result IsNot Nothing Then
                        If result.Count > 0 Then
                            If .ResendPosition >= result.Count Then
                                .ResendPosition = 0
                            End If
                            cc.Tag = result(.ResendPosition)
                            .RetryCount += 1
                            If .RetryCount < 5 Then
                                RaiseEvent NeedResendEvent(Now, cc)
                                .ResendPosition += 1
                            Else
                                RaiseEvent RecEntirePhotoData(Now, cc)
                                cameraList.Remove(key)
                                .IsRaised = True
                                .ResendPosition = 0
                                .Dispose()
                            End If
                        Else
                            RaiseEvent RecEntirePhotoData(Now, cc)
                            cameraList.Remove(key)
                            .IsRaised = True
                            .ResendPosition = 0
                            .Dispose()
                        End If
                    End If
                Else
                    ' Without the end marker, the packet after the highest one received is
                    ' requested, for example Tag 7 when GetMaxPhotoNum returns 6. This stops once
                    ' RetryCount reaches 5, and those retries also reduce the resends left to the
                    ' branch above.
                    If .RetryCount < 5 Then
                        Dim maxPhotoNum As Integer = cc.GetMaxPhotoNum
                        cc.Tag = maxPhotoNum + 1
                        RaiseEvent NeedResendEvent(Now, cc)
                        .RetryCount += 1
                    End If
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "photo_timerCheck_Elapsed1")
        End Try
    End Sub
End Class
