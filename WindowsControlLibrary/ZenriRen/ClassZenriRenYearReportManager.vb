' Turns ZenriRenYearReport rows, joined to their ZenriRenContract row, into
' ClassZenriRenYearReport objects, and turns those objects back into INSERT, UPDATE and DELETE
' statements. The methods that take an open SqlConnection build the SQL text and hand it to
' ModuleSql, and every read passes each row through GetClassFromReader. The Private members that
' implement InterfaceSqlCommon only forward to the named public methods, so interface callers and
' direct callers share one code path. Exceptions are caught in each method, logged, and turned
' into a return value: Nothing for reads, -1 for Insert and Update, 0 for the deletes.
Namespace ZenriRen
''' <summary>
''' Reads and writes yearly blade delivery reports in ZenriRenYearReport. Every read joins
''' ZenriRenContract, so a report whose contractSn has no contract row is never returned. Each
''' operation has a dbStr overload that opens and closes its own connection, and an overload that
''' uses a caller's open connection.
''' </summary>
Public Class ClassZenriRenYearReportManager
    Implements InterfaceSqlCommon(Of ClassZenriRenYearReport)

#Region "新加"

    ''' <summary>
    ''' Runs DeleteByYearsn on a connection opened here. If Open or the delete throws, the exception
    ''' is logged and no Return is reached, so the caller gets 0, the Integer default, unlike Insert
    ''' and Update, which give -1 on failure.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenriRenYearReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).Delete

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.DeleteByYearsn(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_DeleteByYearsn")
        End Try

    End Function

    ''' <summary>
    ''' Deletes the report rows whose yearSn equals t.YearSn and reads no other field of t, so an
    ''' object from any getter here can be passed straight back. A Nothing t throws when YearSn is
    ''' read, which is logged and yields 0.
    ''' </summary>
    Public Function DeleteByYearsn(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenriRenYearReport) As Integer

        Try
            ' YearSn is concatenated as a bare number, so no quoting is needed; YearSn 42 gives
            ' DELETE FROM ZenriRenYearReport WHERE yearSn = 42.
            Dim sql As String = "DELETE FROM ZenriRenYearReport WHERE yearSn = " & t.YearSn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_DeleteByYearsn")

        End Try

    End Function

    ''' <summary>
    ''' Private, so it is reached only through an InterfaceSqlCommon reference; it forwards to
    ''' DeleteByYearsn, so both entry points delete by YearSn.
    ''' </summary>
    Private Function InterfaceSqlCommon_Delete(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassZenriRenYearReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).Delete
        Return DeleteByYearsn(sqlConn, t)
    End Function

    ''' <summary>
    ''' The interface's DeleteByFlag is mapped to deletion by contract, so the flag here is a
    ''' contractSn, not a yearSn. As in Delete, a failure returns 0.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal contractSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).DeleteByFlag

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.DeleteByContractSn(sqlConn, contractSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_DeleteByContractSn")
        End Try

    End Function

    Public Function DeleteByContractSn(ByVal sqlConn As SqlClient.SqlConnection, ByVal contractSn As Integer) As Integer

        Try
            ' This removes every report of the contract and leaves the ZenriRenContract row in
            ' place.
            Dim sql As String = "DELETE FROM ZenriRenYearReport WHERE contractSn = " & contractSn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_DeleteByContractSn")

        End Try

    End Function


    ''' <summary>
    ''' Interface form of DeleteByFlag on a caller's connection; the flag is again read as a
    ''' contractSn.
    ''' </summary>
    Private Function InterfaceSqlCommon_DeleteByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal contractSn As Integer) As System.Int32 Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).DeleteByFlag
        Return DeleteByContractSn(sqlConn, contractSn)
    End Function

#End Region

#Region "取"

    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened, when nothing matches, and when the
    ''' lookup throws, so callers cannot tell these cases apart.
    ''' </summary>
    Public Function GetClassByProjectNameYear(ByVal dbStr As String, ByVal projName As String, ByVal bladeModel As String, ByVal yearReportDate As String) As ClassZenriRenYearReport
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByProjectNameYear(sqlConn, projName, bladeModel, yearReportDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByProjectNameYear")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds a report by exact receiver name, blade model and report date. Name and model are
    ''' trimmed before comparison, but the date is not, so ' 2020' matches only a stored ' 2020'.
    ''' When several contracts share Rcv_Name and blade_model, only the first row read is returned,
    ''' and with no ORDER BY the server picks that row.
    ''' </summary>
    Public Function GetClassByProjectNameYear(ByVal sqlConn As SqlClient.SqlConnection, ByVal projName As String, ByVal bladeModel As String, ByVal yearReportDate As String) As ClassZenriRenYearReport
        Try
            ' Each single quote in the inputs is doubled, so the value stays one SQL string
            ' literal; x'y becomes 'x''y'.
            Dim sql As String = "SELECT ZenriRenYearReport.* ,ZenriRenContract.*  FROM  ZenriRenYearReport INNER JOIN  ZenriRenContract ON ZenriRenYearReport.contractSn = ZenriRenContract.contractSn  " & _
                                "WHERE (ZenriRenContract.Rcv_Name = '" & Replace(Trim(projName), "'", "''") & "') AND (ZenriRenContract.blade_model = '" & Replace(Trim(bladeModel), "'", "''") & "')" & _
                                " AND (ZenriRenYearReport.yearReportDate = '" & Replace(yearReportDate, "'", "''") & "')"
            Using reader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetClassByProjectNameYear")
                ' The loop returns on its first row, so it works as an "if a row exists" test. The
                ' Using still disposes the reader on that return, and when there are no rows the
                ' method falls through to Return Nothing.
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByProjectNameYear")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string form of the search below; it returns Nothing both on error and when
    ''' nothing matches.
    ''' </summary>
    Public Function GetClassListByProjectNameYear(ByVal dbStr As String, ByVal projName As String, ByVal bladeModel As String, ByVal yearReportDate As String) As List(Of ClassZenriRenYearReport)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassListByProjectNameYear(sqlConn, projName, bladeModel, yearReportDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassListByProjectNameYear")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches by substring: Rcv_Name and blade_model are matched with LIKE '%value%', so an empty
    ''' projName or bladeModel removes the filter on that column, except for NULL values.
    ''' yearReportDate is a comma-separated list of exact dates joined with OR, and an empty list
    ''' adds no date condition at all.
    ''' </summary>
    Public Function GetClassListByProjectNameYear(ByVal sqlConn As SqlClient.SqlConnection, ByVal projName As String, ByVal bladeModel As String, ByVal yearReportDate As String) As List(Of ClassZenriRenYearReport)
        Try

            ' RemoveEmptyEntries drops blank items, so '2019,,2020,' yields two items. Items are
            ' not trimmed, so '2019, 2020' searches for ' 2020' with its leading space. A Nothing
            ' yearReportDate throws here, and the method then returns Nothing.
            Dim array As String() = yearReportDate.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
            Dim whereYearTemp As String = ""
            For Each reportYear As String In array
                whereYearTemp += "(ZenriRenYearReport.yearReportDate = '" + Replace(reportYear, "'", "''") + "') or "
            Next

            ' Skipped when no item survives the split, which leaves the query with no date
            ' condition.
            If whereYearTemp.Length > 0 Then
                ' Cuts the last three characters, the 'or ' after the final clause, and leaves a
                ' trailing space. For '2019,2020' the condition becomes  and (
                ' (ZenriRenYearReport.yearReportDate = '2019') or
                ' (ZenriRenYearReport.yearReportDate = '2020')  ).
                whereYearTemp = Left(whereYearTemp, whereYearTemp.Length - 3)
                whereYearTemp = " and ( " + whereYearTemp + " )"
            End If

            Dim sql As String = "SELECT ZenriRenYearReport.* ,ZenriRenContract.*  FROM  ZenriRenYearReport INNER JOIN  ZenriRenContract ON ZenriRenYearReport.contractSn = ZenriRenContract.contractSn  " & _
                                "WHERE (ZenriRenContract.Rcv_Name like '%" & Replace(Trim(projName), "'", "''") & "%') AND (ZenriRenContract.blade_model like  '%" & Replace(Trim(bladeModel), "'", "''") & "%') " & _
                                whereYearTemp & ""

            Dim alist As List(Of ClassZenriRenYearReport) = New List(Of ClassZenriRenYearReport)
            Using reader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetClassListByProjectNameYear")
                While reader.Read
                    Dim t As ClassZenriRenYearReport = GetClassFromReader(reader)
                    ' GetClassFromReader returns Nothing for a row it could not convert; that row
                    ' is left out and the search goes on.
                    If Not (t Is Nothing) Then
                        alist.Add(t)
                    End If
                End While
            End Using

            ' An empty result comes back as Nothing, not as an empty list, so callers must test
            ' for Nothing before they use Count.
            If alist.Count > 0 Then
                Return alist
            Else
                Return Nothing
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassListByProjectNameYear")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' With a connection string, the interface's GetClassByFlag reads its integer flag as the
    ''' report key YearSn.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal yearSn As Integer) As ClassZenriRenYearReport Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByYearSn(sqlConn, yearSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByYearSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up one report by YearSn and returns Nothing when there is no such row or when the read
    ''' throws.
    ''' </summary>
    Public Function GetClassByYearSn(ByVal sqlConn As SqlClient.SqlConnection, ByVal yearSn As Integer) As ClassZenriRenYearReport
        Try
            Dim sql As String = "SELECT ZenriRenYearReport.* , ZenriRenContract.* FROM " & _
                 " ZenriRenYearReport INNER JOIN " & _
                 " ZenriRenContract ON ZenriRenYearReport.contractSn = ZenriRenContract.contractSn where ZenriRenYearReport.yearsn=" & yearSn
            Using reader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetClassByYearSn")
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByYearSn")
        End Try
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal yearSn As Integer) As ClassZenriRenYearReport Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetClassByFlag
        Return GetClassByYearSn(sqlConn, yearSn)
    End Function

    ''' <summary>
    ''' Returns every report of one contract, or Nothing when it has none or on error.
    ''' </summary>
    Public Function GetClassByContractSn(ByVal dbStr As String, ByVal contractSn As Integer) As List(Of ClassZenriRenYearReport)

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByContractSn(sqlConn, contractSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_GetClassByContractSn")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' A contract with no reports and a contractSn with no contract row both give Nothing, because
    ''' the inner join yields no rows in either case.
    ''' </summary>
    Public Function GetClassByContractSn(ByVal sqlConn As SqlClient.SqlConnection, ByVal contractSn As Integer) As List(Of ClassZenriRenYearReport)

        Try
            Dim sql As String = "SELECT ZenriRenYearReport.* , ZenriRenContract.* FROM " & _
                 " ZenriRenYearReport INNER JOIN " & _
                 " ZenriRenContract ON ZenriRenYearReport.contractSn = ZenriRenContract.contractSn where ZenriRenYearReport.contractSn=" & contractSn
            Dim alist As List(Of ClassZenriRenYearReport) = New List(Of ClassZenriRenYearReport)
            Using reader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "ClassZenriRenYearReportManager_GetClassByContractSn")
                While reader.Read
                    Dim t As ClassZenriRenYearReport = GetClassFromReader(reader)
                    If Not (t Is Nothing) Then
                        alist.Add(t)
                    End If
                End While
            End Using
            ' Follows the same rule as the other list readers: no rows gives Nothing.
            If alist.Count > 0 Then
                Return alist
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_GetClassByContractSn")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Connection-string form of the contract-and-date lookup below.
    ''' </summary>
    Public Function GetClassByContractSnYearReportDate(ByVal dbStr As String, ByVal contractSn As Integer, ByVal yearReportDate As String) As ClassZenriRenYearReport
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByContractSnYearReportDate(sqlConn, contractSn, yearReportDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByContractSnYearReportDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact match on contract and report date, with the date sent as a quoted string literal. Only
    ''' the first matching row is returned, so this can serve as an existence test before Insert,
    ''' whose SQL does not check for a duplicate.
    ''' </summary>
    Public Function GetClassByContractSnYearReportDate(ByVal sqlConn As SqlClient.SqlConnection, ByVal contractSn As Integer, ByVal yearReportDate As String) As ClassZenriRenYearReport
        Try
            Dim sql As String = "SELECT ZenriRenYearReport.* , ZenriRenContract.* FROM " & _
                 " ZenriRenYearReport INNER JOIN " & _
                 " ZenriRenContract ON ZenriRenYearReport.contractSn = ZenriRenContract.contractSn " & _
                 " where ZenriRenYearReport.contractSn=" & contractSn & " and ZenriRenYearReport.yearReportDate='" & Replace(yearReportDate, "'", "''") & "'"
            Using reader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "GetClassByContractSnYearReportDate")
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByContractSnYearReportDate")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByYearReportDate(ByVal dbStr As String, ByVal yearReportDate As String) As ClassZenriRenYearReport

        Return Nothing

    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal dbStr As String, ByVal yearReportDate As String) As ClassZenriRenYearReport Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetClassByFlag
        Return Me.GetClassByYearReportDate(dbStr, yearReportDate)
    End Function

    Public Function GetClassByYearReportDate(ByVal sqlConn As SqlClient.SqlConnection, ByVal yearReportDate As String) As ClassZenriRenYearReport

        Return Nothing

    End Function

    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal yearReportDate As String) As ClassZenriRenYearReport Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetClassByFlag
        Return GetClassByYearReportDate(sqlConn, yearReportDate)
    End Function


    ''' <summary>
    ''' This reads contract columns as well as report columns, so the reader must come from a query
    ''' joined to ZenriRenContract. Both tables have contractSn. Under the join condition the two
    ''' columns hold the same value, so either one gives the same contractSn.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassZenriRenYearReport Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetClassFromReader

        Try

            ' A new object is made for each row, so the list methods never share one instance
            ' between rows.
            Dim t As New ClassZenriRenYearReport

            With t
                .contractSn = r.Item("contractSn")
                .currentYearPlanQty = r.Item("currentYearPlanQty")
                .lastYearArriveQty = r.Item("lastYearArriveQty")

                ' SqlDataReader falls back to a case-insensitive name lookup when no exact-case
                ' column exists, so 'YearReportDate' and 'YearSn' still resolve.
                .YearReportDate = r.Item("YearReportDate")
                .createDate = r.Item("CreateDate")
                ' blade_model and Rcv_Name are ZenriRenContract columns, as the search queries
                ' qualify them, so this line needs the joined query.
                .blade_model = r.Item("blade_model")
                .machine_model = r.Item("machine_model")
                .project_no = r.Item("project_no")
                .quantity = r.Item("quantity")
                .Rcv_Name = r.Item("Rcv_Name")
                .YearSn = r.Item("YearSn")

            End With
            Return t
        Catch ex As Exception
            ' A missing column or a value whose conversion fails ends here; the row becomes
            ' Nothing, which the list methods skip.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_GetClassFromReader")
        End Try
        Return Nothing

    End Function

#End Region

#Region "取List"

    ''' <summary>
    ''' Returns all reports with exactly this report date across every contract, or Nothing when
    ''' none match or on error.
    ''' </summary>
    Public Function GetListByYearReportDate(ByVal dbStr As String, ByVal yearReportDate As String) As List(Of ClassZenriRenYearReport)

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByYearReportDate(sqlConn, yearReportDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_GetClassByYearReportDate")
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' The interface's GetListByFlag overload that takes a String is mapped to the report-date
    ''' search.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal dbStr As String, ByVal yearReportDate As String) As System.Collections.Generic.List(Of ClassZenriRenYearReport) Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetListByFlag
        Return GetListByYearReportDate(dbStr, yearReportDate)
    End Function

    Public Function GetListByYearReportDate(ByVal sqlConn As SqlClient.SqlConnection, ByVal yearReportDate As String) As List(Of ClassZenriRenYearReport)

        Try
            Dim sql As String = "SELECT ZenriRenYearReport.* , ZenriRenContract.* FROM " & _
                 " ZenriRenYearReport INNER JOIN " & _
                 " ZenriRenContract ON ZenriRenYearReport.contractSn = ZenriRenContract.contractSn " & _
                 "where ZenriRenYearReport.yearReportDate='" & Replace(yearReportDate, "'", "''") & "'"
            Dim alist As List(Of ClassZenriRenYearReport) = New List(Of ClassZenriRenYearReport)
            Using reader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "ClassZenriRenYearReportManager_GetClassByYearReportDate")
                While reader.Read
                    Dim t As ClassZenriRenYearReport = GetClassFromReader(reader)
                    If Not (t Is Nothing) Then
                        alist.Add(t)
                    End If
                End While
            End Using
            If alist.Count > 0 Then
                Return alist
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_GetClassByYearReportDate")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Same mapping as above, on a caller's connection.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal yearReportDate As String) As System.Collections.Generic.List(Of ClassZenriRenYearReport) Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetListByFlag
        Return GetListByYearReportDate(sqlConn, yearReportDate)
    End Function

#End Region

#Region "增加"


    ''' <summary>
    ''' Inserts through the overload below on a connection opened here; -1 means the connection
    ''' could not be opened or the insert threw.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenriRenYearReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).Insert

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_Insert")
        End Try

        Return -1

    End Function

    ''' <summary>
    ''' Writes only contractSn, the two quantities and the report date; YearSn, createDate and the
    ''' contract fields on t are not part of the statement. contractSn must name an existing
    ''' ZenriRenContract row, or no getter here will see the new report.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenriRenYearReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).Insert

        Try
            With t
                ' Numbers go in unquoted and the date quoted with doubled single quotes;
                ' contractSn 7, plan 120, arrived 80 and date 2020 give VALUES (7,120,80,'2020').
                Dim sql As String = "INSERT INTO ZenriRenYearReport " & _
                     " (contractSn, currentYearPlanQty, lastYearArriveQty, yearReportDate) VALUES (" & _
                     "" & .contractSn & _
                     "," & .currentYearPlanQty & _
                     "," & .lastYearArriveQty & _
                     ",'" & Replace(.YearReportDate, "'", "''") & "')"


                ' Returns whatever ModuleSql.SqlExecuteNonQuery reports; the -1 below comes only
                ' from an exception in this method.
                Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_Insert")
        End Try
        Return -1

    End Function

#End Region

#Region "修改"

    ''' <summary>
    ''' Changes the row chosen by t.YearSn through UpdateByYearSn and returns -1 if opening the
    ''' connection or the update throws.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassZenriRenYearReport) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).Update

        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.UpdateByYearSn(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_UpdateByYearSn")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Rewrites both quantities and the report date of the row whose YearSn equals t.YearSn.
    ''' contractSn is not in the SET list, so a report cannot be moved to another contract here, and
    ''' a YearSn that matches no row raises no exception.
    ''' </summary>
    Public Function UpdateByYearSn(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenriRenYearReport) As Integer
        Try
            With t
                Dim sql As String = "UPDATE ZenriRenYearReport SET currentYearPlanQty =" & .currentYearPlanQty & _
                ", lastYearArriveQty =" & .lastYearArriveQty & _
                ", yearReportDate='" & Replace(.YearReportDate, "'", "''") & "' where YearSn =" & .YearSn

                Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenYearReportManager_UpdateByYearSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Interface Update on a caller's connection forwards here as well, so both Update paths select
    ''' the row by YearSn.
    ''' </summary>
    Private Function InterfaceSqlCommon_Update(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassZenriRenYearReport) As System.Int32 Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).Update
        Return UpdateByYearSn(sqlConn, t)
    End Function

#End Region

#Region "additional"

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenYearReport) Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetListByFlag

        Return Nothing

    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenYearReport) Implements InterfaceSqlCommon(Of ClassZenriRenYearReport).GetListByFlag

        Return Nothing

    End Function

#End Region

End Class
End Namespace
