' Keeps a resend cache of outgoing voice command packets, with one entry per tid and command pair,
' and retries each packet until it is removed or grows too old. Add stores a packet and starts a
' two-second timer. On each tick the handler resends every entry whose connection is open and
' drops entries older than six seconds. Remove takes an entry out by the same pair and stops the
' timer once the table is empty. The table is a synchronized Hashtable, and the timer handler and
' ToString lock its SyncRoot while walking it because System.Timers.Timer raises Elapsed on a
' thread-pool thread.
Imports System.Threading
Imports System.Net.Sockets
Imports System.Linq.Expressions
Imports System.Text
Imports System.Timers

Namespace Voice
<Serializable()> Public Class ClassTaxiVoiceSendCache
    ''' <summary>
    ''' Keyed by a KeyValuePair of tid and the command narrowed to Byte; Add, Remove and the expiry
    ''' pass all build the key the same way, so their lookups match.
    ''' </summary>
    Private sendCache As Hashtable
    Private isWriteLog As Boolean

    ''' <summary>
    ''' Returns the entry count, implicitly converted to a string.
    ''' </summary>
    Public Function GetCount() As String
        Return sendCache.Count
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        SyncLock sendCache.SyncRoot
            For Each s As ClassTaxiVoiceSendCacheBase In sendCache.Values
                sb.Append(s.ToString)
            Next
        End SyncLock
        Return sb.ToString
    End Function

    ''' <summary>
    ''' 得到最早进入队列中的数据
    ''' </summary>
    Public Function GetHeadCache() As ClassTaxiVoiceSendCacheBase
        Try
            If sendCache.Count > 0 Then
                Dim head As ClassTaxiVoiceSendCacheBase = Nothing
                For Each s As ClassTaxiVoiceSendCacheBase In sendCache.Values
                    ' Linear scan for the smallest SendTime; when times are equal, the first entry
                    ' met in Hashtable order wins, and that order is not insertion order.
                    If head Is Nothing OrElse s.SendTime < head.SendTime Then
                        head = s
                    End If
                Next
                Return head
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceSendCache_GetHeadCache")
        End Try
        Return Nothing
    End Function

    Public Sub Add(ByVal sendBytes() As Byte, ByVal cmd As EnumVoiceCmd, ByVal tid As String, ByVal itcp As TITCP)
        Try
            With sendCache
                ' The key compares by value, so a second Add for the same tid and command is
                ' ignored and keeps the original bytes and SendTime, which means its retry window
                ' is not extended.
                Dim k As New KeyValuePair(Of String, Byte)(tid, cmd)
                If .ContainsKey(k) = False Then
                    Dim cacheBase As New ClassTaxiVoiceSendCacheBase
                    cacheBase.MsgID = cmd
                    cacheBase.SendBytes = sendBytes
                    cacheBase.SendTime = Now
                    cacheBase.Tid = tid
                    cacheBase.Itcp = itcp
                    .Add(k, cacheBase)
                End If
            End With
            ' Called on every Add, duplicates included; starting a running timer changes nothing,
            ' so the tick phase follows the first Add after the timer was last stopped.
            checkTimer.Start()
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("添加数据缓存,给{0},msgID:{1},data:{2}", tid, System.Enum.GetName(GetType(EnumVoiceCmd), cmd), BitConverter.ToString(sendBytes)))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceSendCache_Add")
        End Try
    End Sub
    Public Function GetBySerialNo(ByVal key As KeyValuePair(Of String, Byte)) As ClassTaxiVoiceSendCacheBase
        If sendCache.ContainsKey(key) Then
            Return sendCache(key)
        Else
            Return Nothing
        End If
    End Function

    Public Function Remove(ByVal cmd As EnumVoiceCmd, ByVal simCard As String) As Boolean
        Dim key As New KeyValuePair(Of String, Byte)(simCard, cmd)
        If sendCache.ContainsKey(key) Then
            Dim cache As ClassTaxiVoiceSendCacheBase = GetBySerialNo(key)
            sendCache.Remove(key)

            ' Only this path stops the timer; entries dropped by the expiry pass leave it running.
            If sendCache.Count = 0 Then
                checkTimer.Stop()
                If isWriteLog Then
                    My.Application.Log.WriteEntry("停止循环检查")
                End If
                Return True
            Else
                Return True
            End If
        Else
            ' False means no entry exists for this pair, for example because it already expired or
            ' was removed.
            If isWriteLog Then
                My.Application.Log.WriteEntry(String.Format("没有得到流水 ---simCard:{0}, serialNo:{1}, msgId:{2},msgName:{3}", simCard, 0, cmd, [Enum].GetName(GetType(EnumVoiceCmd), cmd)))
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' 构造函数
    ''' </summary>
    ''' <param name="isWrite">是否记录日志</param>
    Public Sub New(ByVal isWrite As Boolean)
        ' The synchronized wrapper serializes single Add, Remove and ContainsKey calls against the
        ' timer thread, but enumeration still needs SyncRoot.
        sendCache = Hashtable.Synchronized(New Hashtable)
        checkTimer = New Timers.Timer
        With checkTimer
            ' Two-second resend period; with the age limit below, an entry is resent about three
            ' times before it is dropped.
            .Interval = 2000
        End With
        isWriteLog = isWrite
    End Sub
    ''' <summary>
    ''' 开启检查线程
    ''' </summary>
    Private WithEvents checkTimer As Timers.Timer
    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            Dim v As Hashtable = Hashtable.Synchronized(New Hashtable)
            ' The wrapper takes this same lock for writes, so holding it blocks Add and Remove on
            ' other threads while the table is walked.
            SyncLock sendCache.SyncRoot
                v = sendCache

                Dim ve As IEnumerator = v.GetEnumerator
                Dim toRemove As New List(Of ClassTaxiVoiceSendCacheBase)
                While ve.MoveNext
                    If ve.Current Is Nothing Then
                        Continue While
                    End If

                    Dim d As DictionaryEntry = ve.Current
                    Dim cache As ClassTaxiVoiceSendCacheBase = d.Value
                    '大于七秒就删除
                    If DateDiff(DateInterval.Second, cache.SendTime, Now) > 6 Then
                        toRemove.Add(cache)
                        If isWriteLog Then
                            My.Application.Log.WriteEntry(String.Format("移去数据缓存,给{0},msgID:{1},data:{2}", cache.Tid, System.Enum.GetName(GetType(EnumVoiceCmd), cache.MsgID), BitConverter.ToString(cache.SendBytes)))
                        End If
                    Else
                        ' Entries with no connection or a closed one stay in the table without
                        ' being resent until they age out.
                        If cache.Itcp IsNot Nothing Then
                            If cache.Itcp.Connected Then
                                cache.Itcp.Send(cache.SendBytes)
                                If isWriteLog Then
                                    My.Application.Log.WriteEntry(String.Format("重发数据给{0},msgID:{1},data:{2}", cache.Tid, System.Enum.GetName(GetType(EnumVoiceCmd), cache.MsgID), BitConverter.ToString(cache.SendBytes)))
                                End If
                            End If
                        End If
                    End If
                End While

                ' Removal waits until after the walk, because changing the Hashtable while its
                ' enumerator is active makes MoveNext throw.
                For Each d As ClassTaxiVoiceSendCacheBase In toRemove
                    sendCache.Remove(New KeyValuePair(Of String, Byte)(d.Tid, d.MsgID))
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGbSendBytes_checkTimer_Elapsed")
        End Try
    End Sub
End Class
End Namespace
