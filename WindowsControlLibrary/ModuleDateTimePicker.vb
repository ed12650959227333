''' <summary>
''' Sets two date pickers to a default one-day window, and turns a picker's value into a phrase that
''' marks the start or end of a report period. InitLoadOnDate fills both pickers; GetReportStrings
''' reads one back, and PickerState chooses the wording.
''' </summary>
Module ModuleDateTimePicker
    Public Enum PickerState
        pickStart
        pickEnd
    End Enum
    Sub InitLoadOnDate(ByRef dateTimePickerStartTime As DateTimePicker, ByRef dateTimePickerEndTime As DateTimePicker)
        Dim intYear As Integer = Year(Now)
        Dim intMonth As Integer = Month(Now)
        Dim intDay As Integer = DateAndTime.Day(Now)
        ' Today at 08:00:00; a run at 15:30 on 5 March gives 5 March 08:00 for the end picker.
        Dim datetemp As DateTime = New DateTime(intYear, intMonth, intDay, 8, 0, 0)
        dateTimePickerEndTime.Value = datetemp
        ' The start is exactly 24 hours earlier; DateAdd rolls across month and year ends, so 1
        ' March gives the last day of February.
        datetemp = DateAdd(DateInterval.Day, -1, datetemp)
        dateTimePickerStartTime.Value = datetemp
    End Sub
    Function GetReportStrings(ByVal dtpk As DateTimePicker, ByVal pk As PickerState) As String
        Dim docstring As String = String.Empty
        Dim dtm As DateTime = dtpk.Value
        ' A PickerState value outside these two cases returns the empty string.
        Select Case pk
            Case PickerState.pickStart
                docstring = "从" & dtm.ToString("yyyy年MM月dd日HH时mm分") & "开始"
            Case PickerState.pickEnd
                docstring = "到" & dtm.ToString("yyyy年MM月dd日HH时mm分") & "结束"
        End Select
        Return docstring
    End Function
End Module
