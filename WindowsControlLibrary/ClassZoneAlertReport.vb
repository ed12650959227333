''' <summary>
''' Groups three ClassZoneAlert records for one zone: the previous exit, the entry and the exit.
''' From their SystemTime values it works out, in whole seconds, how long the vehicle was outside
''' before entering and how long it stayed inside, with string forms made by ConvertSecondToHourStr.
''' ToString and FromStr turn the whole group into one "|"-separated line and back, and each record
''' part is handled by ClassZoneAlert.
''' </summary>
Public Class ClassZoneAlertReport


    ''' <summary>
    ''' 出区域的上一次记录
    ''' </summary>
    Private lastOutZoneAlertValue As New ClassZoneAlert
    ''' <summary>
    ''' The duration properties read all three records, so each must be non-Nothing when they are
    ''' used; FromStr sets a record to Nothing when its part does not parse.
    ''' </summary>
    Public Property LastOutZoneAlert() As ClassZoneAlert
        Get
            Return Me.lastOutZoneAlertValue
        End Get
        Set(ByVal value As ClassZoneAlert)
            Me.lastOutZoneAlertValue = value
        End Set
    End Property

    ''' <summary>
    ''' 出区域记录
    ''' </summary>
    Private outZoneAlertValue As New ClassZoneAlert
    Public Property OutZoneAlert() As ClassZoneAlert
        Get
            Return Me.outZoneAlertValue
        End Get
        Set(ByVal value As ClassZoneAlert)
            Me.outZoneAlertValue = value
        End Set
    End Property
    ''' <summary>
    ''' 进区域记录
    ''' </summary>
    Private inZoneAlertValue As New ClassZoneAlert
    Public Property InZoneAlert() As ClassZoneAlert
        Get
            Return Me.inZoneAlertValue
        End Get
        Set(ByVal value As ClassZoneAlert)
            Me.inZoneAlertValue = value
        End Set
    End Property

    ''' <summary>
    ''' 停留时间秒(分钟显示用ZoneOutTimeString 
    ''' </summary>
    Public ReadOnly Property ZoneOutTime() As Long
        Get
            ' Either record still 未知 means there is no interval yet, so 0 is returned instead of a
            ' span measured from a default DateTime.
            If Me.InZoneAlert.ZoneAlertType = EnumZoneState.未知 Then
                Return 0
            End If
            If Me.LastOutZoneAlert.ZoneAlertType = EnumZoneState.未知 Then
                Return 0
            End If
            ' Seconds from the previous exit to this entry: exit 10:00:00 and entry 10:05:30 give
            ' 330, and an entry earlier than the exit gives a negative number.
            Return DateDiff(DateInterval.Second, Me.LastOutZoneAlert.SystemTime, Me.InZoneAlert.SystemTime)
        End Get
    End Property
    ''' <summary>
    ''' 停留时间M:S格式
    ''' </summary>
    Public ReadOnly Property ZoneOutTimeString() As String
        Get
            Return ConvertSecondToHourStr(ZoneOutTime)
        End Get
    End Property
    ''' <summary>
    ''' 在区域里待了多长时间秒(分钟显示用ZoneInTimeString )
    ''' </summary>
    Public ReadOnly Property ZoneInTimeString() As String
        Get
            Return ConvertSecondToHourStr(ZoneInTime)
        End Get
    End Property
    ''' <summary>
    ''' 在区域里待了多长时间秒
    ''' </summary>
    Public ReadOnly Property ZoneInTime() As Long
        Get

            If Me.OutZoneAlert.ZoneAlertType = EnumZoneState.未知 Then
                Return 0
            End If

            If Me.InZoneAlert.ZoneAlertType = EnumZoneState.未知 Then
                Return 0
            End If
            ' Seconds from entry to exit in the same way: entry 10:05:30 and exit 10:20:30 give
            ' 900.
            Return DateDiff(DateInterval.Second, Me.InZoneAlert.SystemTime, Me.OutZoneAlert.SystemTime)
        End Get
    End Property
    Private vsnValue As Integer
    Public Property Vsn() As Integer
        Get
            Return Me.vsnValue
        End Get
        Set(ByVal value As Integer)
            Me.vsnValue = value
        End Set
    End Property
    ''' <summary>
    ''' 获取一个可转的类串
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Four parts, Vsn followed by the three records; the records use "*" inside, so "|" only
        ' ever separates the parts.
        Return Vsn & "|" & Me.LastOutZoneAlert.ToString() & "|" & Me.InZoneAlert.ToString & "|" & Me.OutZoneAlert.ToString()
    End Function
    ''' <summary>
    ''' 从某个字符串反出这个类
    ''' </summary>
    Public Function FromStr(ByVal recStr As String) As ClassZoneAlertReport
        Try
            Dim vstr() As String = recStr.Split("|")
            If vstr.Length < 3 Then
                Return Nothing
            End If
            Dim index = 0
            Vsn = vstr(index)
            index += 1
            ' FromString fills the existing record and returns it, or returns Nothing on failure,
            ' and that result replaces the record.
            Me.LastOutZoneAlert = Me.LastOutZoneAlert.FromString(vstr(index))
            index += 1
            Me.InZoneAlert = Me.InZoneAlert.FromString(vstr(index))
            index += 1
            Me.OutZoneAlert = Me.OutZoneAlert.FromString(vstr(index))
            Return Me
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZoneAlertReport_FromStr")
        End Try
        Return Nothing
    End Function

End Class
