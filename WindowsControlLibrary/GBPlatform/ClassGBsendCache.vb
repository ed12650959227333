' Holds the packets sent under one key, indexed by their 16-bit serial number, until Remove is
' called for that number. Each entry keeps the packet's bytes, message ID and send time. Add
' records a packet once per serial number. GetBySerialNo and Remove find or drop an entry by that
' number, and GetHeadCache picks the entry sent earliest. The table is wrapped by
' Hashtable.Synchronized, so single reads and writes are serialized.
Namespace GBPlatform
''' <summary>
''' 发送缓存信息....key为流水号，sendCacheBase
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ClassGBSendCache
    ''' <summary>
    ''' 发送缓存信息....key为流水号，sendCacheBa
    ''' </summary>
    ''' <remarks>应答流水号，缓存内容</remarks>
    Private sendCache As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Returns the number of cached packets; the Integer count is converted to String on return.
    ''' </summary>
    Public Function GetCount() As String
        Return sendCache.Count
    End Function
    Public Overrides Function ToString() As String
        Dim b As New System.Text.StringBuilder
        ' Entries are joined with no separator, in the Hashtable's own key order rather than
        ' sending order.
        For Each cache As ClassGBSendCacheBase In Me.sendCache.Values
            b.Append(cache.ToString)
        Next
        Return b.ToString
    End Function
    ''' <summary>
    ''' 得到最老的一个包
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetHeadCache() As ClassGBSendCacheBase
        Try
            ' Returns the value with the earliest SendTime. Hashtable keeps no insertion or
            ' SendTime order, so every value is scanned.
            If sendCache.Count > 0 Then
                Dim oldest As ClassGBSendCacheBase = Nothing
                For Each cache As ClassGBSendCacheBase In Me.sendCache.Values
                    ' The strict less-than keeps the first entry seen when two entries share a
                    ' SendTime.
                    If oldest Is Nothing OrElse cache.SendTime < oldest.SendTime Then
                        oldest = cache
                    End If
                Next
                Return oldest
            End If
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBSendCache_GetHeadCache")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 增加一个需要应答数据包
    ''' </summary>
    ''' <param name="sendBytes">需要缓存的命令</param>
    ''' <param name="serialNo">流水号</param>
    ''' <param name="msgId">消息ID</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal sendBytes As Byte(), ByVal serialNo As UInt16, ByVal msgId As UInt32)
        Try
            With sendCache
                ' A serial number that is already present is ignored: the first packet, its bytes
                ' and its send time stay, and no error is raised.
                If .ContainsKey(serialNo) = False Then
                    Dim obj As New ClassGBSendCacheBase()
                    obj.MsgID = msgId
                    obj.SendBytes = sendBytes
                    ' SendTime is the local time of caching; GetHeadCache and the manager's
                    ' ten-minute age check both read it.
                    obj.SendTime = Now
                    obj.SerialNo = serialNo
                    .Add(serialNo, obj)
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBSendCache_Add")
        End Try
    End Sub

    ''' <summary>
    ''' 得到一个需要应答的包
    ''' </summary>
    ''' <param name="serialNo">流水号</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBySerialNo(ByVal serialNo As UInt16) As ClassGBSendCacheBase

        If sendCache.ContainsKey(serialNo) Then
            Return CType(sendCache(serialNo), ClassGBSendCacheBase)
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' 删除一个已应答的包
    ''' </summary>
    ''' <param name="serialNo">流水号</param>
    ''' <returns>是否成功删除</returns>
    ''' <remarks></remarks>
    Public Function Remove(ByVal serialNo As UInt16, ByVal simCard As String) As Boolean
        If sendCache.ContainsKey(serialNo) Then
            ' The entry is fetched first only to log its message ID and enum name; Enum.GetName
            ' gives Nothing for an ID not defined in EnumGBMsgDefine.
            Dim obj As ClassGBSendCacheBase = GetBySerialNo(serialNo)
            If obj Is Nothing = False Then
                My.Application.Log.WriteEntry(String.Format("remove need ack ---simCard:{0}, serialNo:{1}, msgId:{2},msgName:{3}", simCard, serialNo, obj.MsgID, System.Enum.GetName(GetType(EnumGBMsgDefine), obj.MsgID)))
            End If
            sendCache.Remove(serialNo)

            ' True only when the serial number was present; a missing one returns False and writes
            ' no log entry.
            Return True
        Else
            Return False
        End If
    End Function

End Class
End Namespace
