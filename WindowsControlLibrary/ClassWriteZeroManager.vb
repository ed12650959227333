''' <summary>
''' Decides, per tid, whether a record should be written when its speed is zero, so that a stopped
''' source is written only every few records, and limits batching for each tid to once per 30
''' seconds. Per-tid state lives in ClassWriteZero entries kept in a synchronized hashtable. Only
''' IsNeedWrite adds entries, so IsNeedBatch returns True for any tid that IsNeedWrite has not yet
''' seen. ZeroNum sets how many zero-speed records are skipped between writes.
''' </summary>
Public Class ClassWriteZeroManager

    ''' <summary>
    ''' The value passed here replaces the default of 5. Zero or a negative value turns suppression
    ''' off, because IsNeedWrite then returns True for every record.
    ''' </summary>
    Sub New(ByVal zn As Integer)
        ZeroNum = zn
    End Sub

    ''' <summary>
    ''' 同一条记录,0速度循环写入的次数
    ''' </summary>      
    Private zeroNumValue As Integer=5
    Public Property ZeroNum() As Integer
        Get
            Return zeroNumValue
        End Get
        Set(ByVal value As Integer)
            zeroNumValue = value
        End Set
    End Property

    ''' <summary>
    ''' Keyed by tid, with ClassWriteZero values. Synchronized makes each single call thread-safe,
    ''' while IsNeedWrite and ToString also lock SyncRoot so their lookup-then-change and
    ''' enumeration steps run as one unit.
    ''' </summary>
    Private wrZeroList As Hashtable = Hashtable.Synchronized(New Hashtable())

    Public Function GetWriteZeroListCount() As Integer
       Return wrZeroList.Count
    End Function

    Public Function IsNeedBatch(ByVal tid As String) As Boolean
        Dim wz As ClassWriteZero = wrZeroList(tid)
        If wz Is Nothing Then
            Return True
        End If
        ' DateDiff in seconds counts second boundaries crossed, so this is True once more than 30
        ' have passed since batchDate. The date is then restamped, which blocks further batches
        ' for that tid for the next 30 seconds.
        If DateDiff(DateInterval.Second, wz.batchDate, Now()) > 30 Then
            wz.batchDate = Now 
            Return True
        End If
        Return false
    End Function

    ''' <summary>
    ''' With ZeroNum 5, a new tid's first zero-speed record is written and its count is set to 5.
    ''' The second is also written, since 5 is not below 5 and the count resets to 0. The next five
    ''' are skipped while the count climbs from 1 to 5, and the eighth is written again. After the
    ''' start, one zero-speed record in six is kept.
    ''' </summary>
    Public Function IsNeedWrite(ByVal tid As String,ByVal recSpeed As Integer) As Boolean
        Try
            If ZeroNum > 0 Then
                SyncLock wrZeroList.SyncRoot
                    Dim wz As ClassWriteZero = wrZeroList(tid) 
                    If Not wz Is Nothing Then
                        With wz
                            If recSpeed = 0 Then
                                .LastSpeedIsZero = True
                                If .WriteZeroDataCount < ZeroNum Then
                                    .WriteZeroDataCount += 1
                                    Return False
                                Else
                                    .WriteZeroDataCount = 0
                                End If
                            Else
                                .LastSpeedIsZero = False
                                ' A moving record sets the count to ZeroNum, so the next
                                ' zero-speed record is written at once and records the stop.
                                .WriteZeroDataCount = ZeroNum
                            End If
                        End With
                    Else
                        wz = New ClassWriteZero()
                        wz.Tid = tid
                        If recSpeed = 0 Then
                            wz.LastSpeedIsZero = True
                            ' Both branches start the count at ZeroNum, so whichever speed a new
                            ' tid first reports, its next zero-speed record is also written.
                            wz.WriteZeroDataCount = ZeroNum
                        Else
                            wz.LastSpeedIsZero = False
                            wz.WriteZeroDataCount = ZeroNum
                        End If
                        wrZeroList.Add(tid,wz)
                        Return True
                    End If
                End SyncLock
            End If
            Return True
        Catch ex As Exception
            ' Any failure is logged and the record is treated as not needing a write.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsNeedWrite")
        End Try
        Return false
    End Function

    Public Overrides Function ToString() As String
        Try            
            Dim sb As New System.Text.StringBuilder
            ' The lock keeps IsNeedWrite from adding entries while Values is being enumerated. On
            ' any failure an empty string is returned.
            SyncLock wrZeroList.SyncRoot
                For Each i As ClassWriteZero In wrZeroList.Values
                    sb.Append(String.Format("{0}{1}",i.ToString(),vbNewLine))
                Next
            End SyncLock
            Return sb.ToString()
        Catch
        End Try
        Return String.Empty
    End Function

End Class

Public Class ClassWriteZero
    Sub New()
        With Me
            ' Starting batchDate 120 seconds back puts it outside IsNeedBatch's 30-second window,
            ' so a fresh entry's first batch check succeeds.
            .batchDate = DateAdd(DateInterval.Second, -120, Now())
            .Tid = ""
        End With
    End Sub

    Private tIdData As String
    Public Property Tid() As String
        Get
            Return tIdData
        End Get
        Set(value As String)
            tIdData = value
        End Set
    End Property

    Private writeZeroDataCountData As Integer
    Public Property WriteZeroDataCount() As Integer
        Get
            Return writeZeroDataCountData
        End Get
        Set(value As Integer)
            writeZeroDataCountData = value
        End Set
    End Property

    Private lastSpeedIsZeroData As Boolean
    Public Property LastSpeedIsZero() As Boolean
        Get
            Return lastSpeedIsZeroData
        End Get
        Set(value As Boolean)
            lastSpeedIsZeroData = value
        End Set
    End Property

    Private batchDateValue As DateTime
    Public Property batchDate() As DateTime
        Get
            Return batchDateValue
        End Get
        Set(value As DateTime)
            batchDateValue = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("wz:{0}-{1}-{2};", Tid,WriteZeroDataCount,LastSpeedIsZero)
    End Function 
End Class
