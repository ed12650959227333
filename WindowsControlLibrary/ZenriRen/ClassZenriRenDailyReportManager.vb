Imports System.Data.SqlClient
Imports System.Linq
Imports System.IO

Namespace ZenriRen
''' <summary>
''' Reads daily reports from text into ClassZenriRenDailyReport objects, inserts them into
''' ZenriRenDailyReport, reads them back by the date held in reportNo, and updates or deletes rows
''' by dailySn or reportNo. Every statement is built as SQL text: string fields go through
''' EscapeSqlStr and sit inside single quotes, while other fields are appended bare by their default
''' string conversion. Methods that catch exceptions log them to My.Application.Log and return
''' Nothing or -1 instead of rethrowing.
''' </summary>
Public Class ClassZenriRenDailyReportManager : Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport)
    ''' <summary>
    ''' Reads sr to the end one line at a time. Each line that FromTxtLine accepts becomes a report
    ''' in the returned list. Each rejected line is appended to unformatStr after a vbCrLf, so the
    ''' caller gets the raw text of the lines it could not use. unformatStr is appended to and never
    ''' reset, so the caller should clear it first: starting from an empty string, rejected lines A
    ''' and B give vbCrLf &amp; "A" &amp; vbCrLf &amp; "B". isContainsYm is passed unchanged to
    ''' every FromTxtLine call.
    ''' </summary>
    Public Function GetDailyReportFromStreamReader(ByVal sr As System.IO.StreamReader, ByRef unformatStr As String, ByVal isContainsYm As Boolean) As List(Of ClassZenriRenDailyReport)
        Try
            Dim tList As New List(Of ClassZenriRenDailyReport)
            ' An empty stream skips the loop and returns an empty list, not Nothing.
            Do While Not sr.EndOfStream
                '调用方法读取一行数据
                Dim s As String = sr.ReadLine
                ' A new object is made for each line, and only FromTxtLine's Boolean result
                ' decides whether it is kept.
                Dim dailyReport As New ClassZenriRenDailyReport
                Dim isFormat As Boolean = dailyReport.FromTxtLine(s, isContainsYm)
                If isFormat Then
                    tList.Add(dailyReport)
                Else
                    unformatStr += vbCrLf & s
                End If
            Loop
            ' If an exception occurs before this point, it is logged and Nothing is returned, so
            ' the reports parsed so far are lost.
            Return tList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportFromStreamReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens fileName through My.Computer.FileSystem and passes the reader to
    ''' GetDailyReportFromStreamReader, forwarding unformatStr ByRef so rejected lines reach the
    ''' caller. A missing file returns Nothing without any log entry. An open or read failure also
    ''' returns Nothing, but is logged here or in the parser.
    ''' </summary>
    Public Function GetZenrirenDailyReportFromTxtFile(ByVal fileName As String, ByRef unformatStr As String, ByVal isContainsYm As Boolean) As List(Of ClassZenriRenDailyReport)
        Try
            With My.Computer.FileSystem
                If .FileExists(fileName) Then
                    ' The Using block closes the file as the Return below leaves it, after the
                    ' whole stream has been parsed into the list.
                    Using sr As StreamReader = .OpenTextFileReader(fileName)
                        Return GetDailyReportFromStreamReader(sr, unformatStr, isContainsYm)
                    End Using
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZenrirenDailyReportFromTxtFile")
        End Try
        Return Nothing

    End Function

    '将tlList写入数据库，注意写入前必须清空相同周和相同供应商的数据
    Public Function WriteDailyReportDb(ByVal glList As List(Of ClassZenriRenDailyReport), ByVal dbStr As String) As Integer
        ' Inserts each report in glList as its own row over one connection and returns the sum of
        ' what SqlExecuteNonQuery gives for each INSERT. It deletes nothing itself, so the
        ' clearing required by the note above has to be done by the caller beforehand. No
        ' transaction surrounds the loop: rows already inserted stay when a later one fails. A
        ' glList of Nothing fails at the For Each, is caught by the outer handler and yields -1.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' Only statements that complete add to result. A row that throws never reaches the
                ' addition, so its row adds nothing to the total.
                Dim result As Integer = 0
                For Each g As ClassZenriRenDailyReport In glList
                    Try
                        With g
                            ' The column list and the VALUES list must stay aligned position by
                            ' position, so a new field has to be added at the same place in both.
                            ' project_no, Rcv_Name, machine_model, blade_model, memo and reportNo
                            ' are escaped and quoted. Every other value, including rowIndex and
                            ' contractSn, is inserted bare and must render as a SQL literal.
                            ' dailySn is neither listed nor supplied.
                            Dim sql As String = "INSERT INTO ZenriRenDailyReport " & _
                            " (rowIndex, project_no, Rcv_Name, machine_model, blade_model, quantity, lastYearArriveQty, currentYearPlanQty, ackQtyBefCurMonth, " & _
                            "targetQtyInCurMonth, arriveQtyPlanInCurMonth, totalSendQty,  turbinBefCurMth, rotorBefCurMth, motorBefCurMth, bladeBefCurMth, " & _
                            "turbinPlanInCurMth, rotorPlanInCurMth, motorPlanInCurMth, bladePlanInCurMth, " & _
                            " turbinInCurMth, rotorInCurMth, motorInCurMth, bladeInCurMth, turbinVariance, rotorVariance, motorVariance, bladeVariance, " & _
                            "turbinTotalSend, rotorTotalSend, motorTotalSend, bladeTotalSend, " & _
                            " turbinArrBefCurMth, rotorArrBefCurMth, motorArrBefCurMth, bladeArrBefCurMth, turbinArrCurMth, rotorArrCurMth, " & _
                            " motorArrCurMth, bladeArrCurMth, turbinTotalArr, rotorTotalArr, motorTotalArr, bladeTotalArr, numOfTansWarehouse, memo, reportNo, " & _
                            "turbinArrPlan, rotorArrPlan, motorArrPlan, bladeArrPlan, contractSn) " & _
                            " VALUES(" & .rowIndex & ",'" & EscapeSqlStr(.project_no) & "' ,'" & EscapeSqlStr(.Rcv_Name) & "' ,'" & EscapeSqlStr(.machine_model) & "' ,'" & _
                            EscapeSqlStr(.blade_model) & "'," & .quantity & " ," & .lastYearArriveQty & " ," & .currentYearPlanQty & " ," & _
                            .ackQtyBefCurMonth & " ," & .targetQtyInCurMonth & "," & .arriveQtyPlanInCurMonth & " ," & .totalSendQty & " ," & .turbinBefCurMth & " ," & .rotorBefCurMth & " ," & _
                            .motorBefCurMth & " ," & .bladeBefCurMth & _
                            " ," & .turbinPlanInCurMth & " ," & .rotorPlanInCurMth & " ," & .motorPlanInCurMth & " ," & .bladePlanInCurMth & _
                            " ," & .turbinInCurMth & " ," & .rotorInCurMth & " ," & .motorInCurMth & " ," & .bladeInCurMth & " ," & .turbinVariance & _
                            " ," & .rotorVariance & " ," & .motorVariance & " ," & .bladeVariance & " ," & .turbinTotalSend & " ," & .rotorTotalSend & _
                            " ," & .motorTotalSend & " ," & .bladeTotalSend & " ," & .turbinArrBefCurMth & " ," & .rotorArrBefCurMth & " ," & .motorArrBefCurMth & _
                            " ," & .bladeArrBefCurMth & " ," & .turbinArrCurMth & " ," & .rotorArrCurMth & " ," & .motorArrCurMth & " ," & .bladeArrCurMth & _
                            " ," & .turbinTotalArr & " ," & .rotorTotalArr & " ," & .motorTotalArr & " ," & .bladeTotalArr & " ," & .numOfTansWarehouse & " ,'" & _
                            EscapeSqlStr(.memo) & "' ,'" & EscapeSqlStr(.ReportNo) & "'," & .turbinArrPlan & " ," & .rotorArrPlan & " ," & .motorArrPlan & " ," & .bladeArrPlan & " ," & .contractSn & ")"
                            result += SqlExecuteNonQuery(sqlConn, sql)
                        End With

                    Catch ex As Exception
                        ' The per-row handler logs under the tag "WriteDailyReportDb1" and lets
                        ' the loop continue with the next report. The outer handler logs under
                        ' "WriteDailyReportDb".
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteDailyReportDb1")
                    End Try
                Next
                ' Returning inside Using still disposes the connection after result has been read.
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteDailyReportDb")
        End Try
        ' This -1 is reached only when an exception escapes the loop, for example when opening the
        ' connection or iterating glList fails.
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection from dbStr and hands it to the overload that takes a SqlConnection. The
    ''' two overloads differ only in the type of their second argument. Returns -1 if opening fails.
    ''' </summary>
    Public Function DeleteDailyReportByReportNo(ByVal reportNo As String, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteDailyReportByReportNo(reportNo, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDailyReportByReportNo")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Deletes every row whose reportNo equals reportNo exactly, after its quotes have been
    ''' doubled, and returns SqlExecuteNonQuery's result, or -1 on an exception. The caller supplies
    ''' an already opened connection and keeps ownership of it; it is not closed here.
    ''' </summary>
    Public Function DeleteDailyReportByReportNo(ByVal reportNo As String, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim sql As String = "delete from ZenriRenDailyReport where reportNo='" & EscapeSqlStr(reportNo) & "'"
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteDailyReportByReportNo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns all rows whose reportNo contains reportDate written as eight digits (four for the
    ''' year, two for the month, two for the day, zero-padded) anywhere in the text. Each row is
    ''' mapped with GetZenriRenDailyReportFromReader. No match and any failure both return Nothing
    ''' rather than an empty list.
    ''' </summary>
    Public Function GetDailyReportByReportDate(ByVal reportDate As Date, ByVal dbStr As String) As List(Of ClassZenriRenDailyReport)
        Try
            ' The date string contains only digits, so it goes into the LIKE pattern without
            ' EscapeSqlStr. The leading and trailing % let it match in any position of reportNo.
            Dim dateStr As String = reportDate.ToString("yyyyMMdd")
            Dim sql As String = "SELECT * FROM ZenriRenDailyReport WHERE reportNo like '%" & dateStr & "%'"
            Dim tList As New List(Of ClassZenriRenDailyReport)
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' The nested Using blocks dispose the reader before the connection, and both are
                ' disposed before the list is returned.
                Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, sql, "GetDailyReportByReportDate")
                    Do While sqlReader.Read
                        Dim dailyReport As ClassZenriRenDailyReport = GetZenriRenDailyReportFromReader(sqlReader)
                        ' A row that fails to map comes back as Nothing and is skipped here. The
                        ' mapper has already logged the failure, so the list can hold fewer
                        ' reports than the query returned.
                        If Not IsNothing(dailyReport) Then tList.Add(dailyReport)
                    Loop
                End Using
            End Using
            ' Callers must test for Nothing rather than Count = 0, because an empty result is
            ' turned into Nothing.
            If tList.Count > 0 Then
                Return tList
            End If
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDailyReportByReportDate")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies one reader row into a new ClassZenriRenDailyReport, looking up each column by name.
    ''' Six text columns go through isStrDbNullReturnEmpty. All other columns are assigned straight
    ''' from r(...) by implicit conversion. If any column is absent or its value cannot convert to
    ''' the property's type, the exception is logged and Nothing is returned for the whole row. No
    ''' partly filled object is returned.
    ''' </summary>
    Public Function GetZenriRenDailyReportFromReader(ByVal r As System.Data.SqlClient.SqlDataReader) As ClassZenriRenDailyReport
        Try
            Dim c As New ClassZenriRenDailyReport
            With c
                .bladeArrBefCurMth = r("bladeArrBefCurMth")
                .bladeArrCurMth = r("bladeArrCurMth")
                .bladeBefCurMth = r("bladeBefCurMth")
                .bladeInCurMth = r("bladeInCurMth")
                .bladePlanInCurMth = r("bladePlanInCurMth")
                .currentYearPlanQty = r("currentYearPlanQty")
                .lastYearArriveQty = r("lastYearArriveQty")
                .machine_model = isStrDbNullReturnEmpty(r, "machine_model")
                .blade_model = isStrDbNullReturnEmpty(r, "blade_model")
                .memo = isStrDbNullReturnEmpty(r, "memo")

                .motorArrBefCurMth = r("motorArrBefCurMth")
                .motorArrCurMth = r("motorArrCurMth")
                .motorBefCurMth = r("motorBefCurMth")
                .motorInCurMth = r("motorInCurMth")
                .motorPlanInCurMth = r("motorPlanInCurMth")
                .numOfTansWarehouse = r("numOfTansWarehouse")
                .project_no = isStrDbNullReturnEmpty(r, "project_no")
                .quantity = r("quantity")

                .Rcv_Name = isStrDbNullReturnEmpty(r, "Rcv_Name")
                .rotorArrBefCurMth = r("rotorArrBefCurMth")
                .rotorArrCurMth = r("rotorArrCurMth")
                .rotorBefCurMth = r("rotorBefCurMth")
                .rotorInCurMth = r("rotorInCurMth")
                .rotorPlanInCurMth = r("rotorPlanInCurMth")
                .rowIndex = r("rowIndex")
                .turbinArrBefCurMth = r("turbinArrBefCurMth")
                .turbinArrCurMth = r("turbinArrCurMth")
                .turbinBefCurMth = r("turbinBefCurMth")
                .turbinInCurMth = r("turbinInCurMth")
                .turbinPlanInCurMth = r("turbinPlanInCurMth")
                .turbinArrPlan = r("turbinArrPlan")
                .rotorArrPlan = r("rotorArrPlan")
                .motorArrPlan = r("motorArrPlan")
                .bladeArrPlan = r("bladeArrPlan")
                ' dailySn is read here even though WriteDailyReportDb never writes it. Objects
                ' from this mapper therefore carry the key that UpdateByDailySn and
                ' DeleteBydailySn match on.
                .DailySn = r("dailySn")
                .ReportNo = isStrDbNullReturnEmpty(r, "reportNo")
                .contractSn = r("contractSn")
                .ackQtyBefCurMonth = r("ackQtyBefCurMonth")
                .targetQtyInCurMonth = r("targetQtyInCurMonth")
                .arriveQtyPlanInCurMonth = r("arriveQtyPlanInCurMonth")
                .totalSendQty = r("totalSendQty")
                .turbinVariance = r("turbinVariance")
                .rotorVariance = r("rotorVariance")
                .motorVariance = r("motorVariance")
                .bladeVariance = r("bladeVariance")
                .turbinTotalSend = r("turbinTotalSend")
                .rotorTotalSend = r("rotorTotalSend")
                .motorTotalSend = r("motorTotalSend")
                .bladeTotalSend = r("bladeTotalSend")
                .turbinTotalArr = r("turbinTotalArr")
                .rotorTotalArr = r("rotorTotalArr")
                .motorTotalArr = r("motorTotalArr")
                .bladeTotalArr = r("bladeTotalArr")
            End With
            Return c
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZenriRenDailyReportFromReader")
        End Try
        Return Nothing
    End Function

    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenriRenDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).Delete

    End Function

    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenriRenDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).Delete

    End Function

    ''' <summary>
    ''' Fulfils the interface's connection-string DeleteByFlag by treating the integer flag as a
    ''' dailySn. It opens a connection from dbStr and delegates to DeleteBydailySn. Failures are
    ''' logged under the tag "DeleteBydailySn", not under this method's name.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal dailySn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBydailySn(sqlConn, dailySn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteBydailySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes the rows whose dailySn equals dailySn on a connection the caller has opened and
    ''' still owns. dailySn is an Integer, so it is appended unquoted. Returns SqlExecuteNonQuery's
    ''' result, or -1 on an exception.
    ''' </summary>
    Public Function DeleteBydailySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal dailySn As Integer) As Integer
        Try
            Dim sql As String = "delete from ZenriRenDailyReport where dailySn=" & dailySn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteBydailySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Although declared Private, this method still implements the interface member. It can
    ''' therefore be called only through an InterfaceSqlCommon reference, and it simply delegates to
    ''' DeleteBydailySn.
    ''' </summary>
    Private Function DeleteByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal dailySn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).DeleteByFlag
        Return DeleteBydailySn(sqlConn, dailySn)
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassZenriRenDailyReport Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassZenriRenDailyReport Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As ClassZenriRenDailyReport Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As ClassZenriRenDailyReport Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassZenriRenDailyReport Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetClassFromReader
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As System.Collections.Generic.List(Of ClassZenriRenDailyReport) Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassZenriRenDailyReport) Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetListByFlag
        Return Nothing
    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenriRenDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).Insert

    End Function

    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenriRenDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).Insert

    End Function

    ''' <summary>
    ''' Opens a connection from dbStr and delegates to UpdateByDailySn. Returns -1 if opening the
    ''' connection or the update fails.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassZenriRenDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateByDailySn(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateByDailySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites the stored values of the row whose dailySn equals t.DailySn with every field of
    ''' t, not just the fields that changed. t should therefore carry a correct DailySn and complete
    ''' data, as an object from GetZenriRenDailyReportFromReader does. If no row matches, nothing
    ''' changes and the result is whatever SqlExecuteNonQuery returns for zero rows. Returns -1 on
    ''' an exception.
    ''' </summary>
    Public Function UpdateByDailySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenriRenDailyReport) As Integer
        Try
            With t
                ' The SET list repeats the INSERT columns except rowIndex, so rowIndex and dailySn
                ' keep their stored values. Text fields are escaped and quoted, and all others are
                ' inserted bare, as in WriteDailyReportDb. New columns must be added to both
                ' statements.
                Dim sql As String = "UPDATE ZenriRenDailyReport " & _
                " SET project_no ='" & EscapeSqlStr(.project_no) & "', " & _
                "Rcv_Name ='" & EscapeSqlStr(.Rcv_Name) & "', " & _
                "machine_model ='" & EscapeSqlStr(.machine_model) & "', " & _
                "blade_model ='" & EscapeSqlStr(.blade_model) & "', " & _
                "quantity =" & .quantity & ", " & _
                "lastYearArriveQty =" & .lastYearArriveQty & ", " & _
                "currentYearPlanQty =" & .currentYearPlanQty & ", " & _
                "ackQtyBefCurMonth =" & .ackQtyBefCurMonth & ", " & _
                 "  targetQtyInCurMonth =" & .targetQtyInCurMonth & ", " & _
                "arriveQtyPlanInCurMonth =" & .arriveQtyPlanInCurMonth & ", " & _
                "totalSendQty =" & .totalSendQty & ", " & _
                "turbinBefCurMth =" & .turbinBefCurMth & ", " & _
                "rotorBefCurMth =" & .rotorBefCurMth & ", " & _
                "motorBefCurMth =" & .motorBefCurMth & ", " & _
                "bladeBefCurMth =" & .bladeBefCurMth & ", " & _
                 "  turbinPlanInCurMth =" & .turbinPlanInCurMth & ", " & _
                "rotorPlanInCurMth =" & .rotorPlanInCurMth & ", " & _
                "motorPlanInCurMth =" & .motorPlanInCurMth & ", " & _
                "bladePlanInCurMth =" & .bladePlanInCurMth & ", " & _
                "turbinInCurMth =" & .turbinInCurMth & ", " & _
                "rotorInCurMth =" & .rotorInCurMth & ", " & _
                "motorInCurMth =" & .motorInCurMth & ", " & _
                "bladeInCurMth =" & .bladeInCurMth & ", " & _
                  "  turbinVariance =" & .turbinVariance & ", " & _
                "rotorVariance =" & .rotorVariance & ", " & _
                "motorVariance =" & .motorVariance & ", " & _
                "bladeVariance =" & .bladeVariance & ", " & _
                "turbinTotalSend =" & .turbinTotalSend & ", " & _
                "rotorTotalSend =" & .rotorTotalSend & ", " & _
                "motorTotalSend =" & .motorTotalSend & ", " & _
                "bladeTotalSend =" & .bladeTotalSend & ", " & _
                "turbinArrBefCurMth =" & .turbinArrBefCurMth & ", " & _
                "rotorArrBefCurMth =" & .rotorArrBefCurMth & ", " & _
                "motorArrBefCurMth =" & .motorArrBefCurMth & ", " & _
                "bladeArrBefCurMth =" & .bladeArrBefCurMth & ", " & _
                "turbinArrCurMth =" & .turbinArrCurMth & ", " & _
                "rotorArrCurMth =" & .rotorArrCurMth & ", " & _
                "motorArrCurMth =" & .motorArrCurMth & ", " & _
                  "  bladeArrCurMth =" & .bladeArrCurMth & ", " & _
                "turbinTotalArr =" & .turbinTotalArr & ", " & _
                "rotorTotalArr =" & .rotorTotalArr & ", " & _
                "motorTotalArr =" & .motorTotalArr & ", " & _
                "bladeTotalArr =" & .bladeTotalArr & ", " & _
                "numOfTansWarehouse =" & .numOfTansWarehouse & ", " & _
                "memo ='" & EscapeSqlStr(.memo) & "', " & _
                "reportNo ='" & EscapeSqlStr(.ReportNo) & "', " & _
                "turbinArrPlan =" & .turbinArrPlan & ", " & _
                " rotorArrPlan =" & .rotorArrPlan & ", " & _
                "motorArrPlan =" & .motorArrPlan & ", " & _
                "bladeArrPlan =" & .bladeArrPlan & ", " & _
                " contractSn = " & .contractSn & " WHERE dailySn = " & t.DailySn
                Return SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateByDailySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Private, so this interface implementation can be reached only through InterfaceSqlCommon. It
    ''' forwards the caller's open connection to UpdateByDailySn.
    ''' </summary>
    Private Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenriRenDailyReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).Update
        Return UpdateByDailySn(sqlConn, t)
    End Function


    ''' <summary>
    ''' Private interface implementation for an Integer flag. It forwards to the public
    ''' GetListByFlag1 overload with the same argument types.
    ''' </summary>
    Private Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenDailyReport) Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetListByFlag
        Return GetListByFlag1(dbStr, flag)
    End Function

    Public Function GetListByFlag1(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenDailyReport)
        Return Nothing
    End Function

    ''' <summary>
    ''' Same forwarding as the dbStr overload, but passes the caller's connection to the
    ''' SqlConnection overload of GetListByFlag1.
    ''' </summary>
    Private Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenDailyReport) Implements InterfaceSqlCommon(Of ClassZenriRenDailyReport).GetListByFlag
        Return GetListByFlag1(sqlConn, flag)
    End Function

    Public Function GetListByFlag1(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenDailyReport)
        Return Nothing
    End Function

    '将字符串中的单引号转义，用于拼接SQL语句
    Private Shared Function EscapeSqlStr(ByVal s As String) As String
        ' Every single quote becomes two, for example it's becomes it''s, which SQL Server reads
        ' back as one quote inside a '...' literal. No other character is changed.
        Return Replace(s, "'", "''")
    End Function

End Class
End Namespace
