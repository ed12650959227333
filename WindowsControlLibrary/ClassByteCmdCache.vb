' Keeps a first-in, first-out queue of byte-array commands for each terminal id in a synchronized
' Hashtable. Callers queue commands with AddCmd, read the oldest with GetCmd, and drop it with
' RemoveCmd once it has been handled, so a command stays at the head until RemoveCmd is called.
' GetCmdCount and GetCmdsList walk every terminal's queue. SaveMemFile writes the whole table to a
' .data file in the application directory and ReadMemFile loads it back, through
' ReadMemFile2Hashtable and SaveMemFileFromHashtable.
#Region "Imports"

Imports System.Collections.Generic

#End Region

Public Class ClassByteCmdCache
    ''' <summary>
    ''' Maps a terminal id string to its LhCmdQueue; the synchronized wrapper serializes single
    ''' Add/Remove calls, and AddCmd additionally locks SyncRoot for its check-then-add.
    ''' </summary>
    Private sendCmdCache As Hashtable = Hashtable.Synchronized(New Hashtable())
    Private writeLog As Boolean
    Private memFile As String = My.Application.Info.DirectoryPath & "\cmdmem.data"

    ''' <summary>
    ''' The file name is given without extension, so the default "cmdmem" becomes cmdmem.data in the
    ''' application directory, replacing the field's initial path.
    ''' </summary>
    Public Sub New(writeLog As Boolean, Optional memFileName As String = "cmdmem")
        Me.writeLog = writeLog
        Me.memFile = My.Application.Info.DirectoryPath & "\" & memFileName & ".data"
    End Sub

    ''' <summary>
    ''' Adds up the lengths of all terminal queues; for example, terminals holding 2 and 3 commands
    ''' give 5.
    ''' </summary>
    Public Function GetCmdCount() As Integer
        Dim iCount As Integer

        With sendCmdCache.GetEnumerator()
            Dim queueEntry As DictionaryEntry
            Dim lhQueue As LhCmdQueue

            While .MoveNext()
                queueEntry = CType(.Current, DictionaryEntry)
                lhQueue = DirectCast(queueEntry.Value, LhCmdQueue)

                iCount += lhQueue.GetCmdsCount()
            End While
        End With

        Return iCount
    End Function

    ''' <summary>
    ''' Builds "count:N,content:" followed by each queue's ToString and a ";" per terminal, with N
    ''' totalled as in GetCmdCount.
    ''' </summary>
    Public Function GetCmdsList() As String
        Dim iCount As Integer
        Dim log As New System.Text.StringBuilder()
        With sendCmdCache.GetEnumerator()
            Dim queueEntry As DictionaryEntry
            Dim lhQueue As LhCmdQueue

            While .MoveNext()
                queueEntry = CType(.Current, DictionaryEntry)
                lhQueue = DirectCast(queueEntry.Value, LhCmdQueue)

                iCount += lhQueue.GetCmdsCount()
                log.Append(lhQueue.ToString() & ";")
            End While
        End With

        Return String.Format("count:{0},content:{1}", iCount, log.ToString())
    End Function

    Public Sub ReadMemFile()
        Dim queuesHash As Hashtable = ReadMemFile2Hashtable(Me.memFile)
        ' On a failed read the existing in-memory commands are kept and only a log entry is
        ' written.
        If queuesHash Is Nothing Then
            My.Application.Log.WriteEntry("读取文件缓存失败")
            Return
        End If
        ' The loaded table replaces the current one as a whole, so commands queued before the call
        ' are discarded.
        Me.sendCmdCache = queuesHash

    End Sub

    Public Sub SaveMemFile()
        ' FileMode.Create overwrites any earlier file, so the file holds only the latest snapshot.
        Dim result As Boolean = SaveMemFileFromHashtable(Me.memFile, sendCmdCache, "sendCmdCache", IO.FileMode.Create)
        If result = False Then
            My.Application.Log.WriteEntry("保存内存文件失败")
        End If

    End Sub
    ''' <summary>
    ''' Returns Nothing both when the terminal has no queue and when an exception is logged.
    ''' </summary>
    Public Function GetCmdList(terminalid As String) As String
        Try
            With Me.sendCmdCache
                If .ContainsKey(terminalid) Then
                    Dim lhQue As LhCmdQueue = CType(Me.sendCmdCache(terminalid), LhCmdQueue)
                    Return lhQue.ToString()
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdListCache")
        End Try
        Return Nothing
    End Function


    '获取命令 取出
    Public Function GetCmd(terminalid As String) As Byte()
        ' Peeks without removing, so repeated calls return the same command until RemoveCmd runs;
        ' Nothing means no queue, an empty queue, or an error.
        Try
            With Me.sendCmdCache
                If .ContainsKey(terminalid) Then
                    Dim lhQue As LhCmdQueue = CType(Me.sendCmdCache(terminalid), LhCmdQueue)
                    Return lhQue.GetFirstCmd()
                End If
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmd")
        End Try

        Return Nothing

    End Function

    Public Sub RemoveTerminalNotUseNormally(tid As String)
        ' Discards the terminal's queue with all its pending commands; Hashtable.Remove ignores an
        ' absent key.
        sendCmdCache.Remove(tid)
    End Sub

    Public Sub RemoveCmd(terminalId As String, cmd As Byte)
        Try
            With Me.sendCmdCache

                ' The head of the terminal's queue is removed whichever cmd value is passed.
                If .ContainsKey(terminalId) Then
                    Dim lhQue As LhCmdQueue = CType(Me.sendCmdCache(terminalId), LhCmdQueue)
                    lhQue.RemoveCmd(cmd)
                End If

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveCmdCache")
        End Try
    End Sub

    '添加命令。加入队列
    Public Sub AddCmd(terminalId As String, cmd As Byte, cmdStr As Byte())
        Try
            ' A null payload is dropped before touching the table, so no terminal entry is created
            ' for it.
            If cmdStr Is Nothing Then
                Return
            End If

            With Me.sendCmdCache
                ' Locking makes the ContainsKey test and Add one step, so two threads adding the
                ' first command for the same new terminal cannot both reach Add, which throws on a
                ' duplicate key.
                SyncLock .SyncRoot
                    If .ContainsKey(terminalId) Then
                        Dim lhQue As LhCmdQueue = CType(Me.sendCmdCache(terminalId), LhCmdQueue)
                        lhQue.AddCmd(cmd, cmdStr)
                    Else
                        Dim lhQue As New LhCmdQueue()
                        lhQue.AddCmd(cmd, cmdStr)
                        .Add(terminalId, lhQue)
                    End If
                End SyncLock

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddCmdCache")
        End Try

    End Sub

    ''' <summary>
    ''' Marked Serializable because instances live inside the table that SaveMemFile writes out.
    ''' </summary>
    <Serializable()> _
    Private Class LhCmdQueue
        ''' <summary>
        ''' Holds the raw command bytes in arrival order, oldest at the head.
        ''' </summary>
        Private sendCmdCache As New Queue(Of Byte())( _
)

        Public Function GetCmdsCount() As Integer
            Return Me.sendCmdCache.Count()
        End Function

        Public Function GetFirstCmd() As Byte()
            Try
                ' Peek on an empty queue throws InvalidOperationException, which is logged before
                ' Nothing is returned.
                Return Me.sendCmdCache.Peek()
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdsList")
            End Try
            Return Nothing
        End Function

        Public Sub RemoveCmd(cmd As Byte)
            Try
                With sendCmdCache
                    ' Dequeue on an empty queue throws; the exception is logged and the queue
                    ' stays empty.
                    .Dequeue()
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveCmd")
            End Try
        End Sub
        Public Sub AddCmd(cmd As Byte, cmdStr As Object)
            Try
                With Me.sendCmdCache
                    ' The cmd code is not stored; a cmdStr that is not a Byte array fails the
                    ' cast, is logged, and nothing is queued.
                    .Enqueue(CType(cmdStr, Byte()))
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddCmd")
            End Try

        End Sub

    End Class

End Class
