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
                Dim SqlStr As String = "UPDATE FiveDetailData " & _
                        " SET Line_Number ='" & Trim(.Line_Number) & "', " & _
                        " category_Type= " & .category_Type & " , " & _
                        "item_desc ='" & Trim(.item_desc) & "', " & _
                        "Unit_Of_Measure ='" & Trim(.Unit_Of_Measure) & "'," & _
                        "Require_Quantity =" & .Require_Quantity.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & _
                        "Load_Amount =" & .Load_Amount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & _
                        "Receive_Amount =" & .Receive_Amount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & _
                        "Cancel_Quantity =" & .Cancel_Quantity.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " & _
                        "Batch_Number ='" & Trim(.Batch_Number) & "', " & _
                        "Serial_Number ='" & Trim(.Serial_Number) & "', " & _
                        "blade_model ='" & Trim(.blade_model) & "', " & _
                        "machine_model ='" & Trim(.machine_model) & "', " & _
                        "createDate ='" & ToSqlDateText(Now) & "'," & _
                        "remarks='" & .LINE_REMARK & "' ," & _
                        "CATEGORY_CODE= '" & .category_code & "' , " & _
                        "CATEGORY_DESCRIPTION='" & .category_description & "', " & _
                        "CATEGORY_ID=" & .category_id.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                        "unLoadDate='" & ToSqlDateText(.unLoadDate) & "', " & _
                        "unLoadImei='" & Trim(.unLoadImei) & "', " & _
                        "signDate='" & ToSqlDateText(.signDate) & "', " & _
                        "signImei='" & Trim(.signImei) & "', " & _
                        "unLoadMan='" & Trim(.unLoadMan) & "', " & _
                        "signMan='" & Trim(.signMan) & "', " & _
                        "currentState=" & .currentState & ", " & _
                        "Validate_Result='" & Trim(.Validate_Result) & "', " & _
                        "Rcv_Inv_Loc_Name='" & Trim(.Rcv_Inv_Loc_Name) & "', " & _
                        "Rcv_Sec_Inv='" & .Rcv_Sec_Inv & "', " & _
                        "Line_Status_Code='" & Trim(.Line_Status_Code) & "', " & _
                        "ITEM_INV_CATEGORY='" & Trim(.ITEM_INV_CATEGORY) & "', " & _
                        "ITEM_INV_CATE_DESC='" & .ITEM_INV_CATE_DESC & "', " & _
                        "LINE_REMARK='" & Trim(.LINE_REMARK) & "', " & _
                        "VOLUME='" & Trim(.VOLUME) & "', " & _
                        "WEIGHT='" & .WEIGHT & "'," & _
                        "rcv_loc='" & .rcv_loc & "'," & _
                        "send_loc='" & .send_loc & "'," & _
                        "ITEM_NUMBER='" & .ITEM_NUMBER & "'," & _
                        "ITEM_DESCRIPTION='" & .ITEM_DESCRIPTION & "' " & _
                        "where  Header_Id='" & .Header_Id & "' and line_id='" & .Line_Id & "' and item_num ='" & Trim(.item_num) & "'"
                Return SqlExecuteNonQuery(sqlConn, SqlStr)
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
                Dim SqlStr As String = "INSERT INTO FiveDetailData (Line_Id, Header_Id, Line_Number, item_num, category_Type, item_desc, Unit_Of_Measure, Require_Quantity, Load_Amount, " & _
                    " Receive_Amount, Cancel_Quantity, Batch_Number, Serial_Number, blade_model, machine_model, remarks,CATEGORY_CODE " & _
                    ", CATEGORY_ID, CATEGORY_DESCRIPTION, unLoadDate, unLoadImei, signDate, signImei, unLoadMan, signMan, currentState, " & _
                    " Validate_Result, Rcv_Inv_Loc_Name, Rcv_Sec_Inv, Line_Status_Code, ITEM_INV_CATEGORY, " & _
                    "ITEM_INV_CATE_DESC, LINE_REMARK, VOLUME, WEIGHT,rcv_loc,send_loc,ITEM_NUMBER,ITEM_DESCRIPTION" & _
                    ")VALUES (" & .Line_Id & ",'" & .Header_Id & "','" & Trim(.Line_Number) & "','" & Trim(.item_num) & "'," & .category_Type & " ,'" & Trim(.item_desc) & "'," & _
                    "'" & Trim(.Unit_Of_Measure) & "'," & .Require_Quantity.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & .Load_Amount.ToString(System.Globalization.CultureInfo.InvariantCulture) & "','" & .Receive_Amount.ToString(System.Globalization.CultureInfo.InvariantCulture) & "','" & .Cancel_Quantity.ToString(System.Globalization.CultureInfo.InvariantCulture) & "','" & Trim(.Batch_Number) & "'," & _
                    "'" & Trim(.Serial_Number) & "','" & Trim(.blade_model) & "','" & Trim(.machine_model) & "','" & Trim(.LINE_REMARK) & "'," & _
                    " '" & Trim(.category_code) & "' , " & .category_id.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", '" & Trim(.category_description) & "'," & _
                    "'" & ToSqlDateText(.unLoadDate) & "','" & Trim(.unLoadImei) & "','" & ToSqlDateText(.signDate) & "','" & Trim(.signImei) & "','" & Trim(.unLoadMan) & "'," & _
                    "'" & Trim(.signMan) & "'," & .currentState & "," & .Validate_Result & ",'" & .Rcv_Inv_Loc_Name & "','" & .Rcv_Sec_Inv & "'," & _
                    "'" & Trim(.Line_Status_Code) & "','" & Trim(.ITEM_INV_CATEGORY) & "','" & Trim(.ITEM_INV_CATE_DESC) & "'," & _
                    "'" & Trim(.LINE_REMARK) & "','" & Trim(.VOLUME) & "','" & Trim(.WEIGHT) & "','" & Trim(.rcv_loc) & "','" & Trim(.send_loc) & "','" & Trim(.ITEM_NUMBER) & "','" & Trim(.ITEM_DESCRIPTION) & "')"
                Return SqlExecuteNonQuery(sqlConn, SqlStr)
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
            For Each fdd As ClassFiveDetailData In fddList
                With fdd
                    Dim curInt As Integer = InsertFiveDetailData(fdd, sqlConn)
                    If curInt = -1 Then
                        Return -1
                    Else

                        result = result + curInt

                    End If
                End With
            Next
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
        Try
            Dim FDD As New ClassFiveDetailData

            With FDD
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
                .sn = r("sn")
                .Unit_Of_Measure = isStrDbNullReturnEmpty(r, "Unit_Of_Measure")
                .createDate = r("CreateDate")
                .LINE_REMARK = isStrDbNullReturnEmpty(r, "remarks")
                .category_code = isStrDbNullReturnEmpty(r, "CATEGORY_CODE")
                .category_description = isStrDbNullReturnEmpty(r, "CATEGORY_DESCRIPTION")
                .category_id = r("CATEGORY_ID")
                Try
                    .unLoadDate = r("unLoadDate")
                    .unLoadImei = r("unLoadImei")
                    .unLoadMan = r("unLoadMan")
                    .signDate = r("signDate")
                    .signImei = r("signImei")
                    .signMan = r("signMan")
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
