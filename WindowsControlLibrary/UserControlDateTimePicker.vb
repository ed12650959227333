' Combines a start picker, an end picker and a preset combo into a date-range selector that keeps
' its report text in step with the range. Load seeds the pickers through ModuleDateTimePicker and
' fills the combo, and only then sets isFirstLoad. Every later picker change, whether typed or
' made by a preset, goes through CheckDate. CheckDate repairs an end that falls before the start,
' rebuilds the three report strings and raises MyValueChange. A preset writes StartTime and then
' EndTime, so it can raise the event twice.
Imports System.Data.SqlClient
Public Class UserControlDateTimePicker
    ''' <summary>
    ''' Gate for CheckDate: while it is False, picker changes raise nothing. It stays False until
    ''' Load ends, and CheckDate clears it briefly while it moves the end picker itself.
    ''' </summary>
    Private isFirstLoad As Boolean
#Region "公共变量"
    Private reportTotalStringValue As String
    Private startTimeStringValue As String '具体日期
    Private endTimeStringValue As String '具体日期
#End Region
#Region "事件"
    Public Event MyValueChange(ByVal sender As Object, ByVal e As MyEventArgs)
#End Region


    ''' <summary>
    ''' The member names are what the combo shows and what gets parsed back, so renaming a member
    ''' changes both the display and its matching Case.
    ''' </summary>
    Private Enum EnumDateSelect
        今天 = 0
        昨天
        前天
        最近三天
        最近一周
        本月
        上月
    End Enum

    Private Sub UserControlDateTimePicker_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ModuleDateTimePicker.InitLoadOnDate(DateTimePickerStartTime, DateTimePickerEndTime)
        ' Binding can raise SelectedValueChanged before the gate is set below, so picker writes
        ' from that first preset raise no MyValueChange.
        Me.ComboBoxList.DataSource = [Enum].GetNames(GetType(EnumDateSelect))

        Me.isFirstLoad = True
        startTimeStringValue = ModuleDateTimePicker.GetReportStrings(DateTimePickerStartTime, PickerState.pickStart)
        endTimeStringValue = ModuleDateTimePicker.GetReportStrings(DateTimePickerEndTime, PickerState.pickEnd)
        ' The date in the text is today's, not the picked range's.
        reportTotalStringValue = "报表时间为：" + Now.ToString("yyyy年MM月dd日") + "，报表数据" + Me.startTimeStringValue + Me.endTimeStringValue
    End Sub

    Private Sub DateTimePickerStartTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePickerStartTime.ValueChanged
        CheckDate(sender, e)
    End Sub
    Private Sub DateTimePickerEndTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePickerEndTime.ValueChanged
        CheckDate(sender, e)
    End Sub
    Private Sub CheckDate(ByVal sender As Object, ByVal e As System.EventArgs)
        If isFirstLoad = False Then
            Exit Sub
        End If
        ' Example: choosing 今天 after 上月 first sets the start to today 00:00:00 while the end is
        ' still last month's final day. The end is then moved to the start plus three days, and
        ' the preset overwrites it with today 23:59:59.
        If DateDiff(DateInterval.Minute, DateTimePickerStartTime.Value, DateTimePickerEndTime.Value) < 0 Then
            ' Clearing the gate makes the ValueChanged raised by the next line return at once, so
            ' CheckDate does not re-enter.
            Me.isFirstLoad = False
            Me.DateTimePickerEndTime.Value = DateAdd(DateInterval.Day, 3, DateTimePickerStartTime.Value)
            Me.isFirstLoad = True
        End If
        Me.startTimeStringValue = ModuleDateTimePicker.GetReportStrings(DateTimePickerStartTime, PickerState.pickStart)
        Me.endTimeStringValue = ModuleDateTimePicker.GetReportStrings(DateTimePickerEndTime, PickerState.pickEnd)
        Me.reportTotalStringValue = "报表时间为：" + Now.ToString("yyyy年MM月dd日") + "，报表数据" + Me.startTimeStringValue + Me.endTimeStringValue

        ' The event carries the picker values after any repair and passes on the picker that
        ' changed as the sender.
        Dim MyArg As New MyEventArgs
        MyArg.StartTime = StartTime
        MyArg.EndTime = EndTime
        RaiseEvent MyValueChange(sender, MyArg)
    End Sub

    ''' <summary>
    ''' The three string setters only overwrite the cached text; the next CheckDate rebuilds it from
    ''' the pickers.
    ''' </summary>
    Public Property ReportTotalString() As String
        Get
            Return Me.reportTotalStringValue
        End Get
        Set(ByVal Value As String)
            Me.reportTotalStringValue = Value
        End Set
    End Property
    Public Property StartTimeString() As String
        Get
            Return Me.startTimeStringValue
        End Get
        Set(ByVal Value As String)
            Me.startTimeStringValue = Value
        End Set
    End Property
    Public Property EndTimeString() As String
        Get
            Return Me.endTimeStringValue
        End Get
        Set(ByVal Value As String)
            Me.endTimeStringValue = Value
        End Set
    End Property


    ''' <summary>
    ''' Writing either time property changes the picker, which runs CheckDate and can raise
    ''' MyValueChange.
    ''' </summary>
    Public Property StartTime() As Date
        Get
            Return DateTimePickerStartTime.Value
        End Get
        Set(ByVal Value As Date)
            Me.DateTimePickerStartTime.Value = Value
        End Set
    End Property
    Public Property EndTime() As Date
        Get
            Return DateTimePickerEndTime.Value
        End Get
        Set(ByVal Value As Date)
            Me.DateTimePickerEndTime.Value = Value
        End Set
    End Property

    Private Sub GroupBoxMain_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBoxMain.Enter

    End Sub


    Private Sub ComboBoxList_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxList.SelectedValueChanged
        Try
            ' A null or unknown item makes Parse throw, and the Catch only logs to the console, so
            ' the pickers stay as they were.
            Dim yi As EnumDateSelect = CInt([Enum].Parse(GetType(EnumDateSelect), Me.ComboBoxList.SelectedItem))
            Select Case yi
                Case EnumDateSelect.今天
                    Me.StartTime = GetStartTime(Now)
                    Me.EndTime = GetEndTime(Now)
                Case EnumDateSelect.昨天
                    Dim D As Date = DateAdd(DateInterval.Day, -1, Now)
                    Me.StartTime = GetStartTime(D)
                    Me.EndTime = GetEndTime(D)
                Case EnumDateSelect.前天
                    Dim D As Date = DateAdd(DateInterval.Day, -2, Now)
                    Me.StartTime = GetStartTime(D)
                    Me.EndTime = GetEndTime(D)
                Case EnumDateSelect.最近三天
                    ' Minus two days plus today gives three calendar days; minus six in the week
                    ' case gives seven.
                    Dim D As Date = DateAdd(DateInterval.Day, -2, Now)
                    Me.StartTime = GetStartTime(D)
                    Me.EndTime = GetEndTime(Now)
                Case EnumDateSelect.最近一周
                    Dim D As Date = DateAdd(DateInterval.Day, -6, Now)
                    Me.StartTime = GetStartTime(D)
                    Me.EndTime = GetEndTime(Now)
                Case EnumDateSelect.本月
                    Dim D As Date = New System.DateTime(Now.Year, Now.Month, 1)
                    D = GetStartTime(D)
                    Me.StartTime = D
                    Me.EndTime = GetEndTime(Now)
                Case EnumDateSelect.上月
                    ' DateAdd keeps the date valid, so 31 March becomes the last day of February.
                    ' Only its year and month are used, which means January yields December of the
                    ' prior year.
                    Dim D As Date = DateAdd(DateInterval.Month, -1, Now)
                    Dim DStart As Date = New System.DateTime(D.Year, D.Month, 1)
                    DStart = GetStartTime(DStart)
                    Me.StartTime = DStart
                    Me.EndTime = GetEndTime(New System.DateTime(D.Year, D.Month, DateTime.DaysInMonth(D.Year, D.Month)))
            End Select
        Catch ex As Exception
            Console.WriteLine(ex.Message & "ComboBoxList_SelectedValueChanged")
        End Try
    End Sub

    Public Function GetStartTime(ByVal d As Date) As Date
        ' Starts at midnight, so a record stamped exactly 00:00:00 falls inside the
        ' range.
        Return New System.DateTime(d.Year, d.Month, d.Day, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Ends at the last whole second of the day, pairing with GetStartTime to cover one calendar
    ''' day.
    ''' </summary>
    Public Function GetEndTime(ByVal d As Date) As Date
        Return New System.DateTime(d.Year, d.Month, d.Day, 23, 59, 59)
    End Function
End Class
