' Holds outgoing command strings for each connection until they are acknowledged, and re-sends
' them on timers. ClassCrcSendString maps each socket handle to a ClassCenterCrcStringManager. Add
' wraps a command in a ClassCrcString, which frames it with a serial number and an XOR checksum.
' Remove drops an acknowledged serial and sends the next queued one, and RemoveDisConnect drops a
' whole handle. Each ClassCrcString starts its own retry timer in GetCrcStr, each manager's send
' timer is started by GetNextCrcStr, and the outer timer clears queues idle for over ten minutes.
' The shared state is in synchronized hashtables, and compound updates lock their SyncRoot.
Imports System.Timers
Imports System.Threading
Public Class ClassCrcSendString
    ''' <summary>
    ''' Started by the constructor; each Elapsed sweeps every manager and clears the queues that
    ''' have been idle too long.
    ''' </summary>
    Dim WithEvents myTimerValue As New System.Timers.Timer
    ''' <summary>
    ''' Keys are Integer socket handles and values are managers. The Synchronized wrapper covers
    ''' single calls, while check-then-add sequences take SyncLock on SyncRoot.
    ''' </summary>
    Private centerCrcList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Milliseconds, as System.Timers.Timer uses. Each manager created later takes this as its
    ''' send-timer interval and as each string's resend interval.
    ''' </summary>
    Private resendTime As Integer = 500

    ''' <summary>
    ''' For two handles holding 3 and 1 entries, this returns something like
    ''' "crcList:2,subCount:key:7,count:3;key:9,count:1;". The key order follows the Hashtable's
    ''' enumeration.
    ''' </summary>
    Public Function GetCount() As String
        Dim subCount As String = GetSubCount()
        If Not subCount Is Nothing Then
            Return String.Format("crcList:{0},subCount:{1}", centerCrcList.Count, subCount)
        Else
            Return String.Format("crcList:{0}", centerCrcList.Count)
        End If
    End Function

    Private Function GetSubCount() As String
        Dim i As IEnumerator
        ' This enumeration takes no SyncLock. If the table changes meanwhile, the enumerator
        ' throws, the catch returns Nothing, and GetCount then reports only the total.
        Try
            i = centerCrcList.GetEnumerator
            Dim s As New Text.StringBuilder
            Do While i.MoveNext
                If Not i.Current Is Nothing Then
                    Dim de As DictionaryEntry = i.Current
                    Dim crcm As ClassCenterCrcStringManager = de.Value
                    If Not crcm Is Nothing Then
                        s.AppendFormat("key:{0},count:{1};", de.Key, crcm.GetCrcCount)
                    End If
                End If
            Loop
            Return s.ToString
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSubCount")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The timer starts before resendTime is assigned, but managers are only created in Add, so
    ''' they always see rst.
    ''' </summary>
    Public Sub New(ByVal interval As Integer, ByVal rst As Integer)
        Try
            With myTimerValue
                .Interval = interval
                .Enabled = True
                .Start()
            End With
            resendTime = rst
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcSendString_New")
        End Try
    End Sub

    Public Sub Add(ByVal cmd As String, ByVal TITCP As TITCP)
        Try
            Dim isNew As Boolean = False
            Dim crcString As ClassCrcString = Nothing
            ' Lookup, creation and Add share one lock, so two threads adding for the same handle
            ' cannot both create a manager.
            SyncLock centerCrcList.SyncRoot
                If Not centerCrcList.ContainsKey(TITCP.socketHandle) Then
                    Dim ccc As New ClassCenterCrcStringManager(resendTime)
                    centerCrcList.Add(TITCP.socketHandle, ccc)
                    isNew = True
                Else
                    ' An existing manager with an empty queue counts as new. Its first command is
                    ' sent at once rather than waiting for an acknowledgement that will never
                    ' come.
                    isNew = (CType(centerCrcList(TITCP.socketHandle), ClassCenterCrcStringManager).GetCrcCount = 0)
                End If
                Dim crcManager As ClassCenterCrcStringManager = centerCrcList(TITCP.socketHandle)
                crcString = crcManager.Add(cmd, TITCP)
            End SyncLock
            ' Only the first command for a handle with no entry, or with an empty queue, is sent at once. Later commands
            ' wait in the queue until Remove acknowledges the previous serial and sends the next
            ' one.
            If isNew Then
                ' GetCrcStr also starts this string's own retry timer.
                TITCP.Send(crcString.GetCrcStr)
            Else

            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCADD")
        End Try
    End Sub

    ''' <summary>
    ''' Treats sno as acknowledged. Example: with 5, 6 and 7 queued, Remove(5) deletes 5 and sends
    ''' 6. If nothing remains, the whole handle entry is dropped.
    ''' </summary>
    Public Sub Remove(ByVal sno As Integer, ByVal itcp As TITCP)
        Try
            If centerCrcList.ContainsKey(itcp.socketHandle) Then
                Dim crcManager As ClassCenterCrcStringManager
                crcManager = centerCrcList(itcp.socketHandle)
                crcManager.Remove(sno)
            End If
            ' The Hashtable indexer yields Nothing for a missing key, so an unknown handle does
            ' nothing here.
            Dim crcLists As ClassCenterCrcStringManager = centerCrcList(itcp.socketHandle)
            If Not crcLists Is Nothing Then
                If crcLists.GetCrcCount = 0 Then
                    ' With the manager gone, the next Add for this handle builds a fresh one and
                    ' sends immediately.
                    RemoveDisConnect(itcp.socketHandle)
                Else
                    Dim css As ClassCrcString = crcLists.GetNextCrcStr(sno)
                    If Not css Is Nothing Then
                        itcp.Send(css.GetCrcStr)
                    End If
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemove")
        End Try
    End Sub

    Public Sub RemoveDisConnect(ByVal itcp As TITCP)
        Try
            If centerCrcList.ContainsKey(itcp.socketHandle) Then
                Dim crcManager As ClassCenterCrcStringManager = centerCrcList(itcp.socketHandle)
                ' Clear empties the queue without calling Final on the queued strings.
                crcManager.Clear()
                centerCrcList.Remove(itcp.socketHandle)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveDisConnect_CrcString")
        End Try
    End Sub

    Public Sub RemoveDisConnect(ByVal socketHandle As Integer)
        Try
            If centerCrcList.ContainsKey(socketHandle) Then
                Dim crcManager As ClassCenterCrcStringManager = centerCrcList(socketHandle)
                crcManager.Clear()
                centerCrcList.Remove(socketHandle)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveDisConnect_CrcString1")
        End Try
    End Sub

    Public Sub Resend(ByVal sno As Integer, ByVal itcp As TITCP)
        Try
            If centerCrcList.ContainsKey(itcp.socketHandle) Then
                Dim crcManager As ClassCenterCrcStringManager
                crcManager = centerCrcList(itcp.socketHandle)
                If Not crcManager Is Nothing Then
                    crcManager.Resend(sno)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCResend")
        End Try
    End Sub

    ''' <summary>
    ''' Reverses the substitutions made in ClassCrcString's constructor; for example "a~b^" becomes
    ''' "a,b;".
    ''' </summary>
    Public Function UnFormatCmdStr(ByVal cmd As String) As String
        If cmd Is Nothing Then Return String.Empty
        cmd = cmd.Replace("~", ",")
        cmd = cmd.Replace("^", ";")
        Return cmd
    End Function

    ''' <summary>
    ''' The same XOR fold of UTF-16 code units that ClassCrcString uses; for example "AB" gives 65
    ''' Xor 66 = 3. Any exception is logged and the result is 0.
    ''' </summary>
    Public Function GetCrcValue(ByVal cmd As String) As Integer
        Try
            Dim crc As Integer = 0
            For Each c As Char In cmd
                crc = crc Xor AscW(c)
            Next
            Return crc
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcValue")
        End Try
        Return 0
    End Function

    Private Sub myTimerValue_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        Try
            SyncLock centerCrcList.SyncRoot
                Dim i As IEnumerator
                i = centerCrcList.GetEnumerator
                Do While i.MoveNext
                    If Not i.Current Is Nothing Then
                        Dim de As DictionaryEntry = i.Current
                        Dim crcm As ClassCenterCrcStringManager = de.Value
                        If Not crcm Is Nothing Then
                            ' LastEventDate is set only by the manager's constructor and its Add.
                            ' Clear keeps the manager in the table, so the handle entry remains.
                            If DateDiff(DateInterval.Minute, crcm.LastEventDate, Now) > 10 Then
                                crcm.Clear()
                            End If
                        End If
                    End If
                Loop
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "myTimerValue_Elapsed")
        End Try
    End Sub

End Class

''' <summary>
''' Queue for one connection, holding ClassCrcString entries keyed by serial, plus a send timer that
''' retries the current serial.
''' </summary>
Public Class ClassCenterCrcStringManager
    ''' <summary>
    ''' Enabled by GetNextCrcStr, and disabled by Remove or after three retries. It fires every rst
    ''' milliseconds.
    ''' </summary>
    Private WithEvents sendTimer As New System.Timers.Timer
    Private sendCount As Integer = 0
    Private centerCrcList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' The last serial handed out; the first Add produces 1.
    ''' </summary>
    Private serialNo As Integer
    ''' <summary>
    ''' Stays -1 until GetNextCrcStr picks an entry to retry.
    ''' </summary>
    Private currentCrcNo As Integer = -1
    Public Function GetCrcCount() As Integer
        Return centerCrcList.Count
    End Function

    ''' <summary>
    ''' crcNo is ByVal, so the Interlocked calls change only the local copy. The method looks for
    ''' crcNo+1 and then crcNo+2. Example: after 5 is acknowledged with 6 missing and 7 queued, it
    ''' returns 7. Otherwise it returns Nothing.
    ''' </summary>
    Public Function GetNextCrcStr(ByVal crcNo As Integer) As ClassCrcString
        Try
            System.Threading.Interlocked.Add(crcNo, 1)
            ' 65536 * 100 = 6553600, the same wrap bound that Add uses.
            If crcNo > (65536 * 100) Then crcNo = 0

            If centerCrcList.ContainsKey(crcNo) Then
                currentCrcNo = crcNo
                sendTimer.Enabled = True
                ' Gives the newly current serial a full set of three timer retries.
                sendCount = 0
                Return centerCrcList(crcNo)
            End If
            If centerCrcList.Count > 0 Then
                If centerCrcList.ContainsKey(crcNo + 1) Then
                    System.Threading.Interlocked.Add(crcNo, 1)
                    currentCrcNo = crcNo
                    sendCount = 0
                    My.Application.Log.WriteEntry(String.Format("没有找到CRCNo，发送下一个:{0}", crcNo))
                    sendTimer.Enabled = True
                    Return centerCrcList(crcNo)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetNextCrcStr")
        End Try
        Return Nothing
    End Function

    Private Sub sendTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles sendTimer.Elapsed
        Try
            ' sendCount starts at 0, so elapses 1 to 3 resend and the fourth disables the timer.
            If sendCount < 3 Then
                Resend(currentCrcNo)
                sendCount += 1
            Else
                sendTimer.Enabled = False
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "sendTimer_Elapsed")
        End Try
    End Sub

    Public Sub New(ByVal rst As Integer)
        serialNo = 0
        LastEventDate = Now
        reSendTime = rst
        With sendTimer
            ' Disabled until GetNextCrcStr selects a serial.
            .Interval = rst
            .Enabled = False
        End With
    End Sub

    Public Sub Clear()
        centerCrcList.Clear()
    End Sub

    Public Function Add(ByVal cmd As String, ByVal TITCP As TITCP) As ClassCrcString
        Try
            SyncLock centerCrcList.SyncRoot
                ' At exactly 6553600 the serial is reset to 0 without incrementing, so serials run
                ' …, 6553599, 6553600, 0, 1, ….
                If serialNo >= 65536 * 100 Then
                    Interlocked.CompareExchange(serialNo, 0, 65536 * 100)
                Else
                    System.Threading.Interlocked.Add(serialNo, 1)
                End If
                Dim crc As New ClassCrcString(serialNo, cmd, TITCP, reSendTime)
                ' Hashtable.Add throws on a duplicate key, such as a serial still queued after a
                ' wrap. The exception is logged and the method returns Nothing.
                centerCrcList.Add(crc.Sno, crc)
                LastEventDate = Now
                Return crc
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCenterCrcStringManager_Add")
        End Try
        Return Nothing
    End Function

    Public Sub Remove(ByVal sno As Integer)
        Try
            ' Stops the manager's retries before the entry leaves. Final then stops the string's
            ' own timer.
            sendTimer.Enabled = False
            SyncLock centerCrcList.SyncRoot
                If centerCrcList.ContainsKey(sno) Then
                    Dim crc As ClassCrcString
                    crc = centerCrcList(sno)
                    centerCrcList.Remove(sno)
                    crc.Final()
                End If
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemove")
        End Try
    End Sub

    Public Sub Resend(ByVal sno As Integer)
        Try
            If centerCrcList.ContainsKey(sno) Then
                Dim crc As ClassCrcString = centerCrcList(sno)
                If Not crc Is Nothing Then
                    crc.ReSend()
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCResend")
        End Try
    End Sub

    ''' <summary>
    ''' Read by the outer idle sweep.
    ''' </summary>
    Private _lastEventDateValue As Date
    Public Property LastEventDate() As Date
        Get
            Return _lastEventDateValue
        End Get
        Set(ByVal value As Date)
            _lastEventDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor always overwrites this value with rst.
    ''' </summary>
    Private reSendTime As Integer = 5000
End Class

''' <summary>
''' One framed command, with a timer that re-sends it while RetryCount is below 4 and then disposes
''' the string.
''' </summary>
Public Class ClassCrcString
    Implements IDisposable

    Protected disposed As Boolean = False
    Dim reSendTime As Integer = 500

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub Final()
        Dispose()
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            '1、调用代码，可以安全地访问托管资源和非托管资源。
            If disposing Then
                '要处理的托管资源代码
                Me.disposed = True
            End If
            ' Runs whether or not disposing is True. Afterwards SendCmd and the timer are Nothing.
            If Not myTimerValue Is Nothing Then
                myTimerValue.Stop()
                myTimerValue.Dispose()
            End If
            sendCmdValue = Nothing
            myTimerValue = Nothing
            reSendTime = 0
            sNoValue = 0
            '1、 处理由终端调用的非托管资源代码
        End If
        '2、disposeing=false时，由GC调用，不要访问其他的引用对象。
    End Sub

    '该类需要实现
    'Dispose(bool)、Finalize()、IDisposable.Dispose()

    Public Sub New(ByVal serialNo As Integer, ByVal cmd As String, ByVal TITCP As TITCP, ByVal rsendTime As Integer)
        Try
            reSendTime = rsendTime
            '格式化字符串,表示更少的数据量,尽快的发出
            cmd = cmd.Replace(";", "")
            Dim crc As Integer = 0
            For Each c As Char In cmd
                crc = crc Xor AscW(c)
            Next
            ' Inner commas become "~", so the framed string splits cleanly on its own commas.
            cmd = cmd.Replace(",", "~")
            cmd = cmd.Replace(";", "^")
            sendCmdValue = "crc," & serialNo & "," & cmd & "," & crc & ",1;"
            sNoValue = serialNo
            itcpValue = TITCP
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcNew")
        End Try
    End Sub

    Public Function GetCrcStr() As String
        Try
            ' Each call resets the interval and starts the timer, whether the send comes from the
            ' outer Add or from GetNextCrcStr via Remove.
            myTimerValue.Interval = reSendTime
            myTimerValue.Start()
            Return SendCmd
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcStr")
        End Try
        Return Nothing
    End Function

    Private sNoValue As Integer
    Public ReadOnly Property Sno() As Integer
        Get
            Return sNoValue
        End Get
    End Property

    Private itcpValue As TITCP
    Public ReadOnly Property itcp() As TITCP
        Get
            Return itcpValue
        End Get
    End Property

    Private sendCmdValue As String = String.Empty
    Public ReadOnly Property SendCmd() As String
        Get
            Return sendCmdValue
        End Get
    End Property

    Dim WithEvents myTimerValue As New System.Timers.Timer
    ''' <summary>
    ''' Counts timer ticks; ReSend resets it to 1, giving the timer a fresh allowance.
    ''' </summary>
    Private reTryCOuntValue As Integer = 1
    Public ReadOnly Property RetryCount() As Integer
        Get
            Return reTryCOuntValue
        End Get
    End Property

    ''' <summary>
    ''' Unlike the timer path, this checks itcp.Connected before sending.
    ''' </summary>
    Public Sub ReSend()
        Try
            If SendCmd.Length > 0 Then
                reTryCOuntValue = 1
                If Not itcp Is Nothing Then
                    If itcp.Connected Then
                        itcp.Send(SendCmd)
                        My.Application.Log.WriteEntry("Resend:" & SendCmd)
                    End If
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcReSendString")
        End Try
    End Sub

    Private Sub myTimerValue_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        Try
            ' RetryCount 1, 2 and 3 each send. At 4 the timer stops and the string disposes. With
            ' 500 ms, sends happen near 500, 1000 and 1500 ms after GetCrcStr, and disposal near
            ' 2000 ms.
            If RetryCount < 4 Then
                Try
                    If Not itcp Is Nothing Then
                        itcp.Send(SendCmd)
                        My.Application.Log.WriteEntry("timer Resend:" & SendCmd)
                    End If
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcmyTimerValue_TickString2")
                End Try
            Else
                Try
                    myTimerValue.Stop()
                    Me.Dispose()
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcmyTimerValue_TickString1")
                End Try
            End If
            ' Incremented on every tick, including the one that disposes.
            reTryCOuntValue += 1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcmyTimerValue_TickString")
        End Try
    End Sub
End Class
