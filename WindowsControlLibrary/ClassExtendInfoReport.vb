''' <summary>
''' Pairs an earlier and a later ClassSendMsg snapshot of one vehicle and derives totals between
''' them: elapsed seconds, oil change, distance, peak speed, temperature and weight differences.
''' ToString writes the pair and Sn as "pre#cur#sn", and FromString parses that same layout back
''' into the existing snapshot objects. ToStringTxt and AddStr render readable summaries, and each
''' returns an empty string if building it throws.
''' </summary>
<Serializable()> _
Public Class ClassExtendInfoReport
    Private vehicleNoValue As String
    ''' <summary>
    ''' Both snapshots start as new objects. FromString relies on that, because it fills them in
    ''' place rather than replacing them; setting either to Nothing makes the totals throw.
    ''' </summary>
    Private preExtendInfoValue As New ClassSendMsg
    Private curExtendInfoValue As New ClassSendMsg
    Private tagValue As Object
    Private runStateValue As EnumCarRunState
    Private oilStateValue As EnumOilState
    Private snValue As Integer
    Public Property VehicleNo() As String
        Get
            Return vehicleNoValue
        End Get
        Set(ByVal value As String)
            vehicleNoValue = value
        End Set
    End Property
    Public Property PreExtendInfo() As ClassSendMsg
        Get
            Return preExtendInfoValue
        End Get
        Set(ByVal value As ClassSendMsg)
            preExtendInfoValue = value
        End Set
    End Property
    Public Property CurExtendInfo() As ClassSendMsg
        Get
            Return curExtendInfoValue
        End Get
        Set(ByVal value As ClassSendMsg)
            curExtendInfoValue = value
        End Set
    End Property
    Public Property Tag() As Object
        Get
            Return tagValue
        End Get
        Set(ByVal value As Object)
            tagValue = value
        End Set
    End Property
    Public Property RunState() As EnumCarRunState
        Get
            Return runStateValue
        End Get
        Set(ByVal value As EnumCarRunState)
            runStateValue = value
        End Set
    End Property
    Public Property OilState() As EnumOilState
        Get
            Return oilStateValue
        End Get
        Set(ByVal value As EnumOilState)
            oilStateValue = value
        End Set
    End Property
    ''' <summary>
    ''' Seconds between the two MyRecDate values. The result is negative when the current snapshot
    ''' is earlier.
    ''' </summary>
    Public ReadOnly Property TotalRecTime() As Integer
        Get
            Return DateDiff(DateInterval.Second, PreExtendInfo.MyRecDate, CurExtendInfo.MyRecDate)
        End Get
    End Property
    Public ReadOnly Property TotalTime() As Integer
        Get
            Return DateDiff(DateInterval.Second, PreExtendInfo.SystemTime, CurExtendInfo.SystemTime)
        End Get
    End Property
    Public ReadOnly Property TotalTimeStr() As String
        Get
            Return ModuleFuctions.ConvertSecondToHourStr(TotalTime)
        End Get
    End Property
    ''' <summary>
    ''' Signed difference, current minus previous. A drop from 80.5 to 62.0 gives -18.5.
    ''' </summary>
    Public ReadOnly Property TotalOil() As Single
        Get
            Return CurExtendInfo.Oil - PreExtendInfo.Oil
        End Get
    End Property
    Public ReadOnly Property TotalOilStr() As String
        Get
            Return TotalOil.ToString("f2")
        End Get
    End Property
    ''' <summary>
    ''' Uses the same subtraction as TotalOil, so both report the same number.
    ''' </summary>
    Public ReadOnly Property TotalAddOil() As Single
        Get
            Return CurExtendInfo.Oil - PreExtendInfo.Oil
        End Get
    End Property
    Public ReadOnly Property TotalAddOilStr() As String
        Get
            Return TotalAddOil.ToString("f2")
        End Get
    End Property
    Public ReadOnly Property TotalDistance() As Single
        Get
            ' Absolute difference divided by 1000. For example, readings of 125000 and 127500 give
            ' 2.5 whichever snapshot is larger.
            Return Math.Abs((CurExtendInfo.Distance - PreExtendInfo.Distance) / 1000)
        End Get
    End Property
    Public ReadOnly Property TotalDistanceStr() As String
        Get
            Return TotalDistance.ToString("f2")
        End Get
    End Property
    ''' <summary>
    ''' Reports the larger of the two MyRecSpeed values, not an average.
    ''' </summary>
    Public ReadOnly Property TotalSpeed() As Single
        Get
            If CurExtendInfo.MyRecSpeed > PreExtendInfo.MyRecSpeed Then
                Return CurExtendInfo.MyRecSpeed
            Else
                Return PreExtendInfo.MyRecSpeed
            End If
        End Get
    End Property
    Public ReadOnly Property TotalspeedStr() As String
        Get
            Return TotalSpeed.ToString("f2")
        End Get
    End Property
    Public ReadOnly Property TotalTempStr() As Single
        Get
            Return TotalTemp.ToString("f2")
        End Get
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
    ''' Absolute difference, so a rise or a fall of 3 degrees both give 3.
    ''' </summary>
    Public ReadOnly Property TotalTemp() As Single
        Get
            Return Math.Abs(CurExtendInfo.temp - PreExtendInfo.temp)
        End Get
    End Property
    ''' <summary>
    ''' Signed, unlike TotalTemp, so a loss of weight comes out negative.
    ''' </summary>
    Public ReadOnly Property TotalWeight() As Single
        Get
            Return CurExtendInfo.weight - PreExtendInfo.weight
        End Get
    End Property
    ''' <summary>
    ''' Uses the signed oil difference, and the distance total is already divided by 1000.
    ''' </summary>
    Public Function ToStringTxt() As String
        Try
            Return String.Format("开始时间：{0},结束时间：{1},总时间：{2},开始油量:{3}，结束油量：{4},耗油量：{5},开始里程：{6}，结束里程：{7},总里程：{8}", _
               PreExtendInfo.SystemTime, CurExtendInfo.SystemTime, TotalTimeStr, PreExtendInfo.CurrentOilStr, CurExtendInfo.CurrentOilStr, _
               TotalOilStr, PreExtendInfo.CurrentDistanceStr, CurExtendInfo.CurrentDistanceStr, TotalDistanceStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExtendInfoOilReport_ToString")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' For example, Sn 7 produces "&lt;pre&gt;#&lt;cur&gt;#7", which is the layout FromString
    ''' expects.
    ''' </summary>
    Public Overrides Function ToString() As String
        Try
            Return PreExtendInfo.ToStringForExtend() + "#" + CurExtendInfo.ToStringForExtend() + "#" + CStr(Sn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExtendInfoReport_ToString")
        End Try
        Return String.Empty
    End Function
    Public Sub FromString(ByVal enTireStr As String)

        Try
            Dim temp() As String = enTireStr.Split("#"c)
            ' With fewer than three '#' parts, nothing changes. Any parts after the third are
            ' ignored.
            If temp.Length >= 3 Then
                PreExtendInfo.FromStrForExtend(temp(0))
                CurExtendInfo.FromStrForExtend(temp(1))
                ' If this conversion fails, both snapshots have already been updated and only Sn
                ' keeps its old value.
                Sn = CInt(temp(2))
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExtendInfoReport_FromString")
        End Try
    End Sub
    Public Function AddStr() As String
        Try
            Return String.Format("开始时间：{0},结束时间：{1},总时间：{2},开始油量:{3}，结束油量：{4},加油量：{5}", _
               PreExtendInfo.SystemTime, CurExtendInfo.SystemTime, TotalTimeStr, PreExtendInfo.CurrentOilStr, CurExtendInfo.CurrentOilStr, _
               TotalAddOilStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExtendInfoOilReport_AddStr")
        End Try
        Return String.Empty
    End Function
    Public Sub New()

    End Sub

End Class
