Namespace ZenriRen
''' <summary>
''' 每日报表: 月报表的各项数量加上年度计划、累计发运、差额、累计到货、中转库数量和备注。
''' 对应表 ZenriRenDailyReport (主键 dailySn), 样本表 ZenriRenDailySample 只用 rowIndex、项目和型号。
''' </summary>
Public Class ClassZenriRenDailyReport
    Inherits ClassZenriRenMonthReport
    '主键
    Public Property DailySn As Integer
    ''' <summary>
    ''' 报表编号, 含报表日期 yyyyMMdd
    ''' </summary>
    Public Property ReportNo As String = ""
    ''' <summary>
    ''' 报表中的行号
    ''' </summary>
    Public Property rowIndex As Integer
    ''' <summary>
    ''' memo is filled from the last field of a txt line. The line is split on every comma, so a
    ''' memo that contains a comma keeps only the text before it. The rest counts as extra fields,
    ''' which are ignored.
    ''' </summary>
    Public Property memo As String = ""

    ''' <summary>
    ''' These six totals are read from the txt line in the order declared here, right after
    ''' quantity. Counted from rowIndex at 0, they sit at offsets 6 to 11.
    ''' </summary>
    Public Property lastYearArriveQty As Integer
    Public Property currentYearPlanQty As Integer
    Public Property ackQtyBefCurMonth As Integer
    Public Property targetQtyInCurMonth As Integer
    Public Property arriveQtyPlanInCurMonth As Integer
    Public Property totalSendQty As Integer
    '差额
    Public Property turbinVariance As Integer
    Public Property rotorVariance As Integer
    Public Property motorVariance As Integer
    Public Property bladeVariance As Integer
    '累计发运
    Public Property turbinTotalSend As Integer
    Public Property rotorTotalSend As Integer
    Public Property motorTotalSend As Integer
    Public Property bladeTotalSend As Integer
    '累计到货
    Public Property turbinTotalArr As Integer
    Public Property rotorTotalArr As Integer
    Public Property motorTotalArr As Integer
    Public Property bladeTotalArr As Integer
    ''' <summary>
    ''' 中转库数量
    ''' </summary>
    Public Property numOfTansWarehouse As Integer

    ''' <summary>
    ''' txt行格式(逗号分隔, 与表 ZenriRenDailyReport 的列顺序相同):
    ''' [年月,]rowIndex,project_no,Rcv_Name,machine_model,blade_model,quantity,lastYearArriveQty,currentYearPlanQty,
    ''' ackQtyBefCurMonth,targetQtyInCurMonth,arriveQtyPlanInCurMonth,totalSendQty,
    ''' 然后每组按 turbin,rotor,motor,blade: BefCurMth, PlanInCurMth, InCurMth, Variance, TotalSend, ArrBefCurMth, ArrCurMth, TotalArr,
    ''' 最后 numOfTansWarehouse,memo。isContainsYm 为 True 时行首多一个年月字段(monthReportDate)。
    ''' 字段不足或数量不是数字时返回 False。
    ''' </summary>
    Public Function FromTxtLine(ByVal vs As String, ByVal isContainsYm As Boolean) As Boolean
        ' A Nothing line is rejected before Split is called on it.
        If vs Is Nothing Then Return False
        ' Split keeps empty fields, so two adjacent commas produce an empty field, and an empty
        ' numeric field then fails CInt.
        Dim vss() As String = vs.Split(","c)
        Dim idx As Integer = 0
        ' A leading year-month field shifts every later field by one, so all reads go through idx
        ' rather than fixed positions.
        If isContainsYm Then idx = 1
        ' Exactly 46 fields are needed after the optional year-month: 12 row and total fields, 8
        ' groups of 4 per-part counts, then the warehouse count and memo. With isContainsYm True,
        ' 47 fields pass and 46 fail. Any fields beyond these are ignored.
        If vss.Length < idx + 46 Then
            Return False
        End If
        ' If a conversion fails part way, the properties already assigned on this object stay
        ' changed, so a False result does not mean the object is untouched.
        Try
            With Me
                ' When isContainsYm is False, monthReportDate keeps whatever value it had before.
                If isContainsYm Then .monthReportDate = Trim(vss(0))
                ' CInt throws on text that is not a number, which lands in the Catch below. A
                ' decimal such as 2.5 is rounded to a whole number rather than rejected.
                .rowIndex = CInt(vss(idx)) : idx += 1
                .project_no = Trim(vss(idx)) : idx += 1
                .Rcv_Name = Trim(vss(idx)) : idx += 1
                .machine_model = Trim(vss(idx)) : idx += 1
                .blade_model = Trim(vss(idx)) : idx += 1
                .quantity = CInt(vss(idx)) : idx += 1
                .lastYearArriveQty = CInt(vss(idx)) : idx += 1
                .currentYearPlanQty = CInt(vss(idx)) : idx += 1
                .ackQtyBefCurMonth = CInt(vss(idx)) : idx += 1
                .targetQtyInCurMonth = CInt(vss(idx)) : idx += 1
                .arriveQtyPlanInCurMonth = CInt(vss(idx)) : idx += 1
                .totalSendQty = CInt(vss(idx)) : idx += 1

                ' The per-part counts come in eight groups of four, each ordered turbin, rotor,
                ' motor, blade. Both the group order and the order inside each group must match
                ' the column order of the txt file.
                .turbinBefCurMth = CInt(vss(idx)) : idx += 1
                .rotorBefCurMth = CInt(vss(idx)) : idx += 1
                .motorBefCurMth = CInt(vss(idx)) : idx += 1
                .bladeBefCurMth = CInt(vss(idx)) : idx += 1

                .turbinPlanInCurMth = CInt(vss(idx)) : idx += 1
                .rotorPlanInCurMth = CInt(vss(idx)) : idx += 1
                .motorPlanInCurMth = CInt(vss(idx)) : idx += 1
                .bladePlanInCurMth = CInt(vss(idx)) : idx += 1

                .turbinInCurMth = CInt(vss(idx)) : idx += 1
                .rotorInCurMth = CInt(vss(idx)) : idx += 1
                .motorInCurMth = CInt(vss(idx)) : idx += 1
                .bladeInCurMth = CInt(vss(idx)) : idx += 1

                ' Variance, total-send and total-arrival values are taken as given, and nothing
                ' here checks them against the other counts.
                .turbinVariance = CInt(vss(idx)) : idx += 1
                .rotorVariance = CInt(vss(idx)) : idx += 1
                .motorVariance = CInt(vss(idx)) : idx += 1
                .bladeVariance = CInt(vss(idx)) : idx += 1

                .turbinTotalSend = CInt(vss(idx)) : idx += 1
                .rotorTotalSend = CInt(vss(idx)) : idx += 1
                .motorTotalSend = CInt(vss(idx)) : idx += 1
                .bladeTotalSend = CInt(vss(idx)) : idx += 1

                .turbinArrBefCurMth = CInt(vss(idx)) : idx += 1
                .rotorArrBefCurMth = CInt(vss(idx)) : idx += 1
                .motorArrBefCurMth = CInt(vss(idx)) : idx += 1
                .bladeArrBefCurMth = CInt(vss(idx)) : idx += 1

                .turbinArrCurMth = CInt(vss(idx)) : idx += 1
                .rotorArrCurMth = CInt(vss(idx)) : idx += 1
                .motorArrCurMth = CInt(vss(idx)) : idx += 1
                .bladeArrCurMth = CInt(vss(idx)) : idx += 1

                .turbinTotalArr = CInt(vss(idx)) : idx += 1
                .rotorTotalArr = CInt(vss(idx)) : idx += 1
                .motorTotalArr = CInt(vss(idx)) : idx += 1
                .bladeTotalArr = CInt(vss(idx)) : idx += 1

                .numOfTansWarehouse = CInt(vss(idx)) : idx += 1
                ' memo is the only trailing field read without a numeric conversion, so it cannot
                ' make the parse fail.
                .memo = Trim(vss(idx))
            End With
            Return True
        Catch ex As Exception
            ' The exception is logged, not rethrown, so the caller sees only False.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenDailyReport_FromTxtLine")
        End Try
        Return False
    End Function
End Class
End Namespace
