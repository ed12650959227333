' Keeps each outgoing command on its own retry timer and resends it until a caller removes it or
' the retries run out. ClassCrcByte resends through a TITCP object. ClassCrcSendByteUdp issues
' serial numbers, builds a ClassCrcByteUdp entry for each command and keeps the entries in a list.
' Each entry sends its bytes itself with a fresh UdpClient. Both entry types use the same
' schedule: the retry counter starts at 1, each timer tick resends while the counter is below 4,
' and the interval grows by one base interval after each resend. A manager timer regularly drops
' UDP entries whose IP is Nothing.
Imports System.Timers

Namespace GBPlatform
''' <summary>
''' 串口发送模式重发机制
''' </summary>
''' <remarks></remarks>
Public Class ClassCrcByte
    Implements IDisposable

    ''' <summary>
    ''' Only Dispose(True) sets this to True, so Dispose(False) repeats the cleanup on each call.
    ''' </summary>
    Protected disposed As Boolean = False
    Private _disposeSrc As String = ""

    ''' <summary>
    ''' Holds the same array passed as cmd, so SendCmd and the resent bytes are one object.
    ''' </summary>
    Private crcStr As Array
    ''' <summary>
    ''' Base interval in milliseconds. The constructor replaces it, and Elapsed multiplies it by the
    ''' retry count.
    ''' </summary>
    Private reSendTime As Integer = 3000 '重发间隔
    Private createDateValue As Date = Now
    Private sNoValue As Integer
    Private itcpValue As TITCP
    Private xorStrValue As String
    Private sendCmdValue As Array
    Private WithEvents myTimerValue As New Timer
    ''' <summary>
    ''' Starts at 1, and Elapsed resends only while it is below 4, so a cycle gives three resends.
    ''' </summary>
    Private reTryCOuntValue As Integer = 1

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Public Sub Final()
        Finalize()
    End Sub
    ''' <summary>
    ''' Stops and releases the timer, then clears the fields. After this, the entry can no longer
    ''' resend on its own.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposed = False Then
            If disposing = True Then
                disposed = True
            End If
            myTimerValue.Stop()
            myTimerValue.Close()
            myTimerValue.Dispose()
            crcStr = Nothing
            reSendTime = Nothing
            reTryCOuntValue = Nothing
            sendCmdValue = Nothing
            sNoValue = Nothing
            xorStrValue = Nothing
            _disposeSrc = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Stores the caller's tag in _disposeSrc, then runs the normal Dispose path.
    ''' </summary>
    Public Sub Disposes(ByVal src As String)
        Me._disposeSrc = src
        Dispose()
    End Sub
    ''' <summary>
    ''' The timer runs only if start is True, otherwise retries wait for ReSend. Exceptions are
    ''' logged, not rethrown, so a failed constructor can leave an object that is only partly set
    ''' up.
    ''' </summary>
    Public Sub New(ByVal serialNo As Integer, ByVal cmd() As Byte, ByVal TITCP As TITCP, ByVal start As Boolean, ByVal reSendInterval As Integer)
        Try
            crcStr = cmd
            sendCmdValue = cmd
            xorStrValue = XorStr
            sNoValue = serialNo
            itcpValue = TITCP
            reSendTime = reSendInterval
            createDate = Now
            myTimerValue.Interval = reSendInterval
            If start = True Then
                myTimerValue.Start()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcNew")
        End Try
    End Sub
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property
    Public ReadOnly Property Sno() As Integer
        Get
            Return sNoValue
        End Get
    End Property
    Public ReadOnly Property TITCP() As TITCP
        Get
            Return itcpValue
        End Get
    End Property
    Public ReadOnly Property XorStr() As String
        Get
            Return xorStrValue
        End Get
    End Property
    Public ReadOnly Property SendCmd() As Array
        Get
            Return sendCmdValue
        End Get
    End Property

    Public ReadOnly Property RetryCount() As Integer
        Get
            Return reTryCOuntValue
        End Get
    End Property
    ''' <summary>
    ''' Sets the counter back to 1 so a full three-resend cycle runs again. It restarts the timer
    ''' and also sends once at once.
    ''' </summary>
    Public Sub ReSend()
        Try
            reTryCOuntValue = 1
            If Not myTimerValue Is Nothing Then
                myTimerValue.Start()
                My.Application.Log.WriteEntry(String.Format("重发{0}", Sno))
                TITCP.Send(crcStr)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcReSendByte")
        End Try
    End Sub
    ''' <summary>
    ''' Example with an interval of 3000 ms: sends at 3 s (interval stays 3000), at 6 s (interval
    ''' becomes 6000) and at 12 s (interval becomes 9000), then stops at 21 s.
    ''' </summary>
    Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        Try
            If RetryCount < 4 Then
                If Not Me.TITCP Is Nothing Then
                    Me.TITCP.Send(crcStr)
                End If
                myTimerValue.Interval = reSendTime * RetryCount
            Else
                myTimerValue.Stop()
                ' The timer stops, but the object is not disposed, so callers must read IsStopped
                ' to see that retries ended.
                IsStopped = True
            End If
            reTryCOuntValue += 1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcmyTimerValue_TickByte")
        End Try
    End Sub

    Dim isStoppedValue As Boolean
    Public Property IsStopped() As Boolean
        Get
            Return isStoppedValue
        End Get
        Set(ByVal value As Boolean)
            isStoppedValue = value
        End Set
    End Property

End Class
End Namespace

''' <summary>
''' UDP发送模式重发机制
''' </summary>
''' <remarks></remarks>
Public Class ClassCrcSendByteUdp

    ''' <summary>
    ''' Drives the periodic purge of UDP entries that have no IP.
    ''' </summary>
    Private WithEvents myTimerValue As New Timer

    ''' <summary>
    ''' interval is the purge period in milliseconds, and the timer starts at once.
    ''' </summary>
    Public Sub New(ByVal interval As Integer)
        With myTimerValue
            .Interval = interval
            .Enabled = True
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Starts at 0, so the first Add gives serial 1.
    ''' </summary>
    Private serialNo As Integer = 0
    ''' <summary>
    ''' Can hold Nothing slots, and Add fills the first empty slot before it appends.
    ''' </summary>
    Private crcList As New List(Of ClassCrcByteUdp)
    ''' <summary>
    ''' Guards every change to crcList. The lookup loops read the list without taking it.
    ''' </summary>
    Private syncObj As New Object

    ''' <summary>
    ''' Returns the command bytes to send. GetCrcStr also starts the new entry's retry timer, so
    ''' resends begin without any further call.
    ''' </summary>
    Public Function Add(ByVal cmd As Array, ByVal rip As String, ByVal rport As Integer) As Array
        Try
            ' Goes 65535, 65536, 65537 and then 0, because the reset happens only once the value
            ' is already above 65536.
            If serialNo > 65536 Then
                serialNo = 0
            Else
                serialNo = serialNo + 1
            End If
            Dim crs As ClassCrcByteUdp = New ClassCrcByteUdp(serialNo, cmd, rip, rport)

            SyncLock syncObj
                For i = 0 To crcList.Count - 1
                    If crcList.Item(i) Is Nothing Then
                        crcList.Item(i) = crs
                        ' The entry is stored before its bytes are returned, so a fast reply can
                        ' already find it by serial number.
                        Return crs.GetCrcStr
                    End If
                Next
                crcList.Add(crs)
                Return crs.GetCrcStr
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCADDu1")
        End Try
        ' Reached only when an exception was logged, so callers get Nothing instead of an array.
        Return Nothing
    End Function
    Public Sub Remove(ByVal sno As Integer)
        Try
            Dim crc As ClassCrcByteUdp = GetCrcBySerialNo(sno)
            If Not crc Is Nothing Then
                SyncLock syncObj
                    ' Stops the entry's timer before removing it, so no resend fires for a command
                    ' that is already answered.
                    crc.Dispose("crcok")
                    crcList.Remove(crc)
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemove")
        End Try
    End Sub
    ''' <summary>
    ''' Matches on destination IP, port and exact byte content instead of on serial number.
    ''' </summary>
    Public Sub Remove(ByVal sendBytes() As Byte, ByVal ip As String, ByVal port As Integer)
        Try
            Dim crc As ClassCrcByteUdp = GetCrcByIpPortContent(ip, port, sendBytes)
            If Not crc Is Nothing Then
                SyncLock syncObj
                    crc.Dispose("crcok")
                    crcList.Remove(crc)
                End SyncLock
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemove")
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first entry whose IP, port and bytes all match. If none match, or an exception
    ''' is logged, it returns Nothing.
    ''' </summary>
    Public Function GetCrcByIpPortContent(ByVal rip As String, ByVal rport As Integer, ByVal sendBytes As Array) As ClassCrcByteUdp
        Try
            For i = 0 To crcList.Count - 1
                If Not crcList.Item(i) Is Nothing Then
                    Dim crc As ClassCrcByteUdp = crcList.Item(i)
                    If crc.IP = rip And crc.Port = rport Then
                        If IsArrayEqual(crc.SendCmd, sendBytes) Then
                            Return crcList.Item(i)
                        End If
                    End If
                    crc = Nothing
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcBySerialNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Compares length first, then byte by byte. Any exception, such as a Nothing array, is logged
    ''' and gives False.
    ''' </summary>
    Public Function IsArrayEqual(ByVal srcByte As Byte(), ByVal dstByte As Byte()) As Boolean
        Try
            If srcByte.Length <> dstByte.Length Then Return False
            For index = 0 To srcByte.Length - 1
                If srcByte(index) <> dstByte(index) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsArrayEqual")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Does nothing when the serial is not found. Otherwise the entry's retry count goes back to 1
    ''' and it sends at once.
    ''' </summary>
    Public Sub Resend(ByVal sno As Integer)
        Try
            Dim crc As ClassCrcByteUdp = GetCrcBySerialNo(sno)
            If Not crc Is Nothing Then
                crc.ReSend()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCResend")
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan that skips Nothing slots and returns the first entry with a matching serial.
    ''' </summary>
    Public Function GetCrcBySerialNo(ByVal sno As Integer) As ClassCrcByteUdp
        Try
            For i = 0 To crcList.Count - 1
                If Not crcList.Item(i) Is Nothing Then
                    If crcList.Item(i).Sno = sno Then
                        Return crcList.Item(i)
                    End If
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcBySerialNo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' And binds tighter than Or here, so an entry is removed if its IP is Nothing, or if both its
    ''' IP equals rip and its Port equals rport.
    ''' </summary>
    Public Sub RemoveDisConnect(ByVal rip As String, ByVal rport As Integer)
        Try
            Dim delList As New List(Of ClassCrcByteUdp)
            SyncLock syncObj
                For Each crc As ClassCrcByteUdp In crcList
                    If Not crc Is Nothing Then
                        If crc.IP Is Nothing Or crc.IP = rip And crc.Port = rport Then
                            delList.Add(crc)
                        End If
                    End If
                Next
                ' Removal happens in a second loop because crcList cannot change while the For
                ' Each is enumerating it.
                For Each crc In delList
                    crc.Dispose("RemoveDisConnect")
                    crcList.Remove(crc)
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemoveDisConnect_sendByteUdp1")
        End Try
    End Sub
    ''' <summary>
    ''' Removes only entries whose IP is Nothing. The manager timer calls this each period.
    ''' </summary>
    Public Sub RemoveDisConnect()
        Try
            Dim delList As New List(Of ClassCrcByteUdp)
            Dim iDel As Integer = 0
            SyncLock syncObj
                For Each crc In crcList
                    If crc IsNot Nothing AndAlso crc.IP Is Nothing Then
                        delList.Add(crc)
                    End If
                Next
                For Each crc In delList
                    crc.Dispose("RemoveDisConnect")
                    crcList.Remove(crc)
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemoveDisConnect_sendByteUdp2")
        End Try
    End Sub

    ''' <summary>
    ''' XORs the UTF-16 code of each character, so "AB" gives 65 Xor 66 = 3 and an empty string
    ''' gives 0.
    ''' </summary>
    Public Function GetCrcValue(ByVal cmd As String) As Integer
        Try
            Dim crcValue As Integer = 0
            For Each ch As Char In cmd
                crcValue = crcValue Xor AscW(ch)
            Next
            Return crcValue
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcValue")
        End Try
        Return 0
    End Function

    Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        RemoveDisConnect()
    End Sub

End Class

''' <summary>
''' UDP发送模式重发机制实体类
''' </summary>
''' <remarks></remarks>
Public Class ClassCrcByteUdp
    ''' <summary>
    ''' Fixed base interval of 10000 ms, and no constructor parameter changes it.
    ''' </summary>
    Private reSendTime As Integer = 10000
    Private sNoValue As Integer
    Private ipValue As String
    Private portValue As Integer
    Private sendCmdValue As Array
    ''' <summary>
    ''' Idle until GetCrcStr or ReSend starts it.
    ''' </summary>
    Private WithEvents myTimerValue As New Timer
    Private reTryCOuntValue As Integer = 1
    ''' <summary>
    ''' Lets ReSend tell when Dispose has released the timer, so it can build a new one.
    ''' </summary>
    Private timerDisposed As Boolean = False
    ''' <summary>
    ''' Only stores the data. The retry timer starts later, in GetCrcStr.
    ''' </summary>
    Public Sub New(ByVal serialNo As Integer, ByVal cmdArr As Byte(), ByVal rip As String, ByVal rport As Integer)
        Try
            sendCmdValue = cmdArr
            sNoValue = serialNo
            IP = rip
            Port = rport
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcNew")
        End Try
    End Sub
    ''' <summary>
    ''' Stops and releases the timer and marks it disposed. The entry stays usable through ReSend.
    ''' </summary>
    Public Sub Dispose(ByVal source As String)
        Try
            myTimerValue.Stop()
            myTimerValue.Close()
            myTimerValue.Dispose()
            timerDisposed = True
            MyBase.Finalize()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCDispose")
        End Try
    End Sub
    ''' <summary>
    ''' Sets the interval back to the base value before starting, then returns the stored array
    ''' itself.
    ''' </summary>
    Public Function GetCrcStr() As Array
        Try
            myTimerValue.Interval = reSendTime
            myTimerValue.Start()
            Return sendCmdValue
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcStr")
        End Try
        Return Nothing
    End Function

    Public ReadOnly Property Sno() As Integer
        Get
            Return sNoValue
        End Get
    End Property
    Public Property IP() As String
        Get
            Return ipValue
        End Get
        Set(ByVal value As String)
            ipValue = value
        End Set
    End Property
    Public Property Port() As Integer
        Get
            Return portValue
        End Get
        Set(ByVal value As Integer)
            portValue = value
        End Set
    End Property
    Public ReadOnly Property SendCmd() As Array
        Get
            Return sendCmdValue
        End Get
    End Property


    Public ReadOnly Property RetryCount() As Integer
        Get
            Return reTryCOuntValue
        End Get
    End Property
    ''' <summary>
    ''' Sets the count back to 1, builds a new timer if Dispose has run, restarts it and sends once
    ''' right away.
    ''' </summary>
    Public Sub ReSend()
        Try
            reTryCOuntValue = 1
            If timerDisposed Then
                ' Assigning to a WithEvents field moves the Handles binding, so
                ' myTimerValue_Elapsed also handles the new timer.
                myTimerValue = New Timer
                myTimerValue.Interval = reSendTime
                timerDisposed = False
            End If
            If Not myTimerValue Is Nothing Then
                myTimerValue.Start()
                ' A new UdpClient is used for each send and released by Using, so no socket is
                ' kept between retries.
                Using udpC As New Net.Sockets.UdpClient
                    udpC.Send(sendCmdValue, sendCmdValue.Length, IP, Port)
                End Using
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcReSendByteUdp")
        End Try
    End Sub
    ''' <summary>
    ''' With 10000 ms: sends at 10 s, 20 s and 40 s, then disposes the timer at 70 s. When IP is
    ''' Nothing, the send is skipped but the schedule and the log entry still go ahead.
    ''' </summary>
    Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        Try
            If RetryCount < 4 Then
                If IP IsNot Nothing Then
                    Using udpC As New Net.Sockets.UdpClient
                        udpC.Send(sendCmdValue, sendCmdValue.Length, IP, Port)
                    End Using
                End If
                myTimerValue.Interval = reSendTime * RetryCount
                ' BitConverter.ToString writes the bytes as dash-separated hex pairs.
                My.Application.Log.WriteEntry(String.Format("重发命令：{0},第{1}次", BitConverter.ToString(sendCmdValue), RetryCount))
            Else
                ' After the third resend, the entry releases its own timer. It stays in the
                ' manager's list until someone removes it.
                Dispose("myTimerValue_Elapsed")
            End If
            reTryCOuntValue += 1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCrcmyTimerValue_TickUdp")
        End Try
    End Sub
End Class
