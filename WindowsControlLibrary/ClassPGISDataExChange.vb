' Watches one directory for changes to a single named file and reads that file about a second
' after a change, through ClassXMLOpr, raising recXmlCommand with the parsed commands. A change
' only switches the timer on, and the Elapsed handler switches it off before reading, so several
' Changed events within that second lead to one read. Add, Init and WriteToFile pass straight to
' the same ClassXMLOpr instance.
Imports System.IO
Imports System.Threading
Imports System.Timers

Public Class ClassPGISDataExChange

    WithEvents fsw As New FileSystemWatcher
    Event recXmlCommand(o As Object, xmlCmdList As List(Of ClassXmlCmd))
    Private xmlManager As New ClassXMLOpr

    WithEvents updateTimer As New Timers.Timer
    Private writeFile As String

    Public Sub New(dirName As String, mf As String)
        Try
            With fsw
                .Path = dirName
                .NotifyFilter = (System.IO.NotifyFilters.LastAccess Or System.IO.NotifyFilters.LastWrite Or System.IO.NotifyFilters.FileName Or System.IO.NotifyFilters.DirectoryName)
                ' mf is both the watcher filter and the file name ReadFromFile opens, so it must
                ' be a plain file name, not a wildcard pattern.
                fsw.Filter = mf
                writeFile = mf
                fsw.EnableRaisingEvents = True
            End With

            With updateTimer
                .Interval = 1000.0
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPGISDataExChange_New")
        End Try
    End Sub

    Public Sub Add(cmd As EnumXMLCommand, subCmd As EnumXMLSubCommand, value As String)
        xmlManager.Add(cmd, subCmd, value)
    End Sub

    Public Function WriteToFile(fileName As String) As Boolean
        Return xmlManager.WriteToFile(fileName)
    End Function

    Public Sub Init()
        xmlManager.Init()
    End Sub

    Public Function ReadFromFile() As List(Of ClassXmlCmd)
        Return xmlManager.ReadFromFile(fsw.Path & "\" & writeFile)
    End Function

    Private Sub fsw_Changed(sender As Object, e As System.IO.FileSystemEventArgs) Handles fsw.Changed
        Try
            updateTimer.Enabled = True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "fsw_Changed")
        End Try
    End Sub

    Private Sub fsw_Created(sender As Object, e As System.IO.FileSystemEventArgs) Handles fsw.Created

    End Sub

    Private Sub fsw_Deleted(sender As Object, e As System.IO.FileSystemEventArgs) Handles fsw.Deleted

    End Sub

    Private Sub fsw_Disposed(sender As Object, e As System.EventArgs) Handles fsw.Disposed

    End Sub

    Private Sub fsw_Error(sender As Object, e As System.IO.ErrorEventArgs) Handles fsw.Error
    End Sub

    Private Sub fsw_Renamed(sender As Object, e As System.IO.RenamedEventArgs) Handles fsw.Renamed
    End Sub

    ''' <summary>
    ''' With no SynchronizingObject set, Elapsed runs on a thread-pool thread, so recXmlCommand
    ''' handlers run there too; the sender passed on is the timer.
    ''' </summary>
    Private Sub updateTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles updateTimer.Elapsed
        Try
            ' AutoReset stays at its default of true, so switching off first keeps this to one
            ' read per burst.
            updateTimer.Enabled = False
            Dim xmlCmdList As List(Of ClassXmlCmd) = ReadFromFile()
            RaiseEvent recXmlCommand(sender, xmlCmdList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "updateTimer_Elapsed")
        End Try
    End Sub

End Class
