''' <summary>
''' Holds one zone alert (Vsn, ZoneSn, ZoneName, alert state, speed and time) and turns it to and
''' from a line of fields separated by "*". ToString writes six fields in a fixed order, and
''' FromString reads them back by position into this same instance, so the two must change together.
''' ClassZoneAlertReport keeps three of these records, and ClassZoneReportFilter reacts to their
''' ZoneAlertType.
''' </summary>
Public Class ClassZoneAlert


    Private vsnValue As Integer
    Public Property Vsn() As Integer
        Get
            Return Me.vsnValue
        End Get
        Set(ByVal value As Integer)
            Me.vsnValue = value
        End Set
    End Property

    Private speedValue As UShort
    Public Property Speed() As UShort
        Get
            Return Me.speedValue
        End Get
        Set(ByVal value As UInt16)
            Me.speedValue = value
        End Set
    End Property

    Private zoneSnValue As Integer
    Public Property ZoneSn() As Integer
        Get
            Return Me.zoneSnValue
        End Get
        Set(ByVal value As Integer)
            Me.zoneSnValue = value
        End Set
    End Property
    Private zoneNameValue As String
    Public Property ZoneName() As String
        Get
            Return Me.zoneNameValue
        End Get
        Set(ByVal value As String)
            Me.zoneNameValue = value
        End Set
    End Property

    ''' <summary>
    ''' 上一个区域报警信息的状态
    ''' </summary>
    Private zoneAlertTypeValue As EnumZoneState
    Public Property ZoneAlertType() As EnumZoneState
        Get
            Return Me.zoneAlertTypeValue
        End Get
        Set(ByVal value As EnumZoneState)
            Me.zoneAlertTypeValue = value
        End Set
    End Property

    Private systemTimeValue As DateTime = New DateTime()
    Public Property SystemTime() As DateTime
        Get
            Return Me.systemTimeValue
        End Get
        Set(ByVal value As DateTime)
            Me.systemTimeValue = value
        End Set
    End Property

    Public Sub New()
        ' The -1 numbers and the 未知 state mark a record that has not been filled, and
        ' ClassZoneAlertReport returns zero durations while a record it reads is still 未知.
        Vsn = -1
        Me.Speed = 0
        SystemTime = New DateTime()
        ZoneAlertType = EnumZoneState.未知
        Me.ZoneName = String.Empty
        Me.ZoneSn = -1
    End Sub
    ''' <summary>
    ''' 获取一个可转的类串
    ''' </summary>
    Public Overrides Function ToString() As String
        ' The state is written as its number, not its name, so it must fit in a Byte (0 to 255),
        ' and FromString reads it back with CByte.
        Dim temp As Byte = ZoneAlertType
        ' Example: Vsn 7, ZoneSn 3, ZoneName "A", state number 1 and Speed 40 give "7*3*A*1*40*"
        ' followed by the time text; ZoneName must not contain "*" or every later field shifts
        ' when read back.
        Return Vsn & "*" & ZoneSn & "*" & ZoneName & "*" & temp & "*" & Speed & "*" & SystemTime
    End Function
    ''' <summary>
    ''' 从某个字符串反出这个类
    ''' </summary>
    Public Function FromString(ByVal s As String) As ClassZoneAlert
        Try
            Dim vstr() As String = s.Split("*")
            If vstr.Length < 5 Then
                Return Nothing
            End If
            Dim index = 0
            ' Each assignment converts text implicitly; a part that does not convert throws, the
            ' catch logs it and Nothing is returned, while fields assigned before it keep their
            ' new values.
            Vsn = vstr(index)
            index += 1
            ZoneSn = vstr(index)
            index += 1
            ZoneName = vstr(index)
            index += 1
            ZoneAlertType = CByte(vstr(index))
            index += 1
            Speed = vstr(index)
            index += 1
            SystemTime = vstr(index)
            ' Returns this same instance, so any caller already holding it sees the parsed values.
            Return Me
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZoneAlert_FromString")
        End Try
        Return Nothing
    End Function

End Class
