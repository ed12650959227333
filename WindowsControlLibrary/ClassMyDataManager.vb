Option Explicit On
Imports System.Threading

Public Class ClassMyDataManager
    ''' <summary>
    ''' 单帧数据到达事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="data"></param>
    ''' <param name="srcTcp"></param>
    ''' <remarks></remarks>
    Private Event RecEntireData(ByVal sender As Object, ByVal data() As Byte, ByVal srcTcp As Object)
    ''' <summary>
    ''' 剩余的数据事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Event RecRemainData(ByVal sender As Object, ByVal data() As Byte)
    ''' <summary>
    ''' Byte 59 is the ';' character, the same value as &amp;H3B in the escape routines;
    ''' GetEndFlagPosition uses it to find where each frame ends.
    ''' </summary>
    Private endFlag As Byte = 59
    ''' <summary>
    ''' Keyed by socketHandle, this holds the bytes after a socket's last end flag, which wait to be
    ''' joined with the next batch from that socket; the Synchronized wrapper locks around each
    ''' single Hashtable call.
    ''' </summary>
    Private remainHash As Hashtable = System.Collections.Hashtable.Synchronized(New Hashtable())

    ''' <summary>
    ''' 批量收到数据
    ''' </summary>
    ''' <param name="data">批量收到数据</param>
    ''' <param name="srcTcp">来源tcp</param>
    ''' <remarks></remarks>
    Public Sub BatchRecData(ByVal data() As Byte, ByVal srcTcp As TITCP, ByVal enableThread As Boolean)
        ' Entry point for received bytes: any bytes kept for this socket are put in front of the
        ' new chunk, the kept entry is emptied, and the joined array goes to BatchData for
        ' splitting.
        Try
            If data Is Nothing Then
                Return
            End If
            ' A Hashtable returns Nothing for a missing key, so a socket seen for the first time
            ' skips the join.
            Dim remainData() As Byte = remainHash.Item(srcTcp.socketHandle)
            If Not remainData Is Nothing Then
                If remainData.Length > 0 Then
                    ' Example: 3 kept bytes plus a 5-byte chunk give an 8-byte newData, with the
                    ' kept bytes first.
                    Dim newData(remainData.Length + data.Length - 1) As Byte
                    Array.Copy(remainData, 0, newData, 0, remainData.Length)
                    Array.Copy(data, 0, newData, remainData.Length, data.Length)
                    data = newData
                    ' The entry is set to an empty array rather than removed, so the key stays and
                    ' BatchData later overwrites it instead of calling Add.
                    Array.Resize(remainData, 0)
                    remainHash.Item(srcTcp.socketHandle) = remainData
                End If
            End If
            BatchData(data, srcTcp, enableThread)
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the caller never sees a failure here.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecDataInvoke")
        End Try
    End Sub

    ''' <summary>
    ''' BatchData subscribes this handler to srcTcp.clientDispose; it drops the bytes kept for a
    ''' socket once that client is disposed.
    ''' </summary>
    Private Sub ClientDispose(ByVal sender As Object, ByVal socketHandle As Integer)
        Try
            Me.remainHash.Remove(socketHandle)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClientDispose_myData")
        End Try
    End Sub
    ''' <summary>
    ''' 拆分帧数据
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="srcTcp"></param>
    ''' <remarks></remarks>
    Private Sub BatchData(ByVal data() As Byte, ByVal srcTcp As TITCP, ByVal enableThread As Boolean)
        ' Splits recursively: everything up to and including the first end flag is raised as one
        ' frame through RecEntireData, the rest goes through this method again, and a tail with no
        ' end flag becomes the socket's kept bytes.
        Try
            Dim p As Integer = GetEndFlagPosition(data)
            If p <> -1 Then
                ' tData(p) has p+1 elements, so the frame keeps its trailing end flag; for data
                ' [a,b,;,c], p=2 gives frame [a,b,;] and remainder [c].
                Dim tData(p) As Byte
                Array.Copy(data, 0, tData, 0, tData.Length)
                ' The Boolean enableThread travels as the event sender, and the handler casts it
                ' back.
                RaiseEvent RecEntireData(enableThread, tData, srcTcp)
                ' When the flag is the last byte, nothing remains and the recursion stops.
                If p <> data.Length - 1 Then
                    ' An upper bound of data.Length-p-2 gives data.Length-p-1 elements, which is
                    ' exactly the bytes after the flag.
                    Dim nData(data.Length - 1 - p - 1) As Byte
                    Array.Copy(data, p + 1, nData, 0, nData.Length)
                    BatchData(nData, srcTcp, enableThread)
                End If
            Else
                ' No end flag is present: the whole array replaces whatever was kept, because
                ' BatchRecData already merged the old bytes in front.
                Dim remainData() As Byte = remainHash.Item(srcTcp.socketHandle)
                If remainData Is Nothing Then
                    ' On the first store for this socket, the manager also subscribes to its
                    ' clientDispose so that the entry is removed when the client goes away.
                    remainHash.Add(srcTcp.socketHandle, data)
                    ' Removing before adding leaves at most one subscription of this handler on
                    ' the connection.
                    RemoveHandler srcTcp.clientDispose, AddressOf ClientDispose
                    AddHandler srcTcp.clientDispose, AddressOf ClientDispose
                Else
                    ' An existing key, including one emptied by BatchRecData, is overwritten
                    ' without subscribing again.
                    remainHash.Item(srcTcp.socketHandle) = data
                End If
                RaiseEvent RecRemainData(data, data)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchData")
        End Try
    End Sub

    ''' <summary>
    ''' 得到结束标识位置
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetEndFlagPosition(ByVal data() As Byte) As Integer
        ' A linear scan returns the index of the first end-flag byte, or -1 when there is none; an
        ' empty array gives -1, and a null array throws inside the Try, is logged, and also gives
        ' -1.
        Try
            Dim i As Integer = 0
            While i < data.Length
                If data(i) = Me.endFlag Then
                    Return i
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEndFlagPosition")
        End Try
        Return -1
    End Function

#Region "带有心跳数据事件"
    ''' <summary>
    ''' 带有心跳信息的数据到达事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="cmdstr">命令名称</param> 
    ''' <remarks></remarks>
    Event RecHeart(ByVal sender As Object, ByVal cmdstr As String, ByVal srcTcp As Object)
    ''' <summary>
    ''' 带有照片信息的数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="cr">照片实体类</param> 
    ''' <remarks></remarks>
    Event RecPhotoData(ByVal sender As Object, ByVal cr As ClassPhotoReturn, ByVal oriData() As Byte, ByVal srcTcp As Object)
    ''' <summary>
    ''' led命令处理事件
    ''' </summary>
    ''' <param name="sender"></param> 
    ''' <param name="transInfo">命令实体</param> 
    ''' <remarks></remarks>
    Event RecLedData(ByVal sender As Object, ByVal transInfo As StruLedTransInfo, ByVal srcTcp As Object)
    ''' <summary>
    ''' 常规命令处理事件
    ''' </summary>
    ''' <param name="sender"></param> 
    ''' <param name="myRecStr">命令实体字符串</param> 
    ''' <remarks></remarks>
    Public Event RecNormalCmd(ByVal sender As Object, ByVal myRecStr As String, ByVal srcTcp As Object)
    ''' <summary>
    ''' These keys are compared with the first six bytes of each frame after lowercasing, in
    ''' BatchRecDataThread.
    ''' </summary>
    Public Const tkepho As String = "tkepho"
    Public Const cmdhrt As String = "cmdhrt"
    Public Const ledcmd As String = "ledcmd"
    ''' <summary>
    ''' The sender is the enableThread flag: True queues the frame to the thread pool, and False
    ''' processes it on the caller's thread; the values are packed into one array because a
    ''' WaitCallback takes a single object.
    ''' </summary>
    Private Sub ClassMyDataManager_RecEntireData(ByVal sender As Object, ByVal data() As Byte, ByVal srcTcp As Object) Handles Me.RecEntireData
        Dim enableThread As Boolean = sender
        Dim pObj = New Object() {sender, data, srcTcp}
        If enableThread Then
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf Me.BatchRecDataThread), pObj)
        Else
            Me.BatchRecDataThread(pObj)
        End If
    End Sub

    ''' <summary>
    ''' Frames are dispatched by their first six bytes, decoded with the system default encoding and
    ''' lowercased, so the keys match in any case; frames shorter than six bytes are dropped.
    ''' </summary>
    Public Sub BatchRecDataThread(ByVal o As Object)
        Try
            ' Element order matches the pObj array built in ClassMyDataManager_RecEntireData:
            ' flag, frame, connection.
            Dim enableThread As Boolean = o(0)
            Dim receiveData() As Byte = o(1)
            Dim srcTcp As TITCP = o(2)
            If receiveData.Length < 6 Then
                Return
            End If
            Dim strExp(5) As Byte
            Array.Copy(receiveData, 0, strExp, 0, 6)
            Dim strKey As String = System.Text.Encoding.Default.GetString(strExp).ToLower
            Select Case strKey
                Case Me.cmdhrt '心跳包有字符串
                    ' The whole frame, including its trailing end flag, becomes the heartbeat
                    ' string.
                    Dim myRecStr As String = System.Text.Encoding.Default.GetString(receiveData)
                    RaiseEvent RecHeart(enableThread, myRecStr, srcTcp)
                Case Me.tkepho '图片数据
                    ' The payload skips the six key bytes plus one more byte and drops the final
                    ' end-flag byte; a 20-byte frame gives a 12-byte payload taken from indexes 7
                    ' to 18.
                    Dim removeLength As Integer = 7
                    Array.Resize(strExp, receiveData.Length - removeLength - 1)
                    Array.Copy(receiveData, removeLength, strExp, 0, strExp.Length)
                    ' Each FF D8 pair is turned back into 3B before the photo is decoded.
                    strExp = Me.GetUnEscapPF(strExp)
                    If strExp Is Nothing Then
                        Return
                    End If
                    Dim cr As New ClassPhotoReturn
                    ' The event fires only when ClassPhotoReturn decodes the payload, and the raw
                    ' frame is passed along as well.
                    If cr.GetUnCodePhotoClass(strExp) Then
                        RaiseEvent RecPhotoData(enableThread, cr, receiveData, srcTcp)
                    End If
                Case Me.ledcmd
                    ' The payload is sliced the same way as for photos.
                    Dim index As Integer = 7
                    Array.Resize(strExp, receiveData.Length - index - 1)
                    Array.Copy(receiveData, index, strExp, 0, strExp.Length)
                    strExp = Me.GetUnEscapPF(strExp)
                    ' The unescaped layout is a 4-byte vsn, a length byte, tid, command, subCmd, a
                    ' length byte, cmdName, a 4-byte cmdSn, then the data; with a 3-byte tid and a
                    ' 2-byte name, data starts at index 17.
                    index = 0
                    Dim vsn As Integer = ModulePacket.GetInt32FromByteArray(strExp, index)
                    index += 4
                    Dim tidLength As Byte = strExp(index)
                    index += 1
                    Dim tid As String = ModulePacket.GetStringFromByteArray(strExp, tidLength, index)
                    index += tidLength
                    Dim command As Byte = strExp(index)
                    index += 1
                    Dim subCmd As Byte = strExp(index)
                    index += 1
                    Dim cmdNameLength As Byte = strExp(index)
                    index += 1
                    Dim cmdName As String = ModulePacket.GetStringFromByteArray(strExp, cmdNameLength, index)
                    index += cmdNameLength
                    Dim cmdSn As Integer = ModulePacket.GetInt32FromByteArray(strExp, index)
                    index += 4
                    ' Data holds everything after cmdSn; when index equals the length, the bound
                    ' of -1 yields an empty array.
                    Dim data(strExp.Length - index - 1) As Byte
                    Array.Copy(strExp, index, data, 0, data.Length)

                    Dim transInfo As StruLedTransInfo
                    transInfo.data = data
                    transInfo.itcp = srcTcp
                    transInfo.tid = tid
                    transInfo.vsn = vsn
                    transInfo.command = command
                    transInfo.subCmd = subCmd
                    transInfo.cmdName = cmdName
                    transInfo.cmdSn = cmdSn
                    ' Unlike the other events, the sender here is the unescaped payload rather
                    ' than the enableThread flag.
                    RaiseEvent RecLedData(strExp, transInfo, srcTcp)
                Case Else '多条指令进行分析
                    ' For any other key, the frame text is split on ';', and empty pieces are
                    ' skipped, including the one after the trailing end flag, so each command
                    ' raises RecNormalCmd on its own.
                    Dim ts = System.Text.Encoding.Default.GetString(receiveData)
                    Dim strArr() As String = ts.Split(";")
                    For Each myRecStr As String In strArr
                        myRecStr = myRecStr.Replace(";", "")
                        If myRecStr.Length > 0 Then
                            RaiseEvent RecNormalCmd(enableThread, myRecStr, srcTcp)
                        End If
                    Next
            End Select

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMyDataManager_RecEntireData")
        End Try
    End Sub

    ''' <summary>
    ''' This builds the field sequence that the ledcmd branch parses and then escapes it; the key
    ''' prefix and the end flag are not added here, and tid and cmdName byte lengths are stored in
    ''' one byte each, so they must stay at or below 255.
    ''' </summary>
    Public Function GetEsapForLed(ByVal transInfo As StruLedTransInfo) As Array
        Dim tid() As Byte = ModulePacket.ConvertStringToArray(transInfo.tid)
        Dim cmdName() As Byte = ModulePacket.ConvertStringToArray(transInfo.cmdName)
        Dim data(5 + tid.Length + 1 + 1 + 1 + cmdName.Length + 4 + transInfo.data.Length - 1) As Byte
        Dim temp() As Byte = ModulePacket.ConvertInt32ToArray(transInfo.vsn)
        Dim tIndex As Integer = 0
        Array.Copy(temp, 0, data, tIndex, temp.Length)
        tIndex += temp.Length
        data(tIndex) = tid.Length
        tIndex += 1
        Array.Copy(tid, 0, data, tIndex, tid.Length)
        tIndex += tid.Length
        data(tIndex) = transInfo.command
        tIndex += 1
        data(tIndex) = transInfo.subCmd
        tIndex += 1
        data(tIndex) = cmdName.Length
        tIndex += 1
        Array.Copy(cmdName, 0, data, tIndex, cmdName.Length)
        tIndex += cmdName.Length
        temp = ModulePacket.ConvertInt32ToArray(transInfo.cmdSn)
        Array.Copy(temp, 0, data, tIndex, temp.Length)
        tIndex += temp.Length

        Array.Copy(transInfo.data, 0, data, tIndex, transInfo.data.Length)
        tIndex += 1

        Return Me.GetEscap(data)
    End Function

    ''' <summary>
    ''' Escap may replace the array with a longer one, so callers must use the returned array rather
    ''' than b.
    ''' </summary>
    Public Function GetEscap(ByVal b() As Byte) As Array
        Me.Escap(b, 0)
        Return b
    End Function

    ''' <summary>
    ''' Each 3B byte is replaced by the pair FF D8, and the array grows by one per replacement; the
    ''' scan resumes after the pair, so [01,3B,02] becomes [01,FF,D8,02].
    ''' </summary>
    Private Sub Escap(ByRef b() As Byte, ByVal startPos As Integer)
        Try
            Dim p As Integer = Me.IsContainsFlag(b, startPos)
            If p = -1 Then
                Return
            End If
            Dim newB(b.Length) As Byte
            Array.Copy(b, 0, newB, 0, p)
            newB(p) = &HFF
            newB(p + 1) = &HD8
            ' The bytes after p are shifted right by one to make room for D8.
            Array.Copy(b, p + 1, newB, p + 2, newB.Length - p - 2)
            b = newB
            Me.Escap(b, p + 2)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Escap")
        End Try
    End Sub

    ''' <summary>
    ''' This reverses GetEscap, and the returned array may be shorter than the input.
    ''' </summary>
    Private Function GetUnEscapPF(ByVal b() As Byte) As Array
        Me.UnEscap(b, 0)
        Return b
    End Function

    ''' <summary>
    ''' Each FF D8 pair collapses to a single 3B, the array shrinks by one per pair, and the scan
    ''' resumes at p+1; [01,FF,D8,02] becomes [01,3B,02].
    ''' </summary>
    Private Sub UnEscap(ByRef b() As Byte, ByVal startPos As Integer)
        Try
            Dim p As Integer = Me.IsContainsFlagUnEscape(b, startPos)
            If p = -1 Then
                Return
            End If
            Dim newB(b.Length - 2) As Byte
            Array.Copy(b, 0, newB, 0, p)
            newB(p) = &H3B
            Array.Copy(b, p + 2, newB, p + 1, newB.Length - p - 1)
            b = newB
            Me.UnEscap(b, p + 1)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnEscap")
        End Try
    End Sub
    Private Function IsContainsFlagUnEscape(ByVal b() As Byte, ByVal startPos As Integer) As Integer
        Try
            ' The loop stops one byte short of the end so that b(i+1) stays in range; because And
            ' does not short-circuit, both bytes are always compared.
            For i As Integer = startPos To b.Length - 1 - 1
                If b(i) = &HFF And b(i + 1) = &HD8 Then
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlagPro")
        End Try
        Return -1
    End Function

    Private Function IsContainsFlag(ByVal b() As Byte, ByVal startPos As Integer) As Integer
        Try
            ' The scan runs from startPos to the end and returns -1 when startPos is past the last
            ' index.
            For i As Integer = startPos To b.Length - 1
                If b(i) = &H3B Then
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsFlag")
        End Try
        Return -1
    End Function


#End Region


End Class
