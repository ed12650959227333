' Routes outgoing data to connected TITCP clients by terminal ID. SetTrack records which terminal
' IDs a connection listens for, in socketHash by socket handle and in tidHash by terminal ID.
' BatchTrack looks a terminal ID up in tidHash and sends over that connection if it is still
' connected. When several connections claim the same ID, the latest SetTrack wins. Entries are
' dropped when a client raises clientDispose, or by a 30-second timer sweep that removes
' connections that are no longer connected.
Imports System.Timers
Imports System.Threading

Public Class ClassTrackTidManager
    ''' <summary>
    ''' Maps a socket handle to the ClassSocketTid for that connection, whose TidList holds every
    ''' terminal ID it registered. The table is wrapped with Hashtable.Synchronized because the
    ''' timer sweep runs on a thread-pool thread.
    ''' </summary>
    Private socketHash As System.Collections.Hashtable = Hashtable.Synchronized(New System.Collections.Hashtable)
    ''' <summary>
    ''' Maps a terminal ID to its own ClassSocketTid, built separately from the socketHash entry;
    ''' its Itcp is the connection that last claimed that ID.
    ''' </summary>
    Private tidHash As System.Collections.Hashtable = Hashtable.Synchronized(New System.Collections.Hashtable)
    Private WithEvents checkTimer As System.Timers.Timer

    ''' <summary>
    ''' One connection record: the TITCP to send on, when it was last registered, and the terminal
    ''' IDs it listens for.
    ''' </summary>
    Private Class ClassSocketTid
        Public Sub SendData(ByVal b() As Byte)
            ' Sends only while the connection reports Connected; a Nothing array or connection is
            ' ignored.
            If (Not b Is Nothing) And (Not Itcp Is Nothing) And (Not b Is Nothing) Then
                If Me.Itcp.Connected Then
                    Me.Itcp.Send(b)
                End If
            End If
        End Sub
        Public Sub SendData(ByVal sendData As String)
            If (Not sendData Is Nothing) Then
                ' Empty strings are dropped as well as Nothing.
                If (sendData.Length > 0) And (Not Itcp Is Nothing) Then
                    If Me.Itcp.Connected Then
                        Me.Itcp.Send(sendData)
                    End If
                End If
            End If
        End Sub
        Public Property Itcp As TITCP
            Get
                Return Me.itcpValue
            End Get
            Set(value As TITCP)
                Me.itcpValue = value
            End Set
        End Property
        Public Property ListenTime As Date
            Get
                Return Me.listenTimeValue
            End Get
            Set(value As Date)
                Me.listenTimeValue = value
            End Set
        End Property

        Public Property TidListStr As String
            Get
                Return Me.tidListStrValue
            End Get
            Set(value As String)
                Me.tidListStrValue = value

                ' Splitting on single spaces leaves empty tokens for repeated spaces, which are
                ' skipped; for example "T1  T2" gives TidList {T1, T2}. Duplicates are kept. A
                ' Nothing value makes Split throw after the string field has already been set.
                Dim tempStrArray1 = value.Split(New Char() {" "c})
                Me.TidList.Clear()
                For Each tempStr1 In tempStrArray1
                    Dim tempStr2 = Trim(tempStr1)
                    If tempStr2.Length > 0 Then
                        Me.TidList.Add(tempStr1)
                    End If
                Next
            End Set
        End Property
        Public Property TidList As List(Of String)
            Get
                Return Me.tidListValue
            End Get
            Set(value As List(Of String))
                Me.tidListValue = value
            End Set
        End Property

        Private itcpValue As TITCP
        Private listenTimeValue As Date = Now()
        Private tidListStrValue As String
        Private tidListValue As New List(Of String)
    End Class
    Public Sub New()
        checkTimer = New System.Timers.Timer()
        checkTimer.Interval = 30000
    End Sub
    Public Sub SetTrack(ByVal tidListStr As String, ByVal itcp As TITCP)
        Try

            If Not itcp Is Nothing Then
                Dim socketTid As ClassSocketTid
                socketTid = socketHash.Item(itcp.socketHandle)
                If Not socketTid Is Nothing Then
                    ' Unregister the previous IDs first, but only those whose route still points
                    ' at this connection, so an ID that another connection has since claimed keeps
                    ' its route.
                    For Each oldTid In socketTid.TidList
                        Dim oldRoute As ClassSocketTid = tidHash.Item(oldTid)
                        If Not oldRoute Is Nothing AndAlso oldRoute.Itcp Is itcp Then
                            tidHash.Remove(oldTid)
                        End If
                    Next
                    ' Assigning the string rebuilds TidList, which the loop below walks.
                    socketTid.TidListStr = tidListStr
                    socketTid.ListenTime = Now()

                    ' Remove then Add stores the same object again; Add alone would throw on the
                    ' existing key.
                    socketHash.Remove(itcp.socketHandle)
                    socketHash.Add(itcp.socketHandle, socketTid)
                Else
                    socketTid = New ClassSocketTid
                    With socketTid
                        .ListenTime = Now()
                        .Itcp = itcp
                        .TidListStr = tidListStr
                    End With
                    socketHash.Add(itcp.socketHandle, socketTid)
                    ' Removing before adding leaves a single subscription even if this TITCP was
                    ' hooked earlier.
                    RemoveHandler itcp.clientDispose, AddressOf ClientDispose
                    AddHandler itcp.clientDispose, AddressOf ClientDispose
                End If
                ' Each ID gets, or reuses, its own route record pointing at this connection,
                ' overwriting whichever connection claimed it before.
                For Each tempTid In socketTid.TidList
                    Dim socketTid2 As ClassSocketTid
                    socketTid2 = tidHash.Item(tempTid)
                    If socketTid2 Is Nothing Then
                        socketTid2 = New ClassSocketTid
                        With socketTid2
                            .Itcp = itcp
                            .ListenTime = Now()
                            .TidListStr = tidListStr
                        End With
                        tidHash.Add(tempTid, socketTid2)
                    Else
                        With socketTid2
                            .Itcp = itcp
                            .ListenTime = Now()
                            .TidListStr = tidListStr
                        End With
                        tidHash.Remove(tempTid)
                        tidHash.Add(tempTid, socketTid2)
                    End If
                Next
                ' Starting a timer that is already running has no effect; the timer keeps sweeping
                ' until ClientDispose finds socketHash empty.
                checkTimer.Start()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTrackTid_SetTrack")
        End Try

    End Sub
    ''' <summary>
    ''' Unknown terminal IDs are silently ignored.
    ''' </summary>
    Public Sub BatchTrack(ByVal tid As String, ByVal sendData As String)
        Try
            Dim socketTid As ClassSocketTid = tidHash.Item(tid)
            If Not socketTid Is Nothing Then
                socketTid.SendData(sendData)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTrackTid_BatchTrackSTR")
        End Try
    End Sub
    Public Sub BatchTrack(ByVal tid As String, ByVal sendData() As Byte)
        Try
            Dim socketTid As ClassSocketTid = tidHash.Item(tid)
            If Not socketTid Is Nothing Then
                socketTid.SendData(sendData)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTrackTid_BatchTrackB")
        End Try
    End Sub

    ''' <summary>
    ''' Handler for TITCP.clientDispose: drops the connection's ID routes that still point to it,
    ''' removes its socket entry, and stops the sweep once no connections remain.
    ''' </summary>
    Public Sub ClientDispose(ByVal sender As Object, ByVal socketHandle As Integer)
        Try
            Dim socketTid As ClassSocketTid = socketHash.Item(socketHandle)
            If Not socketTid Is Nothing Then
                For Each tempTid In socketTid.TidList
                    Dim socketTid2 As ClassSocketTid = tidHash.Item(tempTid)
                    If Not socketTid2 Is Nothing AndAlso socketTid2.Itcp Is socketTid.Itcp Then
                        tidHash.Remove(tempTid)
                    End If
                Next
                socketHash.Remove(socketHandle)
            End If
            If socketHash.Count = 0 Then
                checkTimer.Stop()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTrackTid_ClientDispose")
        End Try

    End Sub

    Private Sub checkTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            Dim offTitcpList As New List(Of ClassSocketTid)
            Dim socketSnapshot As New System.Collections.ArrayList
            ' Enumerating a synchronized Hashtable is not thread-safe, so the values are copied
            ' under its SyncRoot before they are walked.
            SyncLock socketHash.SyncRoot
                socketSnapshot.AddRange(socketHash.Values)
            End SyncLock
            ' The code collects first and removes afterwards so the tables are not changed during
            ' the scan; records with no TITCP count as disconnected.
            For Each tempSocketTid As ClassSocketTid In socketSnapshot
                If Not tempSocketTid Is Nothing Then
                    If Not tempSocketTid.Itcp Is Nothing Then
                        If tempSocketTid.Itcp.Connected Then
                            Continue For
                        Else
                            offTitcpList.Add(tempSocketTid)
                            Continue For
                        End If
                    Else
                        offTitcpList.Add(tempSocketTid)
                        Continue For
                    End If
                Else

                End If
            Next

            For Each tempSocketTid As ClassSocketTid In offTitcpList
                ' Each record is cleaned up in its own Try, so one failure does not stop the rest.
                Try
                    For Each tempTid In tempSocketTid.TidList
                        Dim socketTid2 As ClassSocketTid = tidHash.Item(tempTid)
                        If Not socketTid2 Is Nothing AndAlso socketTid2.Itcp Is tempSocketTid.Itcp Then
                            tidHash.Remove(tempTid)
                        End If
                    Next
                    ' A record without a TITCP has no known socket handle, so its socketHash entry
                    ' stays; the timer is not stopped here even if socketHash becomes empty.
                    If Not tempSocketTid.Itcp Is Nothing Then
                        socketHash.Remove(tempSocketTid.Itcp.socketHandle)
                    End If
                Catch ex2 As Exception
                    My.Application.Log.WriteException(ex2, TraceEventType.Critical, "checkTimer_Elapsed1")
                End Try

            Next

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "checkTimer_Elapsed")
        End Try
    End Sub

End Class
