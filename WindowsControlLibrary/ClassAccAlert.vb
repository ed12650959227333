''' <summary>
''' Holds one ACC on/off alert rule for a terminal and decides whether a received message should
''' raise it. Assigning DenyTime parses a slash-separated list of "start-end" HH:mm windows into
''' private ClassDenyTime objects, and IsInTime checks a message's clock time against them.
''' CheckIsNeedAlert combines the enabled flag, the date range from IsInDate and the time windows
''' from IsInTime. Three comma-joined text forms exist: ToString/FromStr carry all eleven fields,
''' ToCmdString/FromCmdStr carry the first six, and ToWebCmdString/FromWebCmdStr carry the same six
''' with booleans as bytes and dates as UTC milliseconds. Each parser reads from startIndex of an
''' already split array, in the same field order its writer uses.
''' </summary>
<Serializable> _
Public Class ClassAccAlert
    Private oprStateValue As EnumDatabaseOprState
    Private terminalIDValue As String
    Private accOffAlertValue As Boolean
    Private accOnAlertValue As Boolean
    Private centersnValue As Integer
    Private createDateValue As Date = Nothing
    Private isEnabledValue As Boolean
    Private denyTimeValue As String
    ''' <summary>
    ''' Rebuilt every time DenyTime is set and read only by IsInTime, so an alert whose DenyTime was
    ''' never assigned has no windows and IsInTime returns False for every time.
    ''' </summary>
    Private denyTimeList As New List(Of ClassDenyTime)

    Private endDateValue As Date = Nothing
    Private startDateValue As Date = Nothing
    Private alertDateValue As Date = Nothing

    Private vehiclesnValue As Integer
    Private snValue As Integer

    ''' <summary>
    ''' endDate is assigned before StartDate, so a new object has endDate no later than StartDate.
    ''' Because IsInDate uses strict comparisons, a fresh alert matches no date until the range is
    ''' set.
    ''' </summary>
    Public Sub New()
        Me.AlertDate = Now
        Me.createDate = Now
        Me.endDate = Now
        Me.StartDate = Now
    End Sub
    ''' <summary>
    ''' Returns True only when the alert is enabled, MyRecDate lies strictly inside the date range,
    ''' and its clock time falls in at least one deny window. VB's And does not short-circuit, so
    ''' IsInTime runs even when IsInDate is False.
    ''' </summary>
    Public Function CheckIsNeedAlert(ByVal sm As ClassSendMsg) As Boolean
        If Not Me.isEnabled Then
            Return False
        Else
            If Me.IsInDate(sm.MyRecDate) And Me.IsInTime(sm.MyRecDate) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    Public Property OprState() As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property
    Public Property Terminalid() As String
        Get
            Return terminalIDValue
        End Get
        Set(ByVal value As String)
            terminalIDValue = value
        End Set
    End Property
    Public Property accOffAlert() As Boolean
        Get
            Return accOffAlertValue
        End Get
        Set(ByVal value As Boolean)
            accOffAlertValue = value
        End Set
    End Property
    Public Property accOnAlert() As Boolean
        Get
            Return accOnAlertValue
        End Get
        Set(ByVal value As Boolean)
            accOnAlertValue = value
        End Set
    End Property
    Public Property centersn() As Integer
        Get
            Return centersnValue
        End Get
        Set(ByVal value As Integer)
            centersnValue = value
        End Set
    End Property
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property
    Public Property isEnabled() As Boolean
        Get
            Return isEnabledValue
        End Get
        Set(ByVal value As Boolean)
            isEnabledValue = value
        End Set
    End Property
    Public Property DenyTime() As String
        Get
            Return denyTimeValue
        End Get
        Set(ByVal value As String)
            ' The raw string is stored before parsing, so DenyTime still returns entries that
            ' ClassDenyTime.FromStr rejected. Those entries are dropped from the list without any
            ' error.
            denyTimeValue = value
            denyTimeList.Clear()
            For Each s As String In value.Split("/"c)
                ' Empty pieces come from leading, trailing or doubled slashes; "08:00-09:00//"
                ' yields one window.
                If s.Length > 0 Then
                    Dim ct As New ClassDenyTime
                    If ct.FromStr(s) Then
                        denyTimeList.Add(ct)
                    End If
                End If
            Next
        End Set
    End Property
    Public Property endDate() As Date
        Get
            Return endDateValue
        End Get
        Set(ByVal value As Date)
            endDateValue = value
        End Set
    End Property
    Public Property StartDate() As Date
        Get
            Return startDateValue
        End Get
        Set(ByVal value As Date)
            startDateValue = value
        End Set
    End Property
    Public Property AlertDate() As Date
        Get
            Return alertDateValue
        End Get
        Set(ByVal value As Date)
            alertDateValue = value
        End Set
    End Property
    ''' <summary>
    ''' Both bounds are exclusive: a message stamped exactly at StartDate or endDate is outside the
    ''' range.
    ''' </summary>
    Public Function IsInDate(ByVal d As Date) As Boolean
        Return CBool(IIf((d > StartDate) And (d < endDate), True, False))
    End Function

    Public Function IsInTime(ByVal recDate As Date) As Boolean
        ' Formatting to "HH:mm" drops seconds before conversion. The window bounds come from the
        ' same converter, so both sides are compared on one scale. A result of -1 means the
        ' converter failed.
        Dim I As Double = ConvertHHmmToInt(recDate.ToString("HH:mm"))
        If I = -1 Then
            Return False
        Else
            For Each cd As ClassDenyTime In denyTimeList
                If cd.IsInTime(CInt(I)) Then Return True
            Next
            Return False
        End If
    End Function

    Public Property Vehiclesn() As Integer
        Get
            Return vehiclesnValue
        End Get
        Set(ByVal value As Integer)
            vehiclesnValue = value
        End Set
    End Property
    Public Property Sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property
    ''' <summary>
    ''' Field order matches what FromStr reads: indexes 0 to 10 hold accOffAlert through centersn.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return .accOffAlert & "," & .accOnAlert & "," & .DenyTime & "," & _
        .StartDate & "," & .endDate & "," & .isEnabled & "," & .createDate & "," & _
        .Sn & "," & .Terminalid & "," & .Vehiclesn & "," & .centersn
        End With
    End Function
    ''' <summary>
    ''' The six fields here are the ones FromCmdStr reads back; createDate, Sn, Terminalid,
    ''' Vehiclesn and centersn are left out.
    ''' </summary>
    Public Function ToCmdString() As String
        With Me
            Return .accOffAlert & "," & .accOnAlert & "," & .DenyTime & "," & _
            .StartDate & "," & .endDate & "," & .isEnabled
        End With
    End Function
    Public Function FromCmdStr(ByVal myStr() As String, ByVal startIndex As Integer) As Boolean
        With Me
            Try
                ' For example, startIndex 2 needs at least 8 elements (indices 2 to 7). A
                ' conversion failure is logged and returns False, but fields assigned before it
                ' keep their new values.
                If myStr.Length < startIndex + 6 Then Return False
                Dim I As Integer = startIndex
                .accOffAlert = CBool(myStr(I)) : I = I + 1
                .accOnAlert = CBool(myStr(I)) : I = I + 1
                .DenyTime = myStr(I) : I = I + 1
                .StartDate = CDate(myStr(I)) : I = I + 1
                .endDate = CDate(myStr(I)) : I = I + 1
                .isEnabled = CBool(myStr(I))
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAccAlert_FromCmdStr")
            End Try
            Return False
        End With
    End Function
    Public Function ToWebCmdString() As String
        With Me
            ' ConvertBooleanToByte and ConvertDateToUtcMs are reversed by ConvertByteToBoolean and
            ' GetDateFromUtcMs in FromWebCmdStr, through CByte and CLng.
            Return ConvertBooleanToByte(.accOffAlert) & "," & ConvertBooleanToByte(.accOnAlert) & "," & .DenyTime & "," & _
            ConvertDateToUtcMs(.StartDate) & "," & ConvertDateToUtcMs(.endDate) & "," & ConvertBooleanToByte(.isEnabled)
        End With
    End Function
    Public Function FromWebCmdStr(ByVal myStr() As String, ByVal startIndex As Integer) As Boolean
        With Me
            Try
                ' The length rule is the same as FromCmdStr's. A non-numeric value makes CByte or
                ' CLng throw, which lands in the Catch and returns False.
                If myStr.Length < startIndex + 6 Then Return False
                Dim I As Integer = startIndex
                .accOffAlert = ConvertByteToBoolean(CByte(myStr(I))) : I = I + 1
                .accOnAlert = ConvertByteToBoolean(CByte(myStr(I))) : I = I + 1
                .DenyTime = myStr(I) : I = I + 1
                .StartDate = GetDateFromUtcMs(CLng(myStr(I))) : I = I + 1
                .endDate = GetDateFromUtcMs(CLng(myStr(I))) : I = I + 1
                .isEnabled = ConvertByteToBoolean(CByte(myStr(I)))
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAccAlert_FromWebCmdStr")
            End Try
            Return False
        End With
    End Function
    Public Function FromStr(ByVal myStr() As String, ByVal startIndex As Integer) As Boolean
        With Me
            Try
                ' Eleven consecutive elements are needed starting at startIndex. As in the other
                ' parsers, an exception part way through leaves the earlier fields already
                ' overwritten.
                If myStr.Length < startIndex + 11 Then Return False
                Dim I As Integer = startIndex
                .accOffAlert = CBool(myStr(I)) : I = I + 1
                .accOnAlert = CBool(myStr(I)) : I = I + 1
                .DenyTime = myStr(I) : I = I + 1
                .StartDate = CDate(myStr(I)) : I = I + 1
                .endDate = CDate(myStr(I)) : I = I + 1
                .isEnabled = CBool(myStr(I)) : I = I + 1
                .createDate = CDate(myStr(I)) : I = I + 1
                .Sn = CInt(myStr(I)) : I = I + 1
                .Terminalid = myStr(I) : I = I + 1
                .Vehiclesn = CInt(myStr(I)) : I = I + 1
                .centersn = CInt(myStr(I)) : I = I + 1
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAccAlert_FromStr")
            End Try
            Return False
        End With
    End Function
    <Serializable()> _
    Private Class ClassDenyTime
        Private endTimeValue As Double
        Private startTimeValue As Double
        ''' <summary>
        ''' When EndTime is greater than StartTime, the window is a normal inclusive range.
        ''' Otherwise it wraps past midnight: t matches if it is at or after StartTime (up to 86400)
        ''' or at or before EndTime. With "22:00-06:00", both late-evening and early-morning times
        ''' match. When the start equals the end, every t up to 86400 matches.
        ''' </summary>
        Public Function IsInTime(ByVal t As Integer) As Boolean
            If EndTime > StartTime Then
                Return CBool(IIf((t >= StartTime) And (t <= EndTime), True, False))
            Else
                Return CBool(IIf((t >= StartTime) And (t <= 86400), True, IIf((t <= EndTime), True, False)))
            End If
        End Function
        Public Property EndTime() As Double
            Get
                Return endTimeValue
            End Get
            Set(ByVal value As Double)
                endTimeValue = value
            End Set
        End Property
        Public Property StartTime() As Double
            Get
                Return startTimeValue
            End Get
            Set(ByVal value As Double)
                startTimeValue = value
            End Set
        End Property
        ''' <summary>
        ''' Only the first two dash-separated parts are used, and extra parts are ignored. StartTime
        ''' is assigned before EndTime is validated, so a False result can leave StartTime set. The
        ''' caller in DenyTime discards such objects.
        ''' </summary>
        Public Function FromStr(ByVal recStr As String) As Boolean
            Dim myArr() As String = recStr.Split("-"c)
            If myArr.Length < 2 Then Return False
            StartTime = ConvertHHmmToInt(myArr(0))
            If StartTime = -1 Then Return False
            EndTime = ConvertHHmmToInt(myArr(1))
            If EndTime = -1 Then Return False
            Return True
        End Function
    End Class
End Class
