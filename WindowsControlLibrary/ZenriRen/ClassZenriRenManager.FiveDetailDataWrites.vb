Imports System.Data.SqlClient

Namespace ZenriRen
Partial Public Class ClassZenriRenManager

#Region "5 Detail"
    ''' <summary>
    ''' 更新五大件防伪数据
    ''' </summary>
    ''' <param name="fdd">五大件防伪数据</param>
    ''' <param name="sqlConn">数据库连接</param>
    ''' <returns></returns>
    Public Function UpdateFiveDetailData(ByVal fdd As ClassFiveDetailData, ByVal sqlConn As SqlConnection) As Integer
        Try
            With fdd
                ' Header_Id, line_id and item_num appear only in the WHERE clause, so they pick
                ' the row and are never changed here. sn is not touched at all.
                Dim SqlStr As String = "UPDATE FiveDetailData " & _
                        " SET Line_Number =@Line_Number, " & _
                        " category_Type= @category_Type , " & _
                        "item_desc =@item_desc, " & _
                        "Unit_Of_Measure =@Unit_Of_Measure," & _
                        "Require_Quantity =@Require_Quantity, " & _
                        "Load_Amount =@Load_Amount, " & _
                        "Receive_Amount =@Receive_Amount, " & _
                        "Cancel_Quantity =@Cancel_Quantity, " & _
                        "Batch_Number =@Batch_Number, " & _
                        "Serial_Number =@Serial_Number, " & _
                        "blade_model =@blade_model, " & _
                        "machine_model =@machine_model, " & _
                        "createDate =@createDate," & _
                        "remarks=@remarks ," & _
                        "CATEGORY_CODE= @CATEGORY_CODE , " & _
                        "CATEGORY_DESCRIPTION=@CATEGORY_DESCRIPTION, " & _
                        "CATEGORY_ID=@CATEGORY_ID," & _
                        "unLoadDate=@unLoadDate, " & _
                        "unLoadImei=@unLoadImei, " & _
                        "signDate=@signDate, " & _
                        "signImei=@signImei, " & _
                        "unLoadMan=@unLoadMan, " & _
                        "signMan=@signMan, " & _
                        "currentState=@currentState, " & _
                        "Validate_Result=@Validate_Result, " & _
                        "Rcv_Inv_Loc_Name=@Rcv_Inv_Loc_Name, " & _
                        "Rcv_Sec_Inv=@Rcv_Sec_Inv, " & _
                        "Line_Status_Code=@Line_Status_Code, " & _
                        "ITEM_INV_CATEGORY=@ITEM_INV_CATEGORY, " & _
                        "ITEM_INV_CATE_DESC=@ITEM_INV_CATE_DESC, " & _
                        "LINE_REMARK=@LINE_REMARK, " & _
                        "VOLUME=@VOLUME, " & _
                        "WEIGHT=@WEIGHT," & _
                        "rcv_loc=@rcv_loc," & _
                        "send_loc=@send_loc," & _
                        "ITEM_NUMBER=@ITEM_NUMBER," & _
                        "ITEM_DESCRIPTION=@ITEM_DESCRIPTION " & _
                        "where  Header_Id=@Header_Id and line_id=@Line_Id and item_num =@item_num"
                ' Parameters are matched by name, so the AddWithValue order below need not follow
                ' the SQL text. A name in the text with no matching parameter makes the command
                ' fail, and the Catch turns that into -1.
                Using cmd As New SqlCommand(SqlStr, sqlConn)
                    ' Trim and the two-argument If both turn a Nothing property into an empty
                    ' string, so no parameter is left without a value. Trim also removes
                    ' surrounding spaces, while the If form keeps them.
                    cmd.Parameters.AddWithValue("@Line_Number", Trim(.Line_Number))
                    cmd.Parameters.AddWithValue("@category_Type", .category_Type)
                    cmd.Parameters.AddWithValue("@item_desc", Trim(.item_desc))
                    cmd.Parameters.AddWithValue("@Unit_Of_Measure", Trim(.Unit_Of_Measure))
                    cmd.Parameters.AddWithValue("@Require_Quantity", .Require_Quantity)
                    cmd.Parameters.AddWithValue("@Load_Amount", .Load_Amount)
                    cmd.Parameters.AddWithValue("@Receive_Amount", .Receive_Amount)
                    cmd.Parameters.AddWithValue("@Cancel_Quantity", .Cancel_Quantity)
                    cmd.Parameters.AddWithValue("@Batch_Number", Trim(.Batch_Number))
                    cmd.Parameters.AddWithValue("@Serial_Number", Trim(.Serial_Number))
                    cmd.Parameters.AddWithValue("@blade_model", Trim(.blade_model))
                    cmd.Parameters.AddWithValue("@machine_model", Trim(.machine_model))
                    ' createDate is not read from fdd. Every update stamps it with the current
                    ' time, formatted by the same ToSqlDateText used for the query date bounds.
                    cmd.Parameters.AddWithValue("@createDate", ToSqlDateText(Now))
                    ' The remarks column is filled from LINE_REMARK, not from a remarks property.
                    ' After an update both columns hold the same text, except that LINE_REMARK is
                    ' trimmed and remarks is not.
                    cmd.Parameters.AddWithValue("@remarks", If(.LINE_REMARK, ""))
                    cmd.Parameters.AddWithValue("@CATEGORY_CODE", If(.category_code, ""))
                    cmd.Parameters.AddWithValue("@CATEGORY_DESCRIPTION", If(.category_description, ""))
                    cmd.Parameters.AddWithValue("@CATEGORY_ID", .category_id)
                    cmd.Parameters.AddWithValue("@unLoadDate", ToSqlDateText(.unLoadDate))
                    cmd.Parameters.AddWithValue("@unLoadImei", Trim(.unLoadImei))
                    cmd.Parameters.AddWithValue("@signDate", ToSqlDateText(.signDate))
                    cmd.Parameters.AddWithValue("@signImei", Trim(.signImei))
                    cmd.Parameters.AddWithValue("@unLoadMan", Trim(.unLoadMan))
                    cmd.Parameters.AddWithValue("@signMan", Trim(.signMan))
                    ' CInt sends the enum's numeric value, the same number the detail queries
                    ' compare currentState against.
                    cmd.Parameters.AddWithValue("@currentState", CInt(.currentState))
                    cmd.Parameters.AddWithValue("@Validate_Result", CInt(.Validate_Result))
                    cmd.Parameters.AddWithValue("@Rcv_Inv_Loc_Name", Trim(.Rcv_Inv_Loc_Name))
                    cmd.Parameters.AddWithValue("@Rcv_Sec_Inv", If(.Rcv_Sec_Inv, ""))
                    cmd.Parameters.AddWithValue("@Line_Status_Code", Trim(.Line_Status_Code))
                    cmd.Parameters.AddWithValue("@ITEM_INV_CATEGORY", Trim(.ITEM_INV_CATEGORY))
                    cmd.Parameters.AddWithValue("@ITEM_INV_CATE_DESC", If(.ITEM_INV_CATE_DESC, ""))
                    cmd.Parameters.AddWithValue("@LINE_REMARK", Trim(.LINE_REMARK))
                    cmd.Parameters.AddWithValue("@VOLUME", Trim(.VOLUME))
                    cmd.Parameters.AddWithValue("@WEIGHT", If(.WEIGHT, ""))
                    cmd.Parameters.AddWithValue("@rcv_loc", If(.rcv_loc, ""))
                    cmd.Parameters.AddWithValue("@send_loc", If(.send_loc, ""))
                    cmd.Parameters.AddWithValue("@ITEM_NUMBER", If(.ITEM_NUMBER, ""))
                    cmd.Parameters.AddWithValue("@ITEM_DESCRIPTION", If(.ITEM_DESCRIPTION, ""))
                    ' Header_Id, Line_Id and item_num form the WHERE key. If no row has all three,
                    ' the UPDATE changes nothing and raises no error.
                    cmd.Parameters.AddWithValue("@Header_Id", If(.Header_Id, ""))
                    cmd.Parameters.AddWithValue("@Line_Id", .Line_Id)
                    cmd.Parameters.AddWithValue("@item_num", Trim(.item_num))
                    ' The helper's result is returned unchanged. In this method -1 comes only from
                    ' the Catch.
                    Return SqlExecuteCommand(cmd)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDetailData")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' 更新五大件防伪数据
    ''' </summary>
    ''' <param name="fdd">五大件防伪数据</param>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <returns></returns>
    Public Function UpdateFiveDetailData(ByVal fdd As ClassFiveDetailData, ByVal dbStr As String) As Integer
        ' Opens a connection for this one update and disposes it when the call returns. The inner
        ' overload logs its own errors, so this Catch handles connection failures.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateFiveDetailData(fdd, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateFiveDetailData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 插入五大件防伪数据
    ''' </summary>
    ''' <param name="fdd">五大件防伪数据</param>
    ''' <param name="sqlConn">数据库连接</param>
    ''' <returns></returns>
    Public Function InsertFiveDetailData(ByVal fdd As ClassFiveDetailData, ByVal sqlConn As SqlConnection) As Integer
        Try
            With fdd
                ' sn and createDate are not in the column list, so their stored values come from
                ' the table rather than from fdd.
                Dim SqlStr As String = "INSERT INTO FiveDetailData (Line_Id, Header_Id, Line_Number, item_num, category_Type, item_desc, Unit_Of_Measure, Require_Quantity, Load_Amount, " & _
                    " Receive_Amount, Cancel_Quantity, Batch_Number, Serial_Number, blade_model, machine_model, remarks,CATEGORY_CODE " & _
                    ", CATEGORY_ID, CATEGORY_DESCRIPTION, unLoadDate, unLoadImei, signDate, signImei, unLoadMan, signMan, currentState, " & _
                    " Validate_Result, Rcv_Inv_Loc_Name, Rcv_Sec_Inv, Line_Status_Code, ITEM_INV_CATEGORY, " & _
                    "ITEM_INV_CATE_DESC, LINE_REMARK, VOLUME, WEIGHT,rcv_loc,send_loc,ITEM_NUMBER,ITEM_DESCRIPTION" & _
                    ")VALUES (@Line_Id, @Header_Id, @Line_Number, @item_num, @category_Type, @item_desc, @Unit_Of_Measure, @Require_Quantity, @Load_Amount, " & _
                    " @Receive_Amount, @Cancel_Quantity, @Batch_Number, @Serial_Number, @blade_model, @machine_model, @remarks, @CATEGORY_CODE " & _
                    ", @CATEGORY_ID, @CATEGORY_DESCRIPTION, @unLoadDate, @unLoadImei, @signDate, @signImei, @unLoadMan, @signMan, @currentState, " & _
                    " @Validate_Result, @Rcv_Inv_Loc_Name, @Rcv_Sec_Inv, @Line_Status_Code, @ITEM_INV_CATEGORY, " & _
                    "@ITEM_INV_CATE_DESC, @LINE_REMARK, @VOLUME, @WEIGHT, @rcv_loc, @send_loc, @ITEM_NUMBER, @ITEM_DESCRIPTION)"
                Using cmd As New SqlCommand(SqlStr, sqlConn)
                    cmd.Parameters.AddWithValue("@Line_Id", .Line_Id)
                    cmd.Parameters.AddWithValue("@Header_Id", If(.Header_Id, ""))
                    cmd.Parameters.AddWithValue("@Line_Number", Trim(.Line_Number))
                    cmd.Parameters.AddWithValue("@item_num", Trim(.item_num))
                    cmd.Parameters.AddWithValue("@category_Type", .category_Type)
                    cmd.Parameters.AddWithValue("@item_desc", Trim(.item_desc))
                    cmd.Parameters.AddWithValue("@Unit_Of_Measure", Trim(.Unit_Of_Measure))
                    cmd.Parameters.AddWithValue("@Require_Quantity", .Require_Quantity)
                    cmd.Parameters.AddWithValue("@Load_Amount", .Load_Amount)
                    cmd.Parameters.AddWithValue("@Receive_Amount", .Receive_Amount)
                    cmd.Parameters.AddWithValue("@Cancel_Quantity", .Cancel_Quantity)
                    cmd.Parameters.AddWithValue("@Batch_Number", Trim(.Batch_Number))
                    cmd.Parameters.AddWithValue("@Serial_Number", Trim(.Serial_Number))
                    cmd.Parameters.AddWithValue("@blade_model", Trim(.blade_model))
                    cmd.Parameters.AddWithValue("@machine_model", Trim(.machine_model))
                    ' Here remarks gets the trimmed LINE_REMARK, while the update sends it
                    ' untrimmed. When the text has surrounding spaces, the two paths store
                    ' different remarks.
                    cmd.Parameters.AddWithValue("@remarks", Trim(.LINE_REMARK))
                    cmd.Parameters.AddWithValue("@CATEGORY_CODE", Trim(.category_code))
                    cmd.Parameters.AddWithValue("@CATEGORY_ID", .category_id)
                    cmd.Parameters.AddWithValue("@CATEGORY_DESCRIPTION", Trim(.category_description))
                    cmd.Parameters.AddWithValue("@unLoadDate", ToSqlDateText(.unLoadDate))
                    cmd.Parameters.AddWithValue("@unLoadImei", Trim(.unLoadImei))
                    cmd.Parameters.AddWithValue("@signDate", ToSqlDateText(.signDate))
                    cmd.Parameters.AddWithValue("@signImei", Trim(.signImei))
                    cmd.Parameters.AddWithValue("@unLoadMan", Trim(.unLoadMan))
                    cmd.Parameters.AddWithValue("@signMan", Trim(.signMan))
                    cmd.Parameters.AddWithValue("@currentState", CInt(.currentState))
                    cmd.Parameters.AddWithValue("@Validate_Result", CInt(.Validate_Result))
                    ' Rcv_Inv_Loc_Name keeps its spaces on insert but is trimmed on update.
                    ' CATEGORY_CODE, CATEGORY_DESCRIPTION, ITEM_INV_CATE_DESC, WEIGHT, rcv_loc,
                    ' send_loc, ITEM_NUMBER and ITEM_DESCRIPTION go the other way: they are
                    ' trimmed here but only Nothing-checked on update.
                    cmd.Parameters.AddWithValue("@Rcv_Inv_Loc_Name", If(.Rcv_Inv_Loc_Name, ""))
                    cmd.Parameters.AddWithValue("@Rcv_Sec_Inv", If(.Rcv_Sec_Inv, ""))
                    cmd.Parameters.AddWithValue("@Line_Status_Code", Trim(.Line_Status_Code))
                    cmd.Parameters.AddWithValue("@ITEM_INV_CATEGORY", Trim(.ITEM_INV_CATEGORY))
                    cmd.Parameters.AddWithValue("@ITEM_INV_CATE_DESC", Trim(.ITEM_INV_CATE_DESC))
                    cmd.Parameters.AddWithValue("@LINE_REMARK", Trim(.LINE_REMARK))
                    cmd.Parameters.AddWithValue("@VOLUME", Trim(.VOLUME))
                    cmd.Parameters.AddWithValue("@WEIGHT", Trim(.WEIGHT))
                    cmd.Parameters.AddWithValue("@rcv_loc", Trim(.rcv_loc))
                    cmd.Parameters.AddWithValue("@send_loc", Trim(.send_loc))
                    cmd.Parameters.AddWithValue("@ITEM_NUMBER", Trim(.ITEM_NUMBER))
                    cmd.Parameters.AddWithValue("@ITEM_DESCRIPTION", Trim(.ITEM_DESCRIPTION))
                    Return SqlExecuteCommand(cmd)
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveDetailData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 插入五大件防伪数据
    ''' </summary>
    ''' <param name="fdd">五大件防伪数据</param>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <returns></returns>
    Public Function InsertFiveDetailData(ByVal fdd As ClassFiveDetailData, ByVal dbStr As String) As Integer
        ' Opens a connection for this one insert and disposes it when the call returns.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertFiveDetailData(fdd, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveDetailData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 插入五大件防伪数据列表
    ''' </summary>
    ''' <param name="fddList">五大件防伪数据列表</param>
    ''' <param name="sqlConn">数据库连接</param>
    ''' <returns></returns>
    Public Function InsertFiveDetailData(ByVal fddList As List(Of ClassFiveDetailData), ByVal sqlConn As SqlConnection) As Integer
        Try
            Dim result As Integer = 0
            ' A Nothing list throws when For Each starts, and the Catch returns -1. An empty list
            ' skips the loop and returns 0.
            For Each fdd As ClassFiveDetailData In fddList
                With fdd
                    ' fdd is a single record, so this binds to the single-record insert above, not
                    ' to this list overload.
                    Dim curInt As Integer = InsertFiveDetailData(fdd, sqlConn)
                    ' The loop stops at the first -1, and nothing here rolls back earlier rows.
                    ' For example, with three records where the second fails, the first row stays,
                    ' the third is never tried, and the caller gets -1. The update list overload
                    ' instead skips failures and keeps going.
                    If curInt = -1 Then
                        Return -1
                    Else

                        result = result + curInt

                    End If
                End With
            Next
            ' The sum of each insert's result, so with one affected row per record it equals the
            ' list length.
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveDetailData")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 插入五大件防伪数据列表
    ''' </summary>
    ''' <param name="fddList">五大件防伪数据列表</param>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <returns></returns>
    Public Function InsertFiveDetailData(ByVal fddList As List(Of ClassFiveDetailData), ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' All inserts in the list share this one connection, which is disposed when the
                ' loop ends or fails.
                Return InsertFiveDetailData(fddList, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertFiveDetailData")
        End Try
        Return -1
    End Function

 
    ''' <summary>
    ''' 通过Reader获得防伪信息
    ''' </summary>
    ''' <param name="r">Reader</param>
    ''' <returns></returns>
    Public Function GetFiveDetailDataFromReader(ByVal r As SqlDataReader) As ClassFiveDetailData
        ' Mapping runs in two stages. If any column in the first group cannot be read or assigned,
        ' the outer Catch logs it and Nothing is returned, and GetFiveDetailDataCommon skips that
        ' row. If a column in the inner group fails, the record is still returned with the columns
        ' read up to that point and the rest left as the constructor set them.
        Try
            Dim FDD As New ClassFiveDetailData

            With FDD
                ' String columns in this first group go through isStrDbNullReturnEmpty. The
                ' others, such as Cancel_Quantity, Header_Id, Line_Id and sn, are assigned
                ' straight from r.
                .Batch_Number = isStrDbNullReturnEmpty(r, "Batch_Number")
                .blade_model = isStrDbNullReturnEmpty(r, "blade_model")
                .Cancel_Quantity = r("Cancel_Quantity")
                .Header_Id = r("Header_Id")
                .item_desc = isStrDbNullReturnEmpty(r, "item_desc")
                .item_num = isStrDbNullReturnEmpty(r, "item_num")
                .category_Type = r("category_Type")
                .Line_Id = r("Line_Id")
                .Line_Number = isStrDbNullReturnEmpty(r, "Line_Number")
                .Load_Amount = r("Load_Amount")
                .machine_model = isStrDbNullReturnEmpty(r, "machine_model")
                .Receive_Amount = r("Receive_Amount")
                .Require_Quantity = r("Require_Quantity")
                .Serial_Number = isStrDbNullReturnEmpty(r, "Serial_Number")
                ' This sn is the value DeleteFiveDetailDataSingle later places into its WHERE
                ' clause.
                .sn = r("sn")
                .Unit_Of_Measure = isStrDbNullReturnEmpty(r, "Unit_Of_Measure")
                .createDate = r("CreateDate")
                ' LINE_REMARK is first filled from the remarks column and is overwritten below
                ' from the LINE_REMARK column if the inner block reaches that line. If the inner
                ' block fails earlier, the remarks value stays.
                .LINE_REMARK = isStrDbNullReturnEmpty(r, "remarks")
                .category_code = isStrDbNullReturnEmpty(r, "CATEGORY_CODE")
                .category_description = isStrDbNullReturnEmpty(r, "CATEGORY_DESCRIPTION")
                .category_id = r("CATEGORY_ID")
                Try
                    ' Every column in this block is assigned straight from r, without the helper
                    ' used above. Order matters: the first failure skips all the assignments after
                    ' it.
                    .unLoadDate = r("unLoadDate")
                    .unLoadImei = r("unLoadImei")
                    .unLoadMan = r("unLoadMan")
                    .signDate = r("signDate")
                    .signImei = r("signImei")
                    .signMan = r("signMan")
                    ' currentState and Validate_Result come back as the stored numbers, matching
                    ' the CInt values the update and insert send.
                    .currentState = r("currentState")
                    .Validate_Result = r("Validate_Result")
                    .Rcv_Inv_Loc_Name = r("Rcv_Inv_Loc_Name")
                    .Rcv_Sec_Inv = r("Rcv_Sec_Inv")
                    .ITEM_INV_CATEGORY = r("ITEM_INV_CATEGORY")
                    .ITEM_INV_CATE_DESC = r("ITEM_INV_CATE_DESC")
                    .LINE_REMARK = r("LINE_REMARK")
                    .VOLUME = r("VOLUME")
                    .WEIGHT = r("WEIGHT")

                    .rcv_loc = r("rcv_loc")
                    .send_loc = r("send_loc")
                    .ITEM_NUMBER = r("ITEM_NUMBER")
                    .ITEM_DESCRIPTION = r("ITEM_DESCRIPTION")
                Catch ex As Exception
                    ' The error is only logged, and execution continues to Return FDD with a
                    ' partly filled record.
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataFromReader1")
                End Try
            End With

            Return FDD

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDetailDataFromReader")
        End Try
        Return Nothing
    End Function

#End Region

End Class
End Namespace
