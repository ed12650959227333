' Sends a fixed heartbeat byte array over a TITCP connection on a repeating timer. Each
' constructor stores the connection and the bytes, taken either from ClassHeart.ToBytes or passed
' in raw, then sets the interval and starts the timer, so sending begins with no further call.
' Each Elapsed tick sends the same array and, if logging was asked for, writes it to the
' application log. A failed send is logged and later ticks still run. Dispose stops and releases
' the timer.
Imports System.Timers
Imports System.IO.Ports

Public Class ClassHeartManager
    Implements IDisposable
    Protected disposed As Boolean = False
    '心跳
    Private isWriteLog As Boolean
    ''' <summary>
    ''' System.Timers.Timer repeats by default and raises Elapsed on a thread-pool thread. Sends
    ''' therefore run off the caller's thread, and they can overlap when one send takes longer than
    ''' the interval.
    ''' </summary>
    Private WithEvents myHeartTimer As New System.Timers.Timer
    Private sendTcp As TITCP
    Private heartBytes(0) As Byte
    Public Sub Dispose() Implements System.IDisposable.Dispose
        '主动调用自定义资源释放
        Dispose(True)
        '主动调用框架资源释放
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' 虚函数Dispose(bool disposing)用来实现自定义的资源回收工作
    ''' </summary>
    ''' <param name="disposing">表示本方法的调用来自类的内部还是客户代码</param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                '接触事件绑定
                With myHeartTimer
                    .Stop()
                    .Dispose()
                End With
                '释放自己的托管资源
                Array.Resize(heartBytes, 0)
                heartBytes = Nothing
                myHeartTimer = Nothing
            End If
            '释放自身的非托管资源
        End If
        '标志为已调用过dispose()函数
        Me.disposed = True
    End Sub
    Public Sub New(ByVal clientTcp As TITCP, ByVal ch As ClassHeart, ByVal time As Integer, Optional ByVal writeLog As Boolean = False)
        Try
            Array.Resize(heartBytes, 0)
            Me.sendTcp = clientTcp
            Me.heartBytes = ch.ToBytes
            With myHeartTimer
                ' Interval is in milliseconds. A value of zero or less throws, and the exception is
                ' logged and passed on to the caller.
                .Interval = time
                .Enabled = True
            End With
            Me.isWriteLog = writeLog
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHeartManager_New")
            Throw
        End Try
    End Sub
    Public Sub New(ByVal clientTcp As TITCP, ByVal hb As Byte(), ByVal time As Integer, Optional ByVal writeLog As Boolean = False)
        Try
            Array.Resize(heartBytes, 0)
            Me.sendTcp = clientTcp
            Me.heartBytes = hb
            With myHeartTimer
                .Interval = time
                .Enabled = True
            End With
            Me.isWriteLog = writeLog
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHeartManager_New1")
            Throw
        End Try
    End Sub

    Private Sub myHeartTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myHeartTimer.Elapsed
        Try
            Me.sendTcp.Send(Me.heartBytes)
            If Me.isWriteLog Then
                ' BitConverter.ToString writes hyphen-separated hex, such as 63-6D for "cm". The
                ' text part is decoded as UTF-8 whatever encoding produced the bytes.
                My.Application.Log.WriteEntry("发送心跳-" & BitConverter.ToString(Me.heartBytes) & "UTF8内容：" & Text.Encoding.UTF8.GetString(Me.heartBytes))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "myHeartTimer_Elapsed")
        End Try
    End Sub
    Protected Overrides Sub Finalize()
        MyBase.Finalize()
    End Sub
End Class
