Imports System.Collections.Generic
Imports System
Imports System.Web.HttpUtility
Imports System.Data.SqlClient


Namespace ZenriRen
Partial Public Class ClassZenriRenManager

    ''' <summary>
    ''' This overload needs a connection that is already open, and it does not close it. The name
    ''' and model are trimmed, and single quotes are doubled so a value with an apostrophe stays
    ''' inside the SQL string literal.
    ''' </summary>
    Public Function GetFiveDetailDataByProjNameBladeModel(ByVal projName As String, ByVal bladeModel As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            ' Detail rows are joined to their header on Header_Id. The name is tested on the
            ' header, and the blade model on the detail row. For example, a name of " North's Farm
            ' " becomes North''s Farm in the literal, and the server reads it back as North's
            ' Farm.
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData INNER JOIN FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " & _
                                    " WHERE (FiveData.rcv_name = '" & Replace(Trim(projName), "'", "''") & "')  AND (FiveDetailData.blade_model = '" & Replace(Trim(bladeModel), "'", "''") & "')"
            ' The shared reader loop gives Nothing when no rows match, and that Nothing is passed
            ' straight back, so this method never returns an empty list.
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            ' Exceptions are logged as Critical and not rethrown. The caller only sees Nothing.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByProjNameBladeModel")
        End Try

        ' Reached only when the Try above caught an exception. A normal run returns from inside
        ' the Try.
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload opens its own connection. The Using block disposes it even though the Return
    ''' happens inside it.
    ''' </summary>
    Public Function GetFiveDetailDataByProjNameBladeModel(ByVal projName As String, ByVal bladeModel As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            ' The inner overload catches and logs its own errors, so this Catch mainly sees
            ' failures from building or opening the connection, such as a bad connection string or
            ' an unreachable server. Both overloads log under the same source name.
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataByProjNameBladeModel(projName, bladeModel, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByProjNameBladeModel")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' projNo, blade_model and machine_model are not trimmed here, unlike the name and document
    ''' queries, so surrounding spaces must match the stored value.
    ''' </summary>
    Public Function GetFiveDetailDataLandBeginInCurMthByprojNo(ByVal projNo As String, ByVal blade_model As String, ByVal machine_model As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            ' The window runs from 00:00:00 on the 1st to 23:59:59 on the last day. In a 30-day
            ' month that is the 1st 00:00:00 through the 30th 23:59:59, so a beginDate of exactly
            ' midnight on the 1st falls inside it. The same bounds are used by the shipped and
            ' landing-completed queries.
            Dim startDate As DateTime = New Date(Now.Year, Now.Month, 1, 0, 0, 0)
            ' DaysInMonth follows the calendar. In February of a leap year it gives 29, so the
            ' window ends on the 29th at 23:59:59, and in a 31-day month it ends on the 31st.
            Dim endDate As DateTime = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month), 23, 59, 59)

            ' The project is matched by name, from FiveData.Rcv_Name to
            ' zenrirenproject.project_name. The contract must also have the same blade and machine
            ' model. If several project or contract rows match, a detail row appears once for each
            ' match.
            Dim cmdTxt As String = "SELECT FivedetailData.* " & _
                " FROM  Fivedetaildata INNER JOIN  FiveData ON FiveData.Header_Id = FiveDetailData.Header_Id INNER JOIN " & _
                " zenrirenproject ON FiveData.Rcv_Name = zenrirenproject.project_name INNER JOIN  ZenriRenContract ON zenrirenproject.project_no = ZenriRenContract.project_no " & _
                " AND FiveDetailData.blade_model = ZenriRenContract.blade_model AND  FiveDetailData.machine_model = ZenriRenContract.machine_model " & _
                " WHERE (ZenriRenContract.project_no = '" & Replace(projNo, "'", "''") & "') " & _
                 " AND ( FiveData.currentState <> " & EnumFiveDataState.未出发 & " and  FiveData.currentState <> " & EnumFiveDataState.中转库启运 & " )" & _
                " AND (FiveData.beginDate >= '" & ToSqlDateText(startDate) & "' AND FiveData.beginDate <='" & ToSqlDateText(endDate) & "')" & _
                " and fivedetaildata.blade_model='" & Replace(blade_model, "'", "''") & "' and fivedetaildata.machine_model='" & Replace(machine_model, "'", "''") & "' "

            ' The WHERE keeps headers whose currentState is neither 未出发 nor 中转库启运 and whose
            ' beginDate is inside the month window. Each enum member is joined into the text as
            ' its numeric value, so currentState is compared as a number. The join already ties
            ' the detail's blade and machine model to the contract's, so the two model arguments
            ' must also equal the contract's values for any row to come back.
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataLandBeginInCurMthByprojNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the query above and disposes it once the inner call returns.
    ''' The inner method catches its own errors, so this Catch handles failures while creating or
    ''' opening the connection.
    ''' </summary>
    Public Function GetFiveDetailDataLandBeginInCurMthByprojNo(ByVal projNo As String, ByVal blade_model As String, ByVal machine_model As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataLandBeginInCurMthByprojNo(projNo, blade_model, machine_model, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataLandBeginInCurMthByprojNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same joins, project filter and beginDate month window as the landing-begin query,
    ''' but has no currentState test. Headers in every state count here, including 未出发 and 中转库启运.
    ''' </summary>
    Public Function GetFiveDetailDataSendInCurMthByprojNo(ByVal projNo As String, ByVal blade_model As String, ByVal machine_model As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim startDate As DateTime = New Date(Now.Year, Now.Month, 1, 0, 0, 0)
            Dim endDate As DateTime = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month), 23, 59, 59)

            Dim cmdTxt As String = "SELECT FivedetailData.* " & _
                " FROM  Fivedetaildata INNER JOIN  FiveData ON FiveData.Header_Id = FiveDetailData.Header_Id INNER JOIN " & _
                " zenrirenproject ON FiveData.Rcv_Name = zenrirenproject.project_name INNER JOIN  ZenriRenContract ON zenrirenproject.project_no = ZenriRenContract.project_no " & _
                " AND FiveDetailData.blade_model = ZenriRenContract.blade_model AND  FiveDetailData.machine_model = ZenriRenContract.machine_model " & _
                " WHERE (ZenriRenContract.project_no = '" & Replace(projNo, "'", "''") & "') " & _
                " AND (FiveData.beginDate >= '" & ToSqlDateText(startDate) & "' AND FiveData.beginDate <='" & ToSqlDateText(endDate) & "') " & _
                " and fivedetaildata.blade_model='" & Replace(blade_model, "'", "''") & "' and fivedetaildata.machine_model='" & Replace(machine_model, "'", "''") & "' "

            ' As with the other queries, Nothing here means either no matching rows or a logged
            ' error, and the caller cannot tell which.
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataSendInCurMthByprojNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Wraps the query above with a connection opened here and disposed when the inner call
    ''' returns.
    ''' </summary>
    Public Function GetFiveDetailDataSendInCurMthByprojNo(ByVal projNo As String, ByVal blade_model As String, ByVal machine_model As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataSendInCurMthByprojNo(projNo, blade_model, machine_model, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataSendInCurMthByprojNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the two queries above, the state test is on FiveDetailData.currentState, not on the
    ''' header. The month window is applied to FiveData.endDate instead of beginDate. A detail row
    ''' is kept only if its own state is one of the ten listed members.
    ''' </summary>
    Public Function GetFiveDetailDataLandOverInCurMthByprojNo(ByVal projNo As String, ByVal blade_model As String, ByVal machine_model As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim startDate As DateTime = New Date(Now.Year, Now.Month, 1, 0, 0, 0)
            Dim endDate As DateTime = New Date(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month), 23, 59, 59)

            ' The ten state tests sit inside one pair of parentheses. SQL evaluates AND before OR,
            ' so without them a row in, for example, 卸货 would pass on that test alone and skip the
            ' date and model filters.
            Dim cmdTxt As String = "SELECT FivedetailData.* " & _
                " FROM  Fivedetaildata INNER JOIN  FiveData ON FiveData.Header_Id = FiveDetailData.Header_Id INNER JOIN " & _
                " zenrirenproject ON FiveData.Rcv_Name = zenrirenproject.project_name INNER JOIN  ZenriRenContract ON zenrirenproject.project_no = ZenriRenContract.project_no " & _
                " AND FiveDetailData.blade_model = ZenriRenContract.blade_model AND  FiveDetailData.machine_model = ZenriRenContract.machine_model " & _
                " WHERE (ZenriRenContract.project_no = '" & Replace(projNo, "'", "''") & "')" & _
                " AND (FiveDetailData.currentState = " & EnumFiveDataState.卸货 & " or FiveDetailData.currentState = " & EnumFiveDataState.签收 & "  or FiveDetailData.currentState = " & EnumFiveDataState.拒绝签收 & " " & _
                " or FiveDetailData.currentState = " & EnumFiveDataState.到货 & "  or FiveDetailData.currentState = " & EnumFiveDataState.中转库车辆解绑 & "  or FiveDetailData.currentState = " & EnumFiveDataState.中转库卸货确认 & " " & _
                " or FiveDetailData.currentState = " & EnumFiveDataState.战略中转库车辆解绑 & "  or FiveDetailData.currentState = " & EnumFiveDataState.战略中转库卸货确认 & "  or FiveDetailData.currentState = " & EnumFiveDataState.港口车辆解绑 & " " & _
                " or FiveDetailData.currentState = " & EnumFiveDataState.港口卸货确认 & " ) AND (FiveData.endDate >= '" & ToSqlDateText(startDate) & "' AND FiveData.endDate <='" & ToSqlDateText(endDate) & "') " & _
                " and fivedetaildata.blade_model='" & Replace(blade_model, "'", "''") & "' and fivedetaildata.machine_model='" & Replace(machine_model, "'", "''") & "' "

            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataLandOverInCurMthByprojNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Wraps the query above with a connection opened here and disposed when the inner call
    ''' returns.
    ''' </summary>
    Public Function GetFiveDetailDataLandOverInCurMthByprojNo(ByVal projNo As String, ByVal blade_model As String, ByVal machine_model As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataLandOverInCurMthByprojNo(projNo, blade_model, machine_model, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataLandOverInCurMthByprojNo")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every detail row of every header whose rcv_name equals the trimmed name, with no
    ''' model, state or date filter. Several headers sharing the name all contribute their rows.
    ''' </summary>
    Public Function GetFiveDetailDataByProjName(ByVal projName As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData INNER JOIN FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " & _
                                    " WHERE (FiveData.rcv_name = '" & Replace(Trim(projName), "'", "''") & "') "
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByProjName")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens and disposes a connection around the name query above. Only connection failures reach
    ''' this Catch.
    ''' </summary>
    Public Function GetFiveDetailDataByProjName(ByVal projName As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataByProjName(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByProjName")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Has the same shape as the name query but matches the header's Doc_Number. The number is
    ''' trimmed and its quotes doubled before it goes into the literal.
    ''' </summary>
    Public Function GetFiveDetailDataByDocNumber(ByVal Doc_Number As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData INNER JOIN FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id " & _
                                    " WHERE (FiveData.Doc_Number = '" & Replace(Trim(Doc_Number), "'", "''") & "') "
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByDocNumber")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens and disposes a connection around the document-number query above.
    ''' </summary>
    Public Function GetFiveDetailDataByDocNumber(ByVal DocNumber As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataByDocNumber(DocNumber, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByDocNumber")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads FiveDetailData alone, without joining FiveData, so a detail row is found even when no
    ''' header row exists for it. The result is still a list. The update statement keys on
    ''' Header_Id, line_id and item_num together, so callers wanting one record must pick from the
    ''' list.
    ''' </summary>
    Public Function GetFiveDetailDataByHeaderIDLineID(ByVal Header_ID As String, ByVal lineId As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            ' Header_Id and Line_Id are compared as quoted, trimmed strings.
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData  WHERE (FiveDetailData.Header_Id = '" & Replace(Trim(Header_ID), "'", "''") & "' and FiveDetailData.Line_Id = '" & Replace(Trim(lineId), "'", "''") & "') "
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByHeaderIDLineID")
        End Try

        Return Nothing
    End Function

    Public Function GetFiveDetailDataByHeaderIDLineID(ByVal Header_ID As String, ByVal lineId As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataByHeaderIDLineID(Header_ID, lineId, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByHeaderIDLineID")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every detail row carrying this Header_Id. It reads FiveDetailData alone, with no
    ''' join to FiveData, so header state and name play no part.
    ''' </summary>
    Public Function GetFiveDetailDataByHeaderID(ByVal Header_ID As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            Dim cmdTxt As String = "SELECT FiveDetailData.* FROM  FiveDetailData  WHERE (FiveDetailData.Header_Id = '" & Replace(Trim(Header_ID), "'", "''") & "') "
            Return GetFiveDetailDataCommon(cmdTxt, sqlConn)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByHeaderID")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens and disposes a connection around the header query above.
    ''' </summary>
    Public Function GetFiveDetailDataByHeaderID(ByVal Header_ID As String, ByVal dbStr As String) As List(Of ClassFiveDetailData)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDetailDataByHeaderID(Header_ID, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataByHeaderID")
        End Try

        Return Nothing
    End Function
    ''' <summary>
    ''' Shared reader loop for every detail query. The connection must already be open, and it is
    ''' left open for the caller.
    ''' </summary>
    Public Function GetFiveDetailDataCommon(ByVal cmdTxt As String, ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassFiveDetailData)
        Try
            ' End Using disposes the reader before the method returns, which frees the connection
            ' for the next command. While a reader is open, another command on the same connection
            ' fails unless the connection string enables multiple active result sets.
            Using sqlReader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "GetFiveDetailDataCommon")
                Dim fdds As New List(Of ClassFiveDetailData)

                ' Each Read moves to the next row. Mapping is done per row by
                ' GetFiveDetailDataFromReader, which logs its own errors.
                While sqlReader.Read
                    ' Rows the reader mapper returns as Nothing are skipped, so the list can be
                    ' shorter than the number of rows read.
                    Dim fdd As ClassFiveDetailData = GetFiveDetailDataFromReader(sqlReader)
                    If fdd IsNot Nothing Then
                        fdds.Add(fdd)
                    End If
                End While

                ' No matching rows gives Nothing, not an empty list, and a logged exception also
                ' gives Nothing. Callers must check for Nothing and cannot tell the two cases
                ' apart.
                If fdds.Count > 0 Then
                    Return fdds
                Else
                    Return Nothing
                End If

            End Using
        Catch ex As Exception
            ' An error while opening or reading is logged here, and the records collected so far
            ' are dropped.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataCommon")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes the one row with this record's sn. -1 means an exception was caught and logged.
    ''' </summary>
    Public Function DeleteFiveDetailDataSingle(ByVal fdd As WindowsControlLibrary.ZenriRen.ClassFiveDetailData, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' A Nothing fdd fails when .sn is read, and the Catch turns that into -1.
            With fdd
                ' sn is placed into the statement without quotes, so its text must be a literal
                ' SQL Server can compare with the sn column.
                Dim cmdTxt As String = "DELETE FROM FiveDetailData " & " WHERE  sn=" & .sn

                ' The helper's result is returned as it is, and in this method -1 comes only from
                ' the Catch below. For example, an sn of 42 gives DELETE FROM FiveDetailData WHERE
                ' sn=42.
                Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveDetailDataSingle")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Opens its own connection, deletes through the overload above, and closes the connection on
    ''' return.
    ''' </summary>
    Public Function DeleteFiveDetailDataSingle(ByVal fdd As WindowsControlLibrary.ZenriRen.ClassFiveDetailData, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteFiveDetailDataSingle(fdd, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveDetailDataSingle")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Deletes every detail row of one header. -1 means an exception was caught and logged.
    ''' </summary>
    Public Function DeleteFiveDetailDataByID(ByVal Header_Id As String, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' Unlike the single delete, the key is trimmed, quoted and has its quotes doubled. A
            ' Header_Id of H1 with surrounding spaces therefore removes rows stored as H1.
            Dim cmdTxt As String = "delete from  FiveDetailData  where Header_Id='" & Replace(Trim(Header_Id), "'", "''") & "'"
            ' If no row has this Header_Id, nothing is removed and no error is raised. The
            ' helper's result is passed back unchanged.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveDetailDataByID")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection for the header-wide delete and disposes it when the call returns.
    ''' </summary>
    Public Function DeleteFiveDetailDataByID(ByVal Header_Id As String, ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteFiveDetailDataByID(Header_Id, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFiveDetailDataByID")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Each record is updated one at a time on the given connection. An empty list returns 0. A
    ''' Nothing list throws inside the Try and gives -1.
    ''' </summary>
    Public Function UpdateFiveDetailData(ByVal fddList As List(Of ClassFiveDetailData), ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim updatedSum As Integer = 0
            For Each fdd As ClassFiveDetailData In fddList
                With fdd
                    ' fdd is a single record, so this call binds to the ClassFiveDetailData
                    ' overload in the writes file, not back to this list overload.
                    Dim fLoopUpdated As Integer = UpdateFiveDetailData(fdd, sqlConn)

                    ' A failed record returns zero or a negative count, and that adds nothing. The
                    ' total can be lower than the list size, and records written before a failure
                    ' stay written.
                    If fLoopUpdated > 0 Then
                        updatedSum += fLoopUpdated
                    End If
                End With
            Next
            ' For example, three records whose updates return 1, 0 and 1 give a total of 2.
            Return updatedSum
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDetailData")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Every update in the list shares the one connection opened here. It is disposed when the loop
    ''' finishes or fails.
    ''' </summary>
    Public Function UpdateFiveDetailData(ByVal fddList As List(Of ClassFiveDetailData), ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateFiveDetailData(fddList, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDetailData")
        End Try

        Return -1
    End Function
End Class
End Namespace
