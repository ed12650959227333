' Data for ZenriRenMonthReport rows goes in and out as SQL text built by concatenation, with
' single quotes doubled in string values. The text is passed to the helpers SqlExecuteNonQuery and
' SqlGetReader. Each connection-string overload returns whatever its connection overload returns.
' Each read maps rows to ClassZenriRenMonthReport through GetClassFromReader. Failures are logged
' as Critical through My.Application.Log and reported by value, not by exception: -1 from Delete,
' Insert and Update, and Nothing from the reads, so callers must test for those results.
Imports System.Data.SqlClient
Namespace ZenriRen
''' <summary>
''' Reads and writes ZenriRenMonthReport rows. Every read joins ZenriRenContract, so each report
''' comes back with its contract's project, receiver, models and quantity. Each operation has two
''' overloads: one takes a connection string and opens and disposes its own connection, the other
''' uses a connection the caller has already opened.
''' </summary>
Public Class ClassZenrirenMonthReportManager
    Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport)
    ''' <summary>
    ''' Returns what DeleteByMonthSn returns. The Catch here only sees failures before that call,
    ''' such as a bad connection string or Open failing, because the inner overload catches its own
    ''' errors and turns them into -1. The Using block disposes the connection even though Return
    ''' leaves from inside it.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassZenriRenMonthReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).Delete
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteByMonthSn(conn, t)
            End Using


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_DeleteByMonthSn")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Deletes by the t.MonthSn key alone; contractSn and monthReportDate on t play no part. If t
    ''' is Nothing, reading t.MonthSn throws, and the Catch turns that into -1. Otherwise the result
    ''' is whatever SqlExecuteNonQuery returns for the statement.
    ''' </summary>
    Public Function DeleteByMonthSn(ByVal sqlConn As SqlConnection, t As ClassZenriRenMonthReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).Delete

        Try

            ' The key is concatenated into the text. For example, MonthSn 42 gives "delete from
            ' ZenriRenMonthReport where MonthSn=42".
            Dim strSql As String = "delete from ZenriRenMonthReport where MonthSn=" & t.MonthSn

            Return SqlExecuteNonQuery(sqlConn, strSql)


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_DeleteByMonthSn")
        End Try

        Return -1
    End Function
    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).DeleteByFlag

    End Function
    Public Function DeleteByFlag(ByVal sqlConn As SqlConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).DeleteByFlag
    End Function

    ''' <summary>
    ''' A result of Nothing can mean either that no report matched or that the connection could not
    ''' be opened. Callers cannot tell the two apart from the return value.
    ''' </summary>
    Public Function GetClassByMonthSn(dbStr As String, MonthSn As Integer) As ClassZenriRenMonthReport Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetClassByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassByMonthSn(conn, MonthSn)
            End Using


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByMonthSn")
        End Try

        Return Nothing
    End Function

    Public Function GetClassByMonthSn(ByVal sqlConn As SqlConnection, MonthSn As Integer) As ClassZenriRenMonthReport Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetClassByFlag
        Try


            ' The inner join means a report whose contractSn has no ZenriRenContract row is never
            ' found here.
            Dim strSql As String = "SELECT ZenriRenMonthReport.* , ZenriRenContract.* FROM  ZenriRenMonthReport INNER JOIN  ZenriRenContract ON ZenriRenMonthReport.contractSn = ZenriRenContract.contractSn where ZenriRenMonthReport.MonthSn=" & MonthSn

            Using dr = SqlGetReader(sqlConn, strSql, "GetClassByMonthSn")

                ' The Return inside the loop takes the first row only. If no row is read, control
                ' leaves the Using block, which disposes the reader, and falls through to Return
                ' Nothing. A row that GetClassFromReader cannot map also comes back as Nothing.
                While dr.Read
                    Return GetClassFromReader(dr)
                End While

            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByMonthSn")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the lookup. It returns Nothing both on a failed connection and
    ''' when nothing matches.
    ''' </summary>
    Public Function GetClassByContractSnMonth(dbStr As String, contractSn As Integer, yearReportDate As String) As ClassZenriRenMonthReport
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassByContractSnMonth(conn, contractSn, yearReportDate)
            End Using


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByContractSnMonth")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' The month is compared as text with "=", so yearReportDate must match the stored
    ''' monthReportDate string exactly. This differs from GetClassList, which matches a substring.
    ''' </summary>
    Public Function GetClassByContractSnMonth(ByVal sqlConn As SqlConnection, contractSn As Integer, yearReportDate As String) As ClassZenriRenMonthReport
        Try


            ' For example, contractSn 7 and yearReportDate X'Y produce "where
            ' ZenriRenMonthReport.contractSn=7 and ZenriRenMonthReport.monthReportDate = 'X''Y'".
            ' Doubling the quote keeps the value inside the literal.
            Dim strSql As String = "SELECT ZenriRenMonthReport.* , ZenriRenContract.* FROM  ZenriRenMonthReport INNER JOIN  ZenriRenContract ON ZenriRenMonthReport.contractSn = ZenriRenContract.contractSn where ZenriRenMonthReport.contractSn=" & contractSn & " and ZenriRenMonthReport.monthReportDate = '" & Replace(yearReportDate, "'", "''") & "'"

            Using dr = SqlGetReader(sqlConn, strSql, "GetClassByContractSnMonth")

                ' Only the first matching row is mapped, the same as in GetClassByMonthSn.
                While dr.Read
                    Return GetClassFromReader(dr)
                End While

            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByContractSnMonth")
        End Try

        Return Nothing
    End Function


    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassZenriRenMonthReport Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetClassByFlag

        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As SqlConnection, flag As String) As ClassZenriRenMonthReport Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetClassByFlag

        Return Nothing
    End Function

    ''' <summary>
    ''' Passes the inner overload's list through unchanged. Nothing therefore covers both a
    ''' connection failure and an empty result.
    ''' </summary>
    Public Function GetClassList(dbStr As String, contractSn As Integer, monthReportDate As String) As List(Of ClassZenriRenMonthReport)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassList(conn, contractSn, monthReportDate)
            End Using


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_GetClassList")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' monthReportDate is matched with LIKE '%…%', so any report of the contract whose date text
    ''' contains the value is returned. An empty string matches every report of that contract whose
    ''' monthReportDate is not null.
    ''' </summary>
    Public Function GetClassList(ByVal sqlConn As SqlConnection, contractSn As Integer, monthReportDate As String) As List(Of ClassZenriRenMonthReport)

        Try

            Dim strSql As String = "SELECT ZenriRenMonthReport.* , ZenriRenContract.* FROM  ZenriRenMonthReport INNER JOIN  ZenriRenContract ON ZenriRenMonthReport.contractSn = ZenriRenContract.contractSn where ZenriRenMonthReport.contractSn=" & contractSn & " and ZenriRenMonthReport.monthReportDate like '%" & Replace(monthReportDate, "'", "''") & "%'"
            Dim list As New List(Of ClassZenriRenMonthReport)

            Using dr = SqlGetReader(sqlConn, strSql, "GetClassList")
                Dim report As ClassZenriRenMonthReport
                While dr.Read
                    report = GetClassFromReader(dr)
                    ' A row that GetClassFromReader fails to map is dropped rather than ending the
                    ' loop. The list can therefore be shorter than the number of rows read.
                    If report IsNot Nothing Then
                        list.Add(report)
                    End If
                End While

            End Using
            ' An empty result is returned as Nothing, not as an empty list, so callers must test
            ' for Nothing before iterating.
            If list.Count > 0 Then
                Return list
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_GetClassList")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and returns the inner overload's list. It returns Nothing when the
    ''' connection fails.
    ''' </summary>
    Public Function GetClassList(dbStr As String, projName As String, bladeModel As String, monthStr As String) As List(Of ClassZenriRenMonthReport)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetClassList(conn, projName, bladeModel, monthStr)
            End Using


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_GetClassList")
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' projName is matched as a substring of the contract's Rcv_Name, and bladeModel as a substring
    ''' of blade_model. monthStr then optionally narrows the result to an exact set of months given
    ''' as a comma-separated list.
    ''' </summary>
    Public Function GetClassList(ByVal sqlConn As SqlConnection, projName As String, bladeModel As String, monthStr As String) As List(Of ClassZenriRenMonthReport)

        Try
            ' RemoveEmptyEntries drops empty pieces, so "A,,B," yields two months. An empty or
            ' comma-only monthStr yields none, which leaves the month filter out entirely. Pieces
            ' are not trimmed, so " B" keeps its space and must match a stored value exactly. A
            ' monthStr of Nothing throws here, and the method returns Nothing.
            Dim strArray() As String = monthStr.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
            Dim strWhere As String = ""
            For Each reportMonth As String In strArray
                strWhere += "(ZenriRenMonthReport.monthReportDate = '" & Replace(reportMonth, "'", "''") & "') or "
            Next

            If strWhere.Length > 0 Then
                ' Cutting the last three characters removes the trailing "or " and leaves a space.
                ' For example, months A and B become " and ( (ZenriRenMonthReport.monthReportDate
                ' = 'A') or (ZenriRenMonthReport.monthReportDate = 'B')  )".
                strWhere = Left(strWhere, strWhere.Length - 3)
                strWhere = " and ( " & strWhere & " )"
            End If

            ' When projName and bladeModel are empty, both patterns become '%%'. That pattern
            ' matches any non-null value, so only the month list narrows the result.
            Dim strSql As String = "SELECT ZenriRenMonthReport.*," & _
                                    " " & " ZenriRenContract.*" & _
                                    "  FROM  ZenriRenMonthReport" & _
                                    " INNER JOIN  ZenriRenContract ON ZenriRenMonthReport.contractSn = ZenriRenContract.contractSn" & _
                                    "  WHERE (ZenriRenContract.Rcv_Name like '%" & Replace(projName, "'", "''") & "%')" & _
                                    " AND (ZenriRenContract.blade_model like '%" & Replace(bladeModel, "'", "''") & "%') "
            ' The month clause is appended last and opens with " and (", so it is ANDed with both
            ' LIKE filters. Its outer parentheses stop the ORs from overriding that AND.
            strSql += strWhere

            Dim list As New List(Of ClassZenriRenMonthReport)

            Using dr = SqlGetReader(sqlConn, strSql, "ClassZenrirenMonthReportManager_GetClassList")
                Dim report As ClassZenriRenMonthReport
                While dr.Read
                    report = GetClassFromReader(dr)
                    If report IsNot Nothing Then
                        list.Add(report)
                    End If
                End While
            End Using

            ' Same rule as the other GetClassList: no rows, or only rows that failed to map, give
            ' Nothing.
            If list.Count > 0 Then
                Return list
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_GetClassList")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one joined row by column name. project_no, Rcv_Name, machine_model, blade_model and
    ''' quantity are read from the ZenriRenContract side of the join, so a reader from a query
    ''' without that join fails here. contractSn exists in both tables, but the join condition makes
    ''' the two values equal, so either column gives the same number. Each Object value is converted
    ''' implicitly to its property type. A missing column or a value that cannot be converted
    ''' throws, is logged, and turns the whole row into Nothing.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlDataReader) As ClassZenriRenMonthReport Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetClassFromReader

        Try
            Dim v As New ClassZenriRenMonthReport With
            {
                .bladeArrBefCurMth = r("bladeArrBefCurMth"),
                .bladeArrCurMth = r("bladeArrCurMth"),
                .bladeArrPlan = r("bladeArrPlan"),
                .bladeBefCurMth = r("bladeBefCurMth"),
                .bladeInCurMth = r("bladeInCurMth"),
                .bladePlanInCurMth = r("bladePlanInCurMth"),
                .monthReportDate = r("monthReportDate"),
                .MonthSn = r("MonthSn"),
                .motorArrBefCurMth = r("motorArrBefCurMth"),
                .motorArrCurMth = r("motorArrCurMth"),
                .motorArrPlan = r("motorArrPlan"),
                .motorBefCurMth = r("motorBefCurMth"),
                .motorInCurMth = r("motorInCurMth"),
                .motorPlanInCurMth = r("motorPlanInCurMth"),
                .rotorArrBefCurMth = r("rotorArrBefCurMth"),
                .rotorArrCurMth = r("rotorArrCurMth"),
                .rotorArrPlan = r("rotorArrPlan"),
                .rotorBefCurMth = r("rotorBefCurMth"),
                .rotorInCurMth = r("rotorInCurMth"),
                .rotorPlanInCurMth = r("rotorPlanInCurMth"),
                .turbinArrBefCurMth = r("turbinArrBefCurMth"),
                .turbinArrCurMth = r("turbinArrCurMth"),
                .turbinArrPlan = r("turbinArrPlan"),
                .turbinBefCurMth = r("turbinBefCurMth"),
                .turbinInCurMth = r("turbinInCurMth"),
                .turbinPlanInCurMth = r("turbinPlanInCurMth"),
                .contractSn = r("contractSn"),
                .createDate = r("CreateDate"),
                .project_no = r("project_no"),
                .Rcv_Name = r("Rcv_Name"),
                .machine_model = r("machine_model"),
                .blade_model = r("blade_model"),
                .quantity = r("quantity")
                }
            Return v
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_GetClassFromReader")
        End Try

        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassZenriRenMonthReport) Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetListByFlag

        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlConnection, flag As String) As List(Of ClassZenriRenMonthReport) Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetListByFlag

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and returns the inner Insert's result. It returns -1 if the
    ''' connection cannot be opened.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassZenriRenMonthReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).Insert
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Insert(conn, t)
            End Using


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_insert")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' MonthSn is not in the column list, so the key is left to the database and t.MonthSn is
    ''' ignored. createDate and the contract fields on t are not written either. Only the 24 counts,
    ''' monthReportDate and contractSn are stored.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, t As ClassZenriRenMonthReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).Insert
        Try
            With t

                ' The VALUES list follows the column list position by position: six groups of
                ' turbin, rotor, motor and blade counts, then the quoted monthReportDate, then
                ' contractSn. A column added to one list must be added at the same position in the
                ' other.
                Dim strSql As String = _
                "INSERT INTO ZenriRenMonthReport " & _
                " (turbinArrPlan, rotorArrPlan, motorArrPlan, bladeArrPlan, turbinPlanInCurMth, rotorPlanInCurMth, motorPlanInCurMth, " & _
                "  bladePlanInCurMth, turbinBefCurMth, rotorBefCurMth, motorBefCurMth, bladeBefCurMth, turbinArrBefCurMth, rotorArrBefCurMth, motorArrBefCurMth, " & _
                " bladeArrBefCurMth, turbinInCurMth, rotorInCurMth, motorInCurMth, bladeInCurMth, turbinArrCurMth, rotorArrCurMth, motorArrCurMth, bladeArrCurMth, " & _
                " monthReportDate, " & _
                " contractSn)" & _
                "" & _
                "  VALUES (" _
                                & .turbinArrPlan & "," _
                                & .rotorArrPlan & "," _
                                & .motorArrPlan & "," _
                                & .bladeArrPlan & "," _
                                & .turbinPlanInCurMth & "," _
                                & .rotorPlanInCurMth & "," _
                                & .motorPlanInCurMth & "," _
                                & .bladePlanInCurMth & "," _
                                & .turbinBefCurMth & "," _
                                & .rotorBefCurMth & "," _
                                & .motorBefCurMth & "," _
                                & .bladeBefCurMth & "," _
                                & .turbinArrBefCurMth & "," _
                                & .rotorArrBefCurMth & "," _
                                & .motorArrBefCurMth & "," _
                                & .bladeArrBefCurMth & "," _
                                & .turbinInCurMth & "," _
                                & .rotorInCurMth & "," _
                                & .motorInCurMth & "," _
                                & .bladeInCurMth & "," _
                                & .turbinArrCurMth & "," _
                                & .rotorArrCurMth & "," _
                                & .motorArrCurMth & "," _
                                & .bladeArrCurMth & ",'" _
                                & Replace(.monthReportDate, "'", "''") & "'," _
                                & .contractSn _
                                & ")"


                Return SqlExecuteNonQuery(sqlConn, strSql)

            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_insert")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection and returns the inner Update's result. It returns -1 if the
    ''' connection cannot be opened.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassZenriRenMonthReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).Update
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Update(conn, t)
            End Using


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_update")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Rewrites only the 24 count columns of the row whose monthsn equals t.MonthSn.
    ''' monthReportDate and contractSn are never changed by this method. A MonthSn with no row
    ''' changes nothing.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, t As ClassZenriRenMonthReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).Update
        Try


            With t

                ' Each value is concatenated after "column =". For example, turbinArrPlan 3 and
                ' MonthSn 42 produce "SET turbinArrPlan =3, …" and end with " where monthsn=42".
                Dim strSql As String =
                "UPDATE ZenriRenMonthReport " & _
                "SET turbinArrPlan =" & .turbinArrPlan & ", rotorArrPlan =" & .rotorArrPlan & ", motorArrPlan =" & .motorArrPlan & ", bladeArrPlan =" & .bladeArrPlan & ", " & _
                 "turbinPlanInCurMth =" & .turbinPlanInCurMth & ", rotorPlanInCurMth =" & .rotorPlanInCurMth & ", motorPlanInCurMth =" & .motorPlanInCurMth & ", " & _
                  "  bladePlanInCurMth =" & .bladePlanInCurMth & ", turbinBefCurMth =" & .turbinBefCurMth & ", rotorBefCurMth =" & .rotorBefCurMth & ", motorBefCurMth =" & .motorBefCurMth & ", " & _
                  "bladeBefCurMth =" & .bladeBefCurMth & ", turbinArrBefCurMth =" & .turbinArrBefCurMth & ", rotorArrBefCurMth =" & .rotorArrBefCurMth & ",  motorArrBefCurMth =" & .motorArrBefCurMth & ", " & _
                  "bladeArrBefCurMth =" & .bladeArrBefCurMth & ", turbinInCurMth =" & .turbinInCurMth & ", rotorInCurMth =" & .rotorInCurMth & ", motorInCurMth =" & .motorInCurMth & ", " & _
                  "bladeInCurMth =" & .bladeInCurMth & ", turbinArrCurMth =" & .turbinArrCurMth & ", rotorArrCurMth =" & .rotorArrCurMth & ",   motorArrCurMth =" & .motorArrCurMth & ", " & _
                  "bladeArrCurMth =" & .bladeArrCurMth & _
                  " where monthsn=" & t.MonthSn


                Return SqlExecuteNonQuery(sqlConn, strSql)

            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenMonthReportManager_update")
        End Try

        Return -1
    End Function


    Public Function GetListByFlag1(dbStr As String, flag As Integer) As List(Of ClassZenriRenMonthReport) Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag1(ByVal sqlConn As SqlConnection, flag As Integer) As List(Of ClassZenriRenMonthReport) Implements InterfaceSqlCommon(Of ClassZenriRenMonthReport).GetListByFlag
        Return Nothing
    End Function
End Class
End Namespace
