Imports System.Data.SqlClient

Namespace ZenriRen
Partial Public Class ClassZenriRenManager

    ''' <summary>
    ''' This overload runs on a connection the caller has already opened and leaves it open. Nothing
    ''' means the call failed and was logged, while an empty list means nothing matched.
    ''' </summary>
    Public Function GetFiveDataByDateWorkState(ByVal startDate As DateTime, ByVal endDate As DateTime, _
                                               ByVal workState As EnumFiveDataState, ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
        Try
            ' Both ends of the range are inclusive on createdate. If endDate carries a time of
            ' midnight, rows created later that same day fall outside the range.
            Dim cmdTxt As String = "select * from FiveData " & _
                                    " where createdate>='" & ToSqlDateText(startDate) & "' and createDate<='" & ToSqlDateText(endDate) & "'"
            ' workStateNum holds the numeric value of workState narrowed to Byte. This number is
            ' what goes into the SQL text in the Cases below.
            Dim workStateNum As Byte = [Enum].Parse(GetType(EnumFiveDataState), workState)

            ' Any state not listed in a Case keeps the query from the first assignment, filtered
            ' by date alone, so every FiveData row created in the range comes back.
            Select Case workState
                ' These four states are matched against the header's own currentState, with no
                ' join.
                Case EnumFiveDataState.None, EnumFiveDataState.Create, EnumFiveDataState.ReceiveConfirm, EnumFiveDataState.SupervisorConfirmApproved
                    cmdTxt = cmdTxt & " and currentState=" & workStateNum

                ' These states are matched on detail lines. The join yields one header row per
                ' matching detail line, so a header can appear several times until
                ' GetFivedataListFilterd drops the repeats.
                Case EnumFiveDataState.SupervisorConfirm, EnumFiveDataState.ReceiveGoods, EnumFiveDataState.RejectSucess
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE  (FiveDetailData.currentState = " & workStateNum & ") and " & _
                                " (FiveData.createdate>='" & ToSqlDateText(startDate) & "' and FiveData.createDate<='" & ToSqlDateText(endDate) & "')"
                ' These two states build the same query: a header qualifies if any of its detail
                ' lines is in neither ReceiveGoods nor SupervisorConfirm. This differs from the
                ' one-state cases above.
                Case EnumFiveDataState.PartialReceive, EnumFiveDataState.WaitReceive
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE (FiveDetailData.currentState<>" & EnumFiveDataState.ReceiveGoods & " and " & _
                                "FiveDetailData.currentState<>" & EnumFiveDataState.SupervisorConfirm & ") and " & _
                                " (FiveData.createdate>='" & ToSqlDateText(startDate) & "' and FiveData.createDate<='" & ToSqlDateText(endDate) & "')"
                ' This is the same test as the previous Case with RejectSucess added as a third
                ' excluded detail state.
                Case EnumFiveDataState.NotAllReceived
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE (FiveDetailData.currentState<>" & EnumFiveDataState.ReceiveGoods & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.SupervisorConfirm & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.RejectSucess & ") and " & _
                                " (FiveData.createdate>='" & ToSqlDateText(startDate) & "' and FiveData.createDate<='" & ToSqlDateText(endDate) & "')"
            End Select
            ' The helper removes repeated headers and loads the detail lines for each one, using
            ' this same connection.
            Return GetFivedataListFilterd(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDateWorkState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Scans the list in order and stops at the first record whose Doc_Number equals docNum. A
    ''' Nothing list or Nothing entries count as no match, so the result is False rather than an
    ''' error.
    ''' </summary>
    Private Function IsContainsFiveData(ByVal fdList As List(Of ClassFiveData), ByVal docNum As String) As Boolean
        If fdList IsNot Nothing Then
            For Each fd As ClassFiveData In fdList
                If fd IsNot Nothing Then
                    ' This is plain string equality on the untrimmed values, so two numbers that
                    ' differ only in surrounding spaces count as different records.
                    If fd.Doc_Number = docNum Then
                        Return True
                    End If
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' The join queries above can return one header several times. This keeps the first row for
    ''' each Doc_Number in reader order, then attaches the detail lines to each kept row. Example:
    ''' rows A, A, B give A and B, followed by two detail lookups.
    ''' </summary>
    Private Function GetFivedataListFilterd(ByVal sqlConn As SqlConnection, ByVal cmdTxt As String) As List(Of ClassFiveData)
        Try
            ' If the query fails, clist is Nothing and the loop below throws. That is caught here,
            ' so the caller gets Nothing.
            Dim clist As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            Dim fdList As List(Of ClassFiveData) = New List(Of ClassFiveData)
            ' Each new row is checked against every row already kept, so the work grows with the
            ' square of the row count.
            For Each fd As ClassFiveData In clist
                If Not IsContainsFiveData(fdList, fd.Doc_Number) Then
                    fdList.Add(fd)
                End If
            Next

            For Each fditem As ClassFiveData In fdList
                ' This runs one detail query per kept header on the shared connection. It must
                ' come after the reader in GetFiveDataByCmdTxt has been closed, because a
                ' connection can have only one open reader unless MARS is enabled.
                Dim fdDetails As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fditem.Doc_Number, sqlConn)
                ' If the detail lookup gives Nothing, the record keeps whatever FiveDetailDataList
                ' it already had.
                If fdDetails IsNot Nothing Then
                    fditem.FiveDetailDataList = fdDetails
                End If
            Next

            Return fdList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFivedataListFilterd")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload opens a connection just for this call, and Using closes it even when Return
    ''' leaves the block. Open failures are logged here and give Nothing.
    ''' </summary>
    Public Function GetFiveDataByDateWorkState(ByVal startDate As DateTime, ByVal endDate As DateTime, _
                                              ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByDateWorkState(startDate, endDate, workState, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDateWorkState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads every row of any FiveData query into a list. Rows for which GetFiveDataFromReader
    ''' gives Nothing are skipped instead of ending the read. No rows give an empty list, and an
    ''' error gives Nothing.
    ''' </summary>
    Private Function GetFiveDataByCmdTxt(ByVal sqlConn As SqlConnection, ByVal cmdTxt As String) As List(Of ClassFiveData)
        Try
            Dim fdlist As New List(Of ClassFiveData)
            Dim fitem As ClassFiveData
            ' The reader is disposed when the Using block ends, so the connection is free again
            ' for the detail lookups that callers run next.
            Using reader As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetFiveDataByCmdTxt")
                While reader.Read
                    fitem = GetFiveDataFromReader(reader)
                    If fitem IsNot Nothing Then
                        fdlist.Add(fitem)
                    End If
                End While
            End Using
            Return fdlist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByCmdTxt")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload opens its own connection for one search and closes it on return or on an
    ''' error.
    ''' </summary>
    Public Function GetFiveDataByDocNumberLike(ByVal DocNumber As String, ByVal dbStr As String, ByVal searchType As EnumZenriRenSearchType, ByVal csn As Integer) As List(Of ClassFiveData)
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByDocNumberLike(DocNumber, sqlConn, searchType, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs a substring search on a column chosen by searchType. Quotes are doubled before Trim, so
    ''' a value like O'Brien is matched as O'Brien. The LIKE wildcards % and _ in the input are not
    ''' escaped and still act as wildcards.
    ''' </summary>
    Public Function GetFiveDataByDocNumberLike(ByVal Doc_Number As String, ByVal sqlConn As SqlConnection, ByVal searchType As EnumZenriRenSearchType, ByVal csn As Integer) As List(Of ClassFiveData)
        Try
            Doc_Number = Replace(Doc_Number, "'", "''")
            Dim cmdTxt As String = "select * from FiveData " & _
                                    " where Doc_Number like '%" & Trim(Doc_Number) & "%'"
            ' The vno and goodsName Cases are empty, so both keep the Doc_Number search built
            ' above. Any type not listed does the same.
            Select Case searchType
                Case EnumZenriRenSearchType.vno
                Case EnumZenriRenSearchType.siteName
                    ' siteName searches Rcv_Site_Name.
                    cmdTxt = "select * from FiveData " & _
                             " where Rcv_Site_Name like '%" & Trim(Doc_Number) & "%'"
                Case EnumZenriRenSearchType.goodsName
                Case EnumZenriRenSearchType.driverName
                    ' driverName matches Car_Card_Number, not a driver field. It only returns
                    ' headers whose Doc_Number equals a Vehicle.VehicleNO grouped under center csn
                    ' and whose header currentState is 1. csn is used in this Case only.
                    cmdTxt = "SELECT     FiveData.*  FROM         _Grouping INNER JOIN " & _
                               " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                               " FiveData ON Vehicle.VehicleNO = FiveData.Doc_Number " & _
                               " WHERE     (FiveData.Car_Card_Number LIKE '%" & Trim(Doc_Number) & "%') AND (FiveData.currentState = 1) and _Grouping.CenterSN=" & csn
                Case EnumZenriRenSearchType.dsDocNumber
                    ' dsDocNumber searches Rcv_Name.
                    cmdTxt = "select * from FiveData " & _
                             " where Rcv_Name like '%" & Trim(Doc_Number) & "%'"
            End Select

            ' Unlike the filtered path, repeated rows are not removed here. A header that matches
            ' through several grouping rows appears once per match, and its details are loaded
            ' once per copy.
            Dim clist As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fditem As ClassFiveData In clist
                Dim fdDetails As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fditem.Doc_Number, sqlConn)
                If fdDetails IsNot Nothing Then
                    fditem.FiveDetailDataList = fdDetails
                End If
            Next
            Return clist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberLike")
        End Try
        Return Nothing
    End Function

    Public Function GetFiveDataReportListByProjName(ByVal project_name As String, ByVal dbStr As String) As List(Of ClassFiveDataSearchReport)
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataReportListByProjName(project_name, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataReportListByProjName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns one row per combination of item_num, item_desc, category_Type, detail currentState,
    ''' Rcv_Name and project_no, with Load_Amount summed over that group. Only headers whose
    ''' Rcv_Name equals a zenrirenproject project_name that exactly matches the given name are
    ''' counted.
    ''' </summary>
    Public Function GetFiveDataReportListByProjName(ByVal project_name As String, ByVal sqlConn As SqlConnection) As List(Of ClassFiveDataSearchReport)
        Try
            ' Quote doubling comes before Trim, so the value inside the SQL literal is both
            ' escaped and trimmed.
            project_name = Replace(project_name, "'", "''")
            Dim cmdTxt As String = "SELECT FiveData.Rcv_Name , zenrirenproject.project_no ,FiveDetailData.item_num, FiveDetailData.item_desc,FiveDetailData.category_Type, SUM(FiveDetailData.Load_Amount) AS loadCount  , FiveDetailData.currentState" & _
                                    " FROM FiveDetailData INNER JOIN " & _
                                    " FiveData ON FiveDetailData.Header_Id = FiveData.Header_Id INNER JOIN " & _
                                    " zenrirenproject ON FiveData.Rcv_Name = zenrirenproject.project_name" & _
                                    " where zenrirenproject.project_name='" & Trim(project_name) & "' " & _
                                    " GROUP BY FiveDetailData.item_num, FiveDetailData.item_desc ,FiveDetailData.currentState ,FiveData.Rcv_Name, zenrirenproject.project_no, FiveDetailData.category_Type " & _
                                    " order by FiveData.Rcv_Name desc "
            ' If the query fails before the reader opens, the exception reaches the Catch below
            ' and the call returns Nothing.
            Using reader As SqlDataReader = SqlGetReader(sqlConn, cmdTxt, "GetFiveDataReportListByProjName")
                Dim clist As New List(Of ClassFiveDataSearchReport)
                Dim citem As ClassFiveDataSearchReport
                While reader.Read
                    citem = New ClassFiveDataSearchReport
                    With citem
                        ' These are implicit conversions of the raw column values. A NULL in any
                        ' of these columns, including a SUM over only NULL amounts, makes the
                        ' conversion throw, and the whole call then logs the error and returns
                        ' Nothing.
                        .currentState = reader("currentState")
                        .loadCount = reader("loadCount")
                        .item_desc = Trim(reader("item_desc"))
                        .item_num = Trim(reader("item_num"))
                        .project_no = Trim(reader("project_no"))
                        .Rcv_Name = Trim(reader("Rcv_Name"))
                        .categoryType = reader("category_Type")
                    End With
                    clist.Add(citem)
                End While
                ' Returning inside Using still disposes the reader first.
                Return clist
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataReportListByProjName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload opens its own connection for one query and closes it on return or on an error.
    ''' </summary>
    Public Function GetFiveDataByDocNumberByDate(ByVal dbStr As String, ByVal startDate As DateTime, ByVal endDate As DateTime) As List(Of ClassFiveData)
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByDocNumberByDate(sqlConn, startDate, endDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The filter uses begindate and enddate, not createdate. A row qualifies only when its whole
    ''' span lies inside the range. With startDate the 1st and endDate the 10th, a row spanning the
    ''' 5th to the 12th is left out.
    ''' </summary>
    Public Function GetFiveDataByDocNumberByDate(ByVal sqlConn As SqlConnection, ByVal startDate As DateTime, ByVal endDate As DateTime) As List(Of ClassFiveData)
        Try
            Dim cmdTxt As String = "select * from FiveData " & _
                                    " where begindate>='" & ToSqlDateText(startDate) & "' and enddate<='" & ToSqlDateText(endDate) & "' "
            Dim clist As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            ' Detail lines are found by each header's Doc_Number on the same connection. Repeated
            ' headers are not removed here.
            For Each fditem As ClassFiveData In clist
                Dim fdDetails As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fditem.Doc_Number, sqlConn)
                If fdDetails IsNot Nothing Then
                    fditem.FiveDetailDataList = fdDetails
                End If
            Next

            Return clist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload opens its own connection for one lookup and closes it on return or on an
    ''' error.
    ''' </summary>
    Public Function GetFiveDataByDocNumberExact(ByVal DocNumber As String, ByVal dbStr As String) As List(Of ClassFiveData)
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByDocNumberExact(DocNumber, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberExact")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a list because Doc_Number is not assumed unique here, and every row with that number
    ''' comes back with its details. No match gives an empty list.
    ''' </summary>
    Public Function GetFiveDataByDocNumberExact(ByVal Doc_Number As String, ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
        Try
            Doc_Number = Replace(Doc_Number, "'", "''")
            Dim cmdTxt As String = "select * from FiveData " & _
                                    " where Doc_Number ='" & Trim(Doc_Number) & "'"
            Dim clist As List(Of ClassFiveData) = GetFiveDataByCmdTxt(sqlConn, cmdTxt)
            For Each fditem As ClassFiveData In clist
                Dim fdDetails As List(Of ClassFiveDetailData) = GetFiveDetailDataByDocNumber(fditem.Doc_Number, sqlConn)
                If fdDetails IsNot Nothing Then
                    fditem.FiveDetailDataList = fdDetails
                End If
            Next

            Return clist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByDocNumberExact")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload opens its own connection for one lookup and closes it on return or on an
    ''' error.
    ''' </summary>
    Public Function GetFiveDataByHeaderId(ByVal Header_Id As String, ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByHeaderId(Header_Id, workState, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByHeaderId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same state Cases as GetFiveDataByDateWorkState, with the Header_Id match in place
    ''' of the date range. Header_Id is quote-escaped but not trimmed, so surrounding spaces become
    ''' part of the match.
    ''' </summary>
    Public Function GetFiveDataByHeaderId(ByVal Header_Id As String, ByVal workState As EnumFiveDataState, ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
        Try
            Header_Id = Replace(Header_Id, "'", "''")
            Dim cmdTxt As String = "select * from FiveData " & _
                                    " where Header_Id='" & Header_Id & "'"
            Dim workStateNum As Byte = [Enum].Parse(GetType(EnumFiveDataState), workState)

            ' A state not listed in any Case returns every header with this Header_Id, with no
            ' state filter.
            Select Case workState
                Case EnumFiveDataState.None, EnumFiveDataState.Create, EnumFiveDataState.ReceiveConfirm, EnumFiveDataState.SupervisorConfirmApproved
                    cmdTxt = cmdTxt & " and currentState=" & workStateNum

                ' The join yields one header row per matching detail line, and
                ' GetFivedataListFilterd collapses the repeats by Doc_Number.
                Case EnumFiveDataState.SupervisorConfirm, EnumFiveDataState.ReceiveGoods, EnumFiveDataState.RejectSucess
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE (FiveData.Header_Id='" & Header_Id & "')" & _
                                " AND (FiveDetailData.currentState = " & workStateNum & ")"
                Case EnumFiveDataState.PartialReceive, EnumFiveDataState.WaitReceive
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE (FiveData.Header_Id='" & Header_Id & "')" & _
                                " AND (FiveDetailData.currentState<>" & EnumFiveDataState.ReceiveGoods & " and " & _
                                "FiveDetailData.currentState<>" & EnumFiveDataState.SupervisorConfirm & ")"
                Case EnumFiveDataState.NotAllReceived
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE (FiveData.Header_Id='" & Header_Id & "')" & _
                                " AND (FiveDetailData.currentState<>" & EnumFiveDataState.ReceiveGoods & " and " & _
                                "FiveDetailData.currentState<>" & EnumFiveDataState.SupervisorConfirm & " and " & _
                                "FiveDetailData.currentState<>" & EnumFiveDataState.RejectSucess & ")"
            End Select
            Return GetFivedataListFilterd(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByHeaderId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This overload opens its own connection for one lookup and closes it on return or on an
    ''' error.
    ''' </summary>
    Public Function GetFiveDataByVnoWorkState(ByVal vno As String, ByVal workState As EnumFiveDataState, ByVal dbStr As String) As List(Of ClassFiveData)
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetFiveDataByVnoWorkState(vno, workState, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByVnoWorkState")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches headers by exact Car_Card_Number, with the same state Cases as the other WorkState
    ''' queries. Any state not listed in a Case applies no state filter.
    ''' </summary>
    Public Function GetFiveDataByVnoWorkState(ByVal vno As String, ByVal workState As EnumFiveDataState, ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
        Try
            vno = Replace(vno, "'", "''")
            Dim cmdTxt As String = "select * from FiveData " & _
                                    " where Car_Card_Number='" & vno & "'"
            Dim workStateNum As Byte = [Enum].Parse(GetType(EnumFiveDataState), workState)

            Select Case workState
                Case EnumFiveDataState.None, EnumFiveDataState.Create, EnumFiveDataState.ReceiveConfirm, EnumFiveDataState.SupervisorConfirmApproved
                    cmdTxt = cmdTxt & " and currentState=" & workStateNum

                Case EnumFiveDataState.SupervisorConfirm, EnumFiveDataState.ReceiveGoods, EnumFiveDataState.RejectSucess
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE (FiveData.Car_Card_Number='" & vno & "')" & _
                                " AND (FiveDetailData.currentState = " & workStateNum & ")"
                Case EnumFiveDataState.PartialReceive, EnumFiveDataState.WaitReceive
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE (FiveData.Car_Card_Number='" & vno & "')" & _
                                " AND (FiveDetailData.currentState<>" & EnumFiveDataState.ReceiveGoods & " and " & _
                                "FiveDetailData.currentState<>" & EnumFiveDataState.SupervisorConfirm & ")"
                ' Here NotAllReceived excludes nine detail states, while the Header_Id and date
                ' versions exclude only three. So the same state can return fewer headers when
                ' queried by vehicle number.
                Case EnumFiveDataState.NotAllReceived
                    cmdTxt = "SELECT FiveData.*  FROM  FiveData " & _
                                " INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id " & _
                                " WHERE (FiveData.Car_Card_Number='" & vno & "')" & _
                                " AND (FiveDetailData.currentState<>" & EnumFiveDataState.ReceiveGoods & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.SupervisorConfirm & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.SotoWarehouse & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.SotoWarehouseComplete & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.IncompleteDelivery & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.completeDelivery & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.GodownLevelOneApprove & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.GodownLevelTwoApprove & " and " & _
                                                                "FiveDetailData.currentState<>" & EnumFiveDataState.RejectSucess & ")"
            End Select
            ' Repeated headers from the join are removed by Doc_Number before their detail lines
            ' are loaded.
            Return GetFivedataListFilterd(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByVnoWorkState")
        End Try
        Return Nothing
    End Function

End Class
End Namespace
