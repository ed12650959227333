' Keeps a cache of pending commands per terminal: an outer table maps terminal id to a
' SolnetroSubCmd, which holds its own table mapping command key to a String or Byte() payload.
' AddCmd creates a terminal's entry on first use and otherwise replaces that command's payload;
' GetCmd, RemoveCmd and RemoveTerminal read or prune entries. GetCmdCount and GetCmdsList walk
' every terminal under the outer table's SyncRoot. ReadMemFile and SaveMemFile load and store the
' whole outer table through helper calls using the cmdmem.data path.
Imports System.IO
Imports System.Text

Public Class ClassSolnetroCmdCache
    ''' <summary>
    ''' The Synchronized wrapper covers single calls only, so code that enumerates or does
    ''' check-then-add locks SyncRoot as well.
    ''' </summary>
    Private sendCmdCache As Hashtable = Hashtable.Synchronized(New Hashtable())
    Private writeLog As Boolean
    ''' <summary>
    ''' The file sits in the application's own directory.
    ''' </summary>
    Private memFile As String = My.Application.Info.DirectoryPath + "\cmdmem.data"

    Public Sub New(ByVal writeLog As Boolean)
        Me.writeLog = writeLog
    End Sub

    ''' <summary>
    ''' Adds up the command counts of all terminals; for example, terminals holding 3 and 1 commands
    ''' give 4. Holding SyncRoot keeps AddCmd from changing the table mid-enumeration, which would
    ''' make MoveNext throw.
    ''' </summary>
    Public Function GetCmdCount() As Integer
        Dim cmdlen As Integer

        SyncLock sendCmdCache.SyncRoot
        Dim deCmd As IDictionaryEnumerator = sendCmdCache.GetEnumerator()

        While deCmd.MoveNext()
            Dim de As DictionaryEntry = deCmd.Current
            Dim cmd As SolnetroSubCmd = de.Value
            cmdlen += cmd.GetCmdsCount()
        End While
        End SyncLock

        Return cmdlen
    End Function

    ''' <summary>
    ''' For one terminal with commands A = "x" and B = {1, 2}, the result is
    ''' "count:2,content:cmd:A,cmdStr:x;cmd:B,cmdStr:01-02;;". Each terminal's own list already ends
    ''' in ";", so a second ";" follows it. Hashtable enumeration order is not insertion order.
    ''' </summary>
    Public Function GetCmdsList() As String
        Dim cmdlen As Integer

        Dim strBuilder As StringBuilder = New StringBuilder()
        SyncLock sendCmdCache.SyncRoot
        Dim deCmd As IDictionaryEnumerator = sendCmdCache.GetEnumerator()

        While deCmd.MoveNext()
            Dim de As DictionaryEntry = deCmd.Current
            Dim scmd As SolnetroSubCmd = de.Value
            cmdlen += scmd.GetCmdsCount()
            strBuilder.Append(scmd.ToString() + ";")
        End While
        End SyncLock
        Return String.Format("count:{0},content:{1}", cmdlen, strBuilder.ToString())
    End Function

    ''' <summary>
    ''' The loaded table replaces the cache only when the helper returns a table; on Nothing the
    ''' current contents stay and a log entry is written.
    ''' </summary>
    Public Sub ReadMemFile()
        Dim c As Hashtable = ReadMemFile2Hashtable(memFile)
        If c Is Nothing Then
            My.Application.Log.WriteEntry("读取文件缓存失败")
            Return
        End If
        ' Later SyncLock blocks use the SyncRoot of this new table.
        sendCmdCache = c
    End Sub

    Public Sub SaveMemFile()
        ' A False result from the helper is only logged and is not raised to the caller.
        If Not SaveMemFileFromHashtable(memFile, sendCmdCache, "sendCmdCache", FileMode.Create) Then
            My.Application.Log.WriteEntry("保存内存文件失败")
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the terminal is unknown or when an exception has been logged.
    ''' </summary>
    Public Function GetCmdList(ByVal terminalid As String) As String

        Try
            With sendCmdCache
                If .ContainsKey(terminalid) Then
                    Dim scmd As SolnetroSubCmd = CType(sendCmdCache(terminalid), SolnetroSubCmd)
                    Return scmd.ToString()
                End If

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdListCache")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the payload that the terminal's table enumerates first, which is not necessarily the
    ''' oldest command. Returns Nothing for an unknown terminal or an empty command table.
    ''' </summary>
    Public Function GetCmd(ByVal terminalid As String) As Object
        Dim scmd1 As SolnetroSubCmd
        Try
            With sendCmdCache
                If .ContainsKey(terminalid) Then
                    scmd1 = DirectCast(sendCmdCache(terminalid), SolnetroSubCmd)
                    Return scmd1.GetFirstCmd()
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdListCache")
        End Try

        Return Nothing
    End Function

    Public Sub RemoveTerminal(ByVal tid As String)
        ' Hashtable.Remove does nothing when the key is absent.
        sendCmdCache.Remove(tid)
    End Sub
    ''' <summary>
    ''' The terminal entry stays even after its last command is removed; it then counts 0 and GetCmd
    ''' returns Nothing for it.
    ''' </summary>
    Public Sub RemoveCmd(ByVal terminalId As String, ByVal cmd As String)
        Dim scmd As SolnetroSubCmd
        Try
            With sendCmdCache
                If sendCmdCache.ContainsKey(terminalId) Then
                    scmd = CType(sendCmdCache(terminalId), SolnetroSubCmd)
                    scmd.RemoveCmd(cmd)
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveCmdCache")
        End Try
    End Sub

    ''' <summary>
    ''' Nothing payloads are dropped, so every stored value is non-null.
    ''' </summary>
    Public Sub AddCmd(ByVal terminalId As String, ByVal cmd As String, ByVal cmdStr As Object)
        Try
            Dim scmd As SolnetroSubCmd
            Dim scmd1 As SolnetroSubCmd
            If IsNothing(cmdStr) Then
                Exit Sub
            End If

            With sendCmdCache
                ' The lock makes the check and the Add one step, so two callers adding to the same
                ' new terminal cannot both reach Add, which would throw on a duplicate key.
                SyncLock .SyncRoot
                If sendCmdCache.ContainsKey(terminalId) Then
                    scmd = CType(sendCmdCache(terminalId), SolnetroSubCmd)
                    scmd.AddCmd(cmd, cmdStr)
                Else
                    scmd1 = New SolnetroSubCmd()
                    scmd1.AddCmd(cmd, cmdStr)
                    .Add(terminalId, scmd1)
                End If
                End SyncLock
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddCmdCache")
        End Try
    End Sub

    ''' <summary>
    ''' Serializable lets .NET formatters write instances as part of the outer table.
    ''' </summary>
    <Serializable>
    Private Class SolnetroSubCmd
        ''' <summary>
        ''' This is a separate per-terminal table keyed by command, not the outer cache with the
        ''' same name.
        ''' </summary>
        Private sendCmdCache As Hashtable = Hashtable.Synchronized(New Hashtable())

        Public Overrides Function ToString() As String
            Return GetCmdsList()
        End Function

        Function GetCmdsCount() As Integer
            Return sendCmdCache.Count
        End Function

        Function GetFirstCmd() As Object
            Try
                Dim deCmd As IDictionaryEnumerator = sendCmdCache.GetEnumerator()
                While deCmd.MoveNext()
                    Dim de As DictionaryEntry = deCmd.Current
                    Return de.Value

                End While
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdsList")
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Only String and Byte() payloads are listed; values of any other type are skipped.
        ''' BitConverter writes bytes as dash-separated hex pairs, so {&amp;H1A, &amp;H2B} gives
        ''' "1A-2B".
        ''' </summary>
        Function GetCmdsList() As String
            Try

                Dim deCmd As IDictionaryEnumerator = sendCmdCache.GetEnumerator()
                Dim strBuilder As StringBuilder = New StringBuilder()

                While deCmd.MoveNext()
                    Dim de As DictionaryEntry = deCmd.Current
                    If de.Value.GetType = GetType(String) Then
                        strBuilder.Append(String.Format("cmd:{0},cmdStr:{1};", de.Key, de.Value))
                    ElseIf de.Value.GetType = GetType(Byte()) Then
                        strBuilder.Append(String.Format("cmd:{0},cmdStr:{1};", de.Key, BitConverter.ToString(CType(de.Value, Byte()))))
                    End If

                End While

                Return strBuilder.ToString()
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdsList")
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Returns Nothing for an unknown key or after logging an exception.
        ''' </summary>
        Function GetCmd(ByVal cmd As String) As Object
            Try
                With sendCmdCache
                    If .ContainsKey(cmd) Then
                        Return .Item(cmd)
                    End If
                    Return Nothing
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmd")
            End Try
            Return Nothing
        End Function

        Sub RemoveCmd(ByVal cmd As String)
            Try
                Dim obj As Object
                With sendCmdCache
                    If .ContainsKey(cmd) Then
                        obj = sendCmdCache.Item(cmd)
                        .Remove(cmd)
                    End If
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "RemoveCmd")
            End Try
        End Sub

        ''' <summary>
        ''' Keeps one entry per command key: adding "A" again removes the old payload and stores the
        ''' new one.
        ''' </summary>
        Sub AddCmd(ByVal cmd As String, ByVal cmdStr As Object)
            Try
                With sendCmdCache
                    If Not .ContainsKey(cmd) Then
                        .Add(cmd, cmdStr)
                    Else
                        .Remove(cmd)
                        .Add(cmd, cmdStr)
                    End If
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddCmd")
            End Try
        End Sub

    End Class

End Class
