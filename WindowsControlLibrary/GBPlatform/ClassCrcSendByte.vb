' Tracks outgoing commands on TITCP connections, each wrapped in a ClassCrcByte and keyed by a
' serial number from 1 to 65530 in a synchronized Hashtable. Add and GetSerialNo take numbers
' under a shared lock. Add registers an entry and sends the command, and GetSerialNo registers an
' entry only when given a connection. Remove disposes an entry and Resend asks an entry to send
' again. A timer started in the constructor calls the parameterless RemoveDisConnect on each tick.
' That call drops entries whose connection is gone, that are stopped, or that are over three
' minutes old.
Imports System.Runtime.CompilerServices
Imports System.Collections.Generic

Namespace GBPlatform
'同时发送多条指令
Public Class ClassCrcSendByte

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, so cleanup runs at the same time
    ''' as Add and Remove calls.
    ''' </summary>
    Private WithEvents myTimerValue As New Timers.Timer
    ''' <summary>
    ''' The last number handed out. GetSerialNo and Add both draw from it, so a number is not reused
    ''' until the count wraps.
    ''' </summary>
    Private serialNo As Integer = 0
    Private crcListHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Dim syncObj As Object = New Object()
    Dim overTime As Integer

    ''' <summary>
    ''' The same interval sets the purge period and is passed to every ClassCrcByte.
    ''' </summary>
    Sub New(ByVal interval As Integer)
        overTime = interval
        With myTimerValue
            .Interval = interval
            .Enabled = True
            .Start()
        End With
    End Sub
    '获得队列总数
    Function GetCrcListCount() As Integer
        Return crcListHash.Count
    End Function
    '获得序列号
    Private lockObj As Object = New Object
    Function GetSerialNo(ByVal cmd() As Byte, ByVal TITCP As TITCP) As UShort
        Try
            SyncLock lockObj
                System.Threading.Interlocked.Add(serialNo, 1)
                ' Numbers run from 1 to 65530: the increment that reaches 65531 is reset to 1, so
                ' the call after 65530 returns 1.
                If serialNo > 65530 Then
                    serialNo = 1
                End If
                ' With no TITCP the number is only reserved and no entry is tracked.
                If TITCP IsNot Nothing Then
                    Dim o As ClassCrcByte = crcListHash.Item(serialNo)
                    If o Is Nothing Then
                        Dim v As New ClassCrcByte(serialNo, cmd, TITCP, False, overTime)
                        crcListHash.Add(serialNo, v)
                        Return CUShort(serialNo)
                    Else
                        ' A number still pending from an earlier round keeps its existing entry,
                        ' because the same object is stored back. The number is returned anyway.
                        crcListHash.Item(serialNo) = o
                        Return CUShort(serialNo)
                    End If

                End If
                Return CUShort(serialNo)
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCADDBytes1")
        End Try
        ' Reached only after an exception, and returns whatever serialNo holds at that point.
        Return CUShort(serialNo)
    End Function
    Sub Add(ByVal cmd() As Byte, ByVal TITCP As TITCP, ByVal oriCmd As EnumGBMsgDefine)
        Try
            Dim v As ClassCrcByte
            SyncLock lockObj
                System.Threading.Interlocked.Add(serialNo, 1)
                If serialNo > 65530 Then
                    serialNo = 1
                End If
                ' Add passes True and GetSerialNo passes False. The entry is registered before
                ' TITCP.Send, so a reply handled right away can already find it.
                v = New ClassCrcByte(serialNo, cmd, TITCP, True, overTime)
                ' If the number is still in the table, Hashtable.Add throws. The exception is
                ' logged and the command is not sent.
                crcListHash.Add(serialNo, v)
            End SyncLock
            TITCP.Send(cmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCADDbytes12")
        End Try
    End Sub
    '移除CRC
    Sub Remove(ByVal sno As Integer)
        Try
            ' The indexer returns Nothing for an unknown number, which is only logged.
            Dim crc As ClassCrcByte = crcListHash(sno)
            If crc IsNot Nothing Then
                crcListHash.Remove(sno)
                crc.Disposes("crcok")
            Else
                My.Application.Log.WriteEntry(String.Format("没有找到{0}", sno))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemove")
        End Try
    End Sub
    Sub Resend(ByVal sno As Integer)
        Try
            Dim crc As ClassCrcByte = crcListHash(sno)
            ' An unknown number is ignored without logging, unlike in Remove.
            If crc IsNot Nothing Then
                crc.ReSend()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCResend")
        End Try
    End Sub
    ''' <summary>
    ''' Replaces '~' with ',' and '^' with ';', so "a~b^c" becomes "a,b;c". Nothing gives an empty
    ''' string.
    ''' </summary>
    Function UnFormatCmdStr(ByVal cmd As String) As String
        If cmd Is Nothing Then
            Return String.Empty
        End If
        cmd = cmd.Replace("~", ",")
        cmd = cmd.Replace("^", ";")
        Return cmd
    End Function
    Sub RemoveDisConnect(ByVal socket As Integer)
        Try
            '血淋淋的教训。以下代码不能放到遍历while中去
            Dim removeList As New List(Of Integer)
            Dim i As Integer = 0
            ' Enumerating a synchronized Hashtable is not covered by the wrapper, so the walk
            ' holds SyncRoot. Entries are only collected here because removing them during For
            ' Each would throw InvalidOperationException.
            SyncLock crcListHash.SyncRoot
                For Each obj As ClassCrcByte In crcListHash.Values
                    With obj
                        ' Entries with no connection are dropped together with those on the given
                        ' socket handle.
                        If .TITCP Is Nothing Then
                            removeList.Add(.Sno)
                        Else
                            If .TITCP.socketHandle = socket Then removeList.Add(.Sno)
                        End If
                    End With
                Next
            End SyncLock
            ' Removal happens after the lock is released, and the wrapper still synchronizes each
            ' individual Remove call.
            For Each serial As Integer In removeList
                Dim crc As ClassCrcByte = crcListHash(serial)
                If crc IsNot Nothing Then
                    crc.Dispose()
                End If
                crcListHash.Remove(serial)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemoveDisConnect_sendBYte2")
        End Try

    End Sub

    Sub RemoveDisConnect()
        Try
            Dim removeList As New List(Of Integer)
            Dim i As Integer = 0
            SyncLock crcListHash.SyncRoot
                For Each obj As ClassCrcByte In crcListHash.Values
                    With obj
                        ' OrElse keeps .Client from being read when TITCP is Nothing.
                        If .TITCP Is Nothing OrElse .TITCP.Client Is Nothing Then
                            removeList.Add(.Sno)
                        End If
                        ' One entry can match several tests and be listed more than once. On the
                        ' second pass the lookup finds Nothing, Dispose is skipped, and removing a
                        ' missing key does nothing.
                        If .IsStopped Then removeList.Add(.Sno)
                        ' An entry is dropped once DateDiff reports more than three minutes,
                        ' whether or not its connection is alive. For example, one created four
                        ' minutes ago is removed.
                        If DateDiff(DateInterval.Minute, .createDate, Now) > 3 Then
                            removeList.Add(.Sno)
                        End If
                    End With
                Next
            End SyncLock
            For Each serial As Integer In removeList
                Dim crc As ClassCrcByte = crcListHash(serial)
                If crc IsNot Nothing Then
                    crc.Dispose()
                End If
                crcListHash.Remove(serial)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CRCRemoveDisConnect_Sendbyte1")
        End Try

    End Sub
    ''' <summary>
    ''' XORs the code of every character: "AB" gives 65 Xor 66 = 3, and an empty string gives 0.
    ''' Nothing throws inside the loop, which is logged and also yields 0.
    ''' </summary>
    Function GetCrcValue(ByVal cmd As String) As Integer
        Try
            Dim CrcValue As Integer = 0
            For Each c As Char In cmd
                CrcValue = CrcValue Xor AscW(c)
            Next
            Return CrcValue
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCrcValue")
        End Try
        Return 0
    End Function


    ''' <summary>
    ''' With AutoReset in effect, a tick can start while the previous purge is still running if that
    ''' purge takes longer than the interval.
    ''' </summary>
    Private Sub myTimerValue_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles myTimerValue.Elapsed
        RemoveDisConnect()
    End Sub

End Class
End Namespace
