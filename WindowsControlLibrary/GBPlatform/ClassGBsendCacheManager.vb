' Groups pending packet caches by SIM card string, with one ClassGBSendCache per SIM, and can
' write that table to a .data file in the application folder and read it back. add creates a SIM's
' cache on first use and forwards the packet to it. GetBySimCardSerialNo, Remove and GetHeadCache
' look up the SIM and delegate to its cache, and GetHeadCache also discards packets older than ten
' minutes. ReadMemFile replaces the whole table, so anything added before it is dropped, while
' SaveMemFile writes the current table out.
Imports System.IO

Namespace GBPlatform
<Serializable()> _
Public Class ClassGBsendCacheManager
    ''' <summary>
    ''' The key is the SIM card string and the value is its ClassGBSendCache; GetCmdsList also
    ''' prints String and Byte() values.
    ''' </summary>
    Private gbSendCache As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private memFile As String = My.Application.Info.DirectoryPath & "\cmdmem.data"

    Public Sub New(Optional ByVal memName As String = "cmdmem")
        ' The file is memName plus .data in the application directory, for example New("gb2") uses
        ' ...\gb2.data; the default gives the same cmdmem.data path as the field initializer.
        memFile = My.Application.Info.DirectoryPath & "\" & memName & ".data"
    End Sub

    Public Function GetCount() As String
        Dim num As String = String.Empty


        Dim Iterator As IEnumerator = gbSendCache.GetEnumerator
        While Iterator.MoveNext
            If (Iterator.Current Is Nothing) = False Then
                Dim de As DictionaryEntry = CType(Iterator.Current, DictionaryEntry)
                Dim cacheObj As ClassGBSendCache = CType(de.Value, ClassGBSendCache)
                Dim sim As String = CType(de.Key, String)
                ' Builds one "sim:X,count:N;" chunk per SIM, so SIMs A and B holding 2 and 0
                ' packets give "sim:A,count:2;sim:B,count:0;".
                num = num & String.Format("sim:{0},count:{1};", sim, cacheObj.GetCount)
            End If

        End While
        Return num
    End Function

    Public Overrides Function ToString() As String
        Return GetCmdsList()
    End Function

    Public Function GetCmdsCount() As Integer
        ' Counts SIM entries, not packets; a SIM stays in the table after its last packet is
        ' removed, so it is still counted.
        Return gbSendCache.Count
    End Function

#Region "实现保存数据重启加载数据"
    ''' <summary>
    ''' 从文件里读取缓存数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReadMemFile()
        Dim h As Hashtable = ReadMemFile2Hashtable(memFile)
        If h Is Nothing Then
            My.Application.Log.WriteEntry("读取文件缓存失败")
            Exit Sub
        End If

        ' On success the loaded table replaces the current one outright; when the read returns
        ' Nothing the current table is kept and only a log line is written.
        gbSendCache = h
    End Sub

    ''' <summary>
    ''' 保存数据到文件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveMemFile()
        ' The whole table is handed to the helper with the tag "sendCmdCache" and FileMode.Create;
        ' a False result is only logged.
        Dim b As Boolean = SaveMemFileFromHashtable(memFile, gbSendCache, "sendCmdCache", FileMode.Create)
        If b = False Then
            My.Application.Log.WriteEntry("保存内存文件失败")
            Exit Sub
        End If

    End Sub

#End Region


    ''' <summary>
    ''' 得到命令列表，用于排查原因
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCmdsList() As String
        Try
            Dim obj As IEnumerator = gbSendCache.GetEnumerator
            Dim st As New System.Text.StringBuilder
            While obj.MoveNext
                Dim de As DictionaryEntry = obj.Current
                ' Values are matched by exact type so each kind prints its own way: a cache
                ' through its ToString, a String as is, bytes as hyphen-separated hex from
                ' BitConverter, and anything else with its type name appended.
                If de.Value.GetType Is GetType(ClassGBSendCache) Then
                    Dim gbsendCache As ClassGBSendCache = CType(de.Value, ClassGBSendCache)
                    st.Append(String.Format("cmd:{0},cmdStr:{1};", de.Key, gbsendCache.ToString))
                ElseIf de.Value.GetType Is GetType(System.String) Then
                    st.Append(String.Format("cmd:{0},cmdStr:{1};", de.Key, de.Value))
                ElseIf de.Value.GetType Is GetType(Byte()) Then
                    st.Append(String.Format("cmd:{0},cmdStr:{1};", de.Key, BitConverter.ToString(CType(de.Value, Byte()))))
                Else
                    st.Append(String.Format("cmd:{0},cmdStr:{1},type:{2};", de.Key, de.Value.ToString, de.Value.GetType.ToString))
                End If
            End While
            Return st.ToString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdsList")
            ' Any failure while listing returns Nothing rather than a partial string.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' 增加一个需要应答数据包
    ''' </summary>
    ''' <param name="simCard">应答号码</param>
    ''' <param name="sendBytes">需要缓存的命令</param>
    ''' <param name="serialNo">流水号</param>
    ''' <param name="msgId">消息ID</param>
    ''' <remarks></remarks>
    Public Sub add(ByVal simCard As String, ByVal sendBytes As Byte(), ByVal serialNo As UInt16, ByVal msgId As UInt32)
        Try
            With gbSendCache
                ' The first packet for a SIM creates its cache; later packets for the same SIM
                ' reuse it.
                If .ContainsKey(simCard) Then
                    Dim obj As ClassGBSendCache = CType(gbSendCache(simCard), ClassGBSendCache)
                    obj.Add(sendBytes, serialNo, msgId)
                Else
                    Dim obj As New ClassGBSendCache
                    obj.Add(sendBytes, serialNo, msgId)
                    .Add(simCard, obj)
                End If
                ' This line is logged even when the SIM's cache ignored the packet because its
                ' serial number was already present.
                My.Application.Log.WriteEntry(String.Format("sendCmd need ack ---simCard:{0}, serialNo:{1}, msgId:{2},msgName:{3}", simCard, serialNo, msgId, System.Enum.GetName(GetType(EnumGBMsgDefine), msgId)))
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBsendCacheManager_add")
        End Try
    End Sub

    ''' <summary>
    ''' 得到一个需要应答的包
    ''' </summary>
    ''' <param name="simCard">应答对象</param>
    ''' <param name="serialNo">流水号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBySimCardSerialNo(ByVal simCard As String, ByVal serialNo As UInt16) As ClassGBSendCacheBase
        Try
            If gbSendCache.ContainsKey(simCard) Then
                Dim obj As ClassGBSendCache = CType(gbSendCache(simCard), ClassGBSendCache)
                ' Nothing is returned when the SIM is unknown or when its cache lacks the serial
                ' number.
                Return obj.GetBySerialNo(serialNo)
            End If
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBsendCacheManager_GetBySimCardSerialNo")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 删除一个已应答的包
    ''' </summary>
    ''' <param name="simCard">应答对象</param>
    ''' <param name="serialNo">流水号</param>
    ''' <returns>是否成功删除</returns>
    ''' <remarks></remarks>
    Public Function Remove(ByVal simCard As String, ByVal serialNo As UInt16) As Boolean
        Try
            If Me.gbSendCache.ContainsKey(simCard) Then
                Dim obj As ClassGBSendCache = Me.gbSendCache(simCard)
                ' The SIM's cache does the removal and the logging; the SIM's entry here is kept
                ' even when its cache becomes empty.
                Return obj.Remove(serialNo, simCard)
            Else
                Return False
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBsendCacheManager_remove")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 得到头部数据
    ''' </summary>
    ''' <param name="simCard">需要检查的知识库</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHeadCache(ByVal simCard As String) As ClassGBSendCacheBase
        Try

            If Me.gbSendCache.ContainsKey(simCard) Then
                Dim obj As ClassGBSendCache = CType(Me.gbSendCache(simCard), ClassGBSendCache)
                If obj Is Nothing = False Then
                    Dim h As ClassGBSendCacheBase = obj.GetHeadCache
                    If h Is Nothing = False Then
                        ' A head packet that DateDiff finds older than ten minutes is removed and
                        ' the search repeats. Expired packets are therefore dropped oldest first
                        ' until a newer one is found or the cache is empty, and each round scans
                        ' the whole cache.
                        If DateDiff(DateInterval.Minute, h.SendTime, Now) > 10 Then
                            obj.Remove(h.SerialNo, simCard)
                            Return GetHeadCache(simCard)
                        End If
                        Return h
                    End If
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBsendCacheManager_GetHeadCache")
        End Try
        ' Reached when the SIM's cache is Nothing or empty, or after an exception.
        Return Nothing
    End Function

    ''' <summary>
    ''' 返回指定Sim卡的缓存数量
    ''' </summary>
    ''' <param name="simCard"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCacheCount(ByVal simCard As String) As Integer
        Try
            If Me.gbSendCache.ContainsKey(simCard) Then
                Dim obj As ClassGBSendCache = CType(Me.gbSendCache(simCard), ClassGBSendCache)
                If obj Is Nothing = False Then
                    ' GetCount returns a String, which is converted back to Integer here.
                    Return obj.GetCount
                End If
            Else
                Return 0
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCacheCount")
        End Try
        Return 0
    End Function

End Class

End Namespace
