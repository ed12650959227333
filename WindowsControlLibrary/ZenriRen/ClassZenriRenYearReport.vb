' Builds a yearly report record for a contract by copying its identifying fields and stamping the
' current time and year. It serialises to a comma-joined string after the base contract's fields,
' and parses back in the same order by advancing a shared index i.
Namespace ZenriRen
Public Class ClassZenriRenYearReport
    Inherits ClassZenriRenContract
    Public Function InitFromContract(contract As ClassZenriRenContract) As Boolean
        Try
            With Me
                .blade_model = contract.blade_model
                .contractSn = contract.contractSn
                .createDate = Now
                .machine_model = contract.machine_model
                .project_no = contract.project_no
                .Rcv_Name = contract.Rcv_Name

                ' Only the year is kept as text; createDate holds the full timestamp.
                .YearReportDate = Now.Year.ToString
            End With

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '主键
    Public Property YearSn As Integer
    Public Property currentYearPlanQty As Integer
    Public Property lastYearArriveQty As Integer
    Public Property YearReportDate As String

    Public Overrides Function ToStr() As String
        With Me
            ' The field order must match FromStr exactly.
            Return MyBase.ToStr() & "," &
                .currentYearPlanQty & "," &
                .lastYearArriveQty & "," &
                .YearReportDate & "," &
                .contractSn & "," &
                ConvertDateToUtcMs(.createDate) & "," &
                .YearSn
        End With
    End Function
    Public Overrides Function FromStr(ByVal mystr() As String, ByRef i As Integer) As Boolean
        Try
            With Me
                If Not MyBase.FromStr(mystr, i) Then Return False

                ' i points at the last field the base consumed, so each field is read after a
                ' pre-increment.
                i += 1
                .currentYearPlanQty = CInt(mystr(i))
                i += 1
                .lastYearArriveQty = CInt(mystr(i))
                i += 1
                .YearReportDate = mystr(i)
                i += 1
                .contractSn = CInt(mystr(i))
                i += 1
                .createDate = GetDateFromUtcMs(CLng(mystr(i)))
                i += 1
                .YearSn = CInt(mystr(i))
            End With
            Return True
        Catch ex As Exception
            ' Too few elements or non-numeric text is logged and returns False, possibly leaving i
            ' partly advanced.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReport_FromStr")
            Return False
        End Try
    End Function
End Class
End Namespace
