''' <summary>
''' Holds a serializable setting record and two report types, each of which ToString turns into
''' comma-separated text. ClassTangCiSet also reads its own ToString output back through FromStr.
''' FromStr splits on commas and assigns the nine fields in the order they were written, so the two
''' methods must change together. ClassTaskReport writes its summary fields first. It then writes
''' every ClassTaskReportDetails entry as its enter and leave times joined by an asterisk.
''' </summary>
<Serializable()> Public Class ClassTangCiSet
    '表示座位号是否为0的时候与tcState一样
    Public Property isAlwaysEnable As Boolean
    Public Property tcState As EnumTransState
    Public Property tcName As String
    Public Property centersn As Integer
    Public Property createDate As DateTime = Now

    Public Property orderSn As Integer
    Public Property oprState As EnumDatabaseOprState
    Public Property tcSN As Integer
    Public Property vsn As Integer

    Public Overrides Function ToString() As String
        With Me
            Dim opr = CByte(.oprState)
            Dim st = CByte(.tcState)
            ' Enums are written as byte values and createDate as UTC milliseconds, so FromStr can
            ' cast them back. A comma inside tcName would add a field and shift every later value.
            Return .tcSN & "," & .vsn & "," & opr & "," & .orderSn & "," & .centersn & "," & ConvertDateToUtcMs(.createDate) & "," & .tcName & "," & st & "," & ConvertBooleanToByte(.isAlwaysEnable)
        End With
    End Function
    ''' <summary>
    ''' 由 tcsStr构造对象 
    ''' </summary>
    ''' <param name="tcsStr">格式为ClassTangCiSet 的ToString 生成的字符串</param>
    ''' <returns>正确返回True，不正确返回False</returns>
    ''' <remarks></remarks>
    Public Function FromStr(tcsStr As String) As Boolean
        With Me
            Dim arr = tcsStr.Split(","c)
            ' With fewer than nine fields the function returns Nothing, which becomes False for a
            ' Boolean result. A field that fails conversion throws instead of returning False.
            If arr.Length < 9 Then Return Nothing
            Dim i As Integer = 0

            .tcSN = arr(i) : i += 1
            .vsn = arr(i) : i += 1
            .oprState = CByte(arr(i)) : i += 1
            .orderSn = arr(i) : i += 1
            .centersn = arr(i) : i += 1
            .createDate = GetDateFromUtcMs(CLng(arr(i))) : i += 1
            .tcName = arr(i) : i += 1
            .tcState = CByte(arr(i)) : i += 1
            .isAlwaysEnable = ConvertByteToBoolean(CByte(arr(i)))

            Return True
        End With
    End Function
End Class
Public Class ClassTaskReport
    Public Property Distance As Single
    Public Property TaskName As String
    Public Property Vno As String
    Public Property ComeBack As Integer
    Public Property StayTime As Integer
    Public Property TaskCount As Integer '一个任务被调度到di的次数
    Public Property TskDetails As New List(Of ClassTaskReportDetails)
    Public Overrides Function ToString() As String
        ' Details come after the five summary fields, one comma-separated item per entry, each
        ' shaped as enter*leave.
        Return Me.TaskName & "," & Me.Vno & "," & Me.TaskCount & "," & Me.StayTime & "," & Me.ComeBack & "," & String.Join(",", TskDetails.ConvertAll(Function(d) d.ToString).ToArray)
    End Function
End Class
Public Class ClassTaskReportDetails
    Public Property LeaveTime As DateTime
    Public Property EnterTime As DateTime = Nothing
    Public ReadOnly Property StayTime As Long
        Get
            ' Gives whole minutes from EnterTime to LeaveTime; for example, 10:00 to 10:45 gives
            ' 45. An unset EnterTime is DateTime.MinValue, which gives a very large value.
            Return DateDiff(DateInterval.Minute, EnterTime, LeaveTime)
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return EnterTime.ToString & "*" & LeaveTime.ToString
    End Function
End Class
