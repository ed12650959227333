' Reassembles photos that arrive in numbered packets, keyed by tid. Add keeps one ClassPhoto per
' tid in a synchronized Hashtable and passes each packet to it. The photo's RecEntirePhoto event
' is raised again as recEntireTerminalPhoto. In this class, entries leave the table only through a
' timer that runs every 10 seconds and removes those whose IsExpired is true.
Imports System.Timers

Namespace MelmeMex
    Public Class ClassPhotoManager
        ''' <summary>
        ''' The synchronized wrapper protects single operations only; enumeration still needs
        ''' SyncRoot, as the timer handler does.
        ''' </summary>
        Dim photosHash As Hashtable = Hashtable.Synchronized(New Hashtable)
        ''' <summary>
        ''' A System.Timers timer raises Elapsed on a thread-pool thread every 10000 ms, so it runs
        ''' concurrently with Add.
        ''' </summary>
        WithEvents checkTimer As New System.Timers.Timer(10000)

        Public Sub New()
            checkTimer.Start()
        End Sub

        Public Sub Add(ByVal tid As String, ByVal index As Short, ByVal total As Short, ByVal packet() As Byte)
            ' The Hashtable indexer returns Nothing for an unknown tid, which selects the
            ' new-photo branch.
            Dim tmpPhotoClass As ClassPhoto = photosHash(tid)
            If tmpPhotoClass Is Nothing Then
                tmpPhotoClass = New ClassPhoto
                With tmpPhotoClass
                    .tid = tid
                    .total = total
                    .recDate = DateAndTime.Now
                    .Add(index, total, packet, tid)
                End With
                ' Removing before adding guarantees that recEntirePhoto is attached once.
                RemoveHandler tmpPhotoClass.RecEntirePhoto, AddressOf recEntirePhoto
                AddHandler tmpPhotoClass.RecEntirePhoto, AddressOf recEntirePhoto
                photosHash.Add(tid, tmpPhotoClass)
            Else
                tmpPhotoClass.Add(index, total, packet, tid)
                photosHash(tid) = tmpPhotoClass
            End If

        End Sub
        Public Sub recEntirePhoto(ByVal sender As Object, tid As String, photo() As Byte)
            RaiseEvent recEntireTerminalPhoto(sender, tid, photo)
        End Sub
        Public Event recEntireTerminalPhoto(ByVal sender As Object, tid As String, photo() As Byte)
        Private Sub checkTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
            Try
                Dim list As New List(Of ClassPhoto)
                ' Expired entries are collected under the lock and removed afterwards, because
                ' removing during enumeration would invalidate the enumerator.
                SyncLock photosHash.SyncRoot
                    For Each photoClass As ClassPhoto In photosHash.Values
                        If photoClass.IsExpired Then
                            list.Add(photoClass)
                        End If
                    Next
                End SyncLock
                For Each photoClass As ClassPhoto In list
                    photosHash.Remove(photoClass.tid)
                Next
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPhotoManager_checkTimer_Elapsed")

            End Try
        End Sub
    End Class
End Namespace
