' Turns DataGridView rows into daily or online report objects, and loads FiveData shipment headers
' from SQL Server by several filters. Each query comes as a pair of overloads: one takes an
' already open SqlConnection and builds the SQL text, and the other takes a connection string,
' opens its own connection inside a Using block and calls the first. The SQL text is then handed
' to GetFiveDataByCmdTxt or GetFivedataListFilterd to be run. Every method catches all exceptions,
' writes them to My.Application.Log at Critical level and returns Nothing, so callers must check
' for Nothing.
Imports System.Web.UI.WebControls
Imports WindowsControlLibrary.Gps.GpsGlobal
Imports System.Data.SqlClient
Imports ClosedXML.Excel
Imports ClosedXML
Imports WindowsControlLibrary.ZenriRen._4SShopVisit.ClassShopVisit
Imports System.Net.Mail
Imports WindowsControlLibrary.ZenriRen.ClassZenrirenEmailManager
Imports WindowsControlLibrary.ZenriRen.JsCallCsharp

Namespace ZenriRen
    Partial Public Class ClassZenriRenManager



        ''' <summary>
        ''' Fills a daily report by reading each grid cell by column name, so the row's grid must
        ''' have every column listed here. A missing column or a failed conversion jumps to the
        ''' Catch, and the half-filled object is thrown away. Under VB conversion rules, a cell
        ''' whose Value is Nothing becomes 0 or Nothing, a DBNull cell throws, and a numeric text
        ''' such as "12" is parsed by CInt.
        ''' </summary>
        Public Function ConvertDGRow2DailyReportClasss(r As DataGridViewRow) As ClassZenriRenDailyReport
            Try
                Dim dailyReport As New ClassZenriRenDailyReport
                With dailyReport
                    .bladeArrBefCurMth = CInt(r.Cells("bladeArrBefCurMth").Value)
                    .bladeArrCurMth = CInt(r.Cells("bladeArrCurMth").Value)
                    .bladeBefCurMth = CInt(r.Cells("bladeBefCurMth").Value)
                    .bladeInCurMth = CInt(r.Cells("bladeInCurMth").Value)
                    .bladePlanInCurMth = CInt(r.Cells("bladePlanInCurMth").Value)
                    .currentYearPlanQty = CInt(r.Cells("currentYearPlanQty").Value)
                    .lastYearArriveQty = CInt(r.Cells("lastYearArriveQty").Value)
                    .machine_model = CStr(r.Cells("machine_model").Value)
                    .blade_model = CStr(r.Cells("blade_model").Value)
                    .memo = CStr(r.Cells("memo").Value)
                    .motorArrBefCurMth = CInt(r.Cells("motorArrBefCurMth").Value)
                    .motorArrCurMth = CInt(r.Cells("motorArrCurMth").Value)
                    .motorBefCurMth = CInt(r.Cells("motorBefCurMth").Value)
                    .motorInCurMth = CInt(r.Cells("motorInCurMth").Value)
                    .motorPlanInCurMth = CInt(r.Cells("motorPlanInCurMth").Value)
                    .numOfTansWarehouse = CInt(r.Cells("numOfTansWarehouse").Value)
                    .project_no = CStr(r.Cells("project_no").Value)
                    .quantity = CInt(r.Cells("quantity").Value)
                    .Rcv_Name = CStr(r.Cells("Rcv_Name").Value)
                    .rotorArrBefCurMth = CInt(r.Cells("rotorArrBefCurMth").Value)
                    .rotorArrCurMth = CInt(r.Cells("rotorArrCurMth").Value)
                    .rotorBefCurMth = CInt(r.Cells("rotorBefCurMth").Value)
                    .rotorInCurMth = CInt(r.Cells("rotorInCurMth").Value)
                    .rotorPlanInCurMth = CInt(r.Cells("rotorPlanInCurMth").Value)
                    .rowIndex = CInt(r.Cells("rowIndex").Value)
                    .turbinArrBefCurMth = CInt(r.Cells("turbinArrBefCurMth").Value)
                    .turbinArrCurMth = CInt(r.Cells("turbinArrCurMth").Value)
                    .turbinBefCurMth = CInt(r.Cells("turbinBefCurMth").Value)
                    .turbinInCurMth = CInt(r.Cells("turbinInCurMth").Value)
                    .turbinPlanInCurMth = CInt(r.Cells("turbinPlanInCurMth").Value)

                    ' These arrival-plan and contract fields are read like the others, so a grid
                    ' without these columns makes the whole conversion fail.
                    .turbinArrPlan = CInt(r.Cells("turbinArrPlan").Value)
                    .rotorArrPlan = CInt(r.Cells("rotorArrPlan").Value)
                    .motorArrPlan = CInt(r.Cells("motorArrPlan").Value)
                    .bladeArrPlan = CInt(r.Cells("bladeArrPlan").Value)
                    .contractSn = CInt(r.Cells("contractSn").Value)
                    ' createDate must hold something CDate accepts, while monthReportDate is
                    ' copied as plain text without being parsed.
                    .createDate = CDate(r.Cells("createDate").Value)
                    .monthReportDate = CStr(r.Cells("monthReportDate").Value)

                End With

                Return dailyReport
            Catch ex As Exception
                ' The tag is the method name, which lets log entries be traced back to the
                ' daily-report conversion.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertDGRow2DailyReportClasss")
            End Try
            ' Reached only when the conversion threw, so Nothing means the row could not be
            ' converted.
            Return Nothing
        End Function
        ''' <summary>
        ''' Builds an online report from a grid row in the same way as the daily conversion: one
        ''' cell per property, read by column name. The whole row fails if a single cell is missing
        ''' or cannot be converted.
        ''' </summary>
        Public Function ConvertDGRow2OnlineReportClass(r As DataGridViewRow) As ClassZenriRenOnlineReport
            Try
                Dim onlineReport As New ClassZenriRenOnlineReport

                With onlineReport
                    .rowIndex = CInt(r.Cells("rowIndex").Value)
                    .Rcv_Name = CStr(r.Cells("Rcv_Name").Value)
                    .blade_model = CStr(r.Cells("blade_model").Value)
                    .machine_model = CStr(r.Cells("machine_model").Value)
                    .Batch_Number = CStr(r.Cells("Batch_Number").Value)
                    .Serial_Number = CStr(r.Cells("Serial_Number").Value)
                    .item_desc = CStr(r.Cells("item_desc").Value)
                    .Load_Amount = CInt(r.Cells("Load_Amount").Value)

                    .Carrier_Name = CStr(r.Cells("Carrier_Name").Value)
                    .Car_Card_Number = CStr(r.Cells("Car_Card_Number").Value)
                    .Driver_Phone = CStr(r.Cells("Driver_Phone").Value)
                    ' The date cells go through CDate, so a Nothing value becomes the default Date
                    ' and a DBNull value throws, ending in the Catch.
                    .Arrive_Date = CDate(r.Cells("Arrive_Date").Value)
                    .Arrive_Address = CStr(r.Cells("Arrive_Address").Value)

                    .Load_Date = CDate(r.Cells("Load_Date").Value)
                    .beginDate = CDate(r.Cells("beginDate").Value)
                    .Rcv_Address = CStr(r.Cells("Rcv_Address").Value)
                    .Req_Pick_Time = CDate(r.Cells("Req_Pick_Time").Value)

                    .gpsDate = CDate(r.Cells("gpsDate").Value)
                    .gpsAddr = CStr(r.Cells("gpsAddr").Value)
                    ' The yes/no text cells are turned into Boolean by ConvertYesNoToBoolean
                    ' instead of CBool, so their accepted spellings are whatever that helper
                    ' allows.
                    .is_Normal = ConvertYesNoToBoolean(CStr(r.Cells("is_Normal").Value))
                    .abnormal_explain = CStr(r.Cells("abnormal_explain").Value)
                    .is_solve = ConvertYesNoToBoolean(CStr(r.Cells("is_solve").Value))
                    .measure_plan = CStr(r.Cells("measure_plan").Value)
                    .act_arrival_time = CDate(r.Cells("act_arrival_time").Value)
                    .act_discharge_time = CDate(r.Cells("act_discharge_time").Value)
                    ' act_on_way_time and press_time are converted with CInt, so a fractional
                    ' value in the cell is rounded to an integer.
                    .act_on_way_time = CInt(r.Cells("act_on_way_time").Value)
                    .press_time = CInt(r.Cells("press_time").Value)
                    .category_type = CInt(r.Cells("category_type").Value)
                    .Doc_number = CStr(r.Cells("Doc_number").Value)
                    .memo = CStr(r.Cells("memo").Value)
                    .dischargeMan = CStr(r.Cells("dischargeMan").Value)
                    .area = CStr(r.Cells("area").Value)

                End With

                Return onlineReport
            Catch ex As Exception
                ' Logged under the tag ConvertDGRow2Class instead of this method's own name, so
                ' search the log for that tag.
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertDGRow2Class")
            End Try
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns the newest FiveData header for a GPS begin IMEI, skipping records whose
        ''' currentstate is 2 or 7, or Nothing when none match.
        ''' </summary>
        Public Function GetLastestFiveDataByBeginImeiForSharePoint(ByVal BeginImei As String, ByVal sqlConn As SqlConnection) As ClassFiveData
            Try
                ' Doubling each single quote keeps the IMEI inside the SQL string literal.
                ' Ordering by createdate descending together with top 1 picks the most recent
                ' record.
                Dim sqlCmd As String = "select top 1 *  from fivedata where beginImei='" & Replace(BeginImei, "'", "''") & "' and currentstate<>2 and currentstate<>7 order by createdate desc"

                Dim fivedatas = GetFiveDataByCmdTxt(sqlConn, sqlCmd)

                ' If the helper returned Nothing instead of an empty list, Count throws here, and
                ' the Catch returns Nothing as well.
                If fivedatas.Count > 0 Then
                    Return fivedatas(0)
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestFiveDataByBeginImeiForSharePoint")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' The Return inside Using disposes the connection only after the inner overload has
        ''' finished. A connection that fails to open is logged under the same tag.
        ''' </summary>
        Public Function GetLastestFiveDataByBeginImeiForSharePoint(ByVal BeginImei As String, ByVal dbStr As String) As ClassFiveData
            Try
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetLastestFiveDataByBeginImeiForSharePoint(BeginImei, sqlConn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestFiveDataByBeginImeiForSharePoint")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the newest FiveData header for a driver phone. Unlike the IMEI lookup, it has no
        ''' state filter, so a finished or cancelled shipment can be returned.
        ''' </summary>
        Public Function GetLastestFiveDataByDriverPhone(ByVal driverPhone As String, ByVal sqlConn As SqlConnection) As ClassFiveData
            Try
                ' The phone is quote-escaped and compared for exact equality, so a number stored
                ' with other spacing or formatting will not match.
                Dim sqlCmd As String = "select top 1 *  from fivedata where driver_Phone='" & Replace(driverPhone, "'", "''") & "'  order by createdate desc"

                Dim fivedatas = GetFiveDataByCmdTxt(sqlConn, sqlCmd)

                If fivedatas.Count > 0 Then
                    Return fivedatas(0)
                End If
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestFiveDataByDriverPhone")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same wrapper pattern: it opens a connection for one lookup and disposes it when the
        ''' lookup returns.
        ''' </summary>
        Public Function GetLastestFiveDataByDriverPhone(ByVal driverPhone As String, ByVal dbStr As String) As ClassFiveData
            Try
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetLastestFiveDataByDriverPhone(driverPhone, sqlConn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLastestFiveDataByDriverPhone")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Loads every header whose rcv_name contains the given text and attaches each header's
        ''' detail rows.
        ''' </summary>
        Public Function GetFiveDataByRcvName(ByVal rcvName As String, ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
            Try
                ' The percent signs on both sides make this a substring match. Only quotes are
                ' escaped, so a % or _ inside rcvName still acts as a LIKE wildcard, and an empty
                ' rcvName matches every row.
                Dim sqlCmd As String = "select * from FiveData  where rcv_name like '%" & Replace(rcvName, "'", "''") & "%'"
                Dim fvds = GetFiveDataByCmdTxt(sqlConn, sqlCmd)
                ' Runs one extra detail query per header on the same connection, so the number of
                ' round trips grows with the number of headers.
                For Each fvd In fvds
                    Dim fdds = Me.GetFiveDetailDataByDocNumber(fvd.Doc_Number, sqlConn)
                    ' When the detail lookup returns Nothing, the header keeps whatever
                    ' FiveDetailDataList it was loaded with instead of being given Nothing.
                    If fdds IsNot Nothing Then
                        fvd.FiveDetailDataList = fdds
                    End If
                Next
                Return fvds
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByRcvName")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Wraps the substring search with its own connection, and the per-header detail queries
        ''' run on that same connection.
        ''' </summary>
        Public Function GetFiveDataByRcvName(ByVal rcvName As String, ByVal dbStr As String) As List(Of ClassFiveData)
            Try
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetFiveDataByRcvName(rcvName, sqlConn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFiveDataByRcvName")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the headers for one GPS terminal that still have a detail row not in
        ''' ShipWaitingForRcvDone or ReceiptConfirmed.
        ''' </summary>
        Public Function GetAllUnsignedFiveDataListByTerminalID(ByVal sqlConn As SqlConnection, ByVal tid As String) As List(Of ClassFiveData)
            Try
                ' The enum values are written into the SQL as integers. Because of the inner join,
                ' a header appears once for each matching detail row, and headers with no detail
                ' rows never appear.
                Dim sqlCommand As String = "SELECT FiveData.*  FROM  FiveData INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id  WHERE  ( FiveDetailData.currentState <>" & CInt(ZenrirenShipMainStates.ShipWaitingForRcvDone) & " and FiveDetailData.currentState <>" & CInt(ZenrirenShipMainStates.ReceiptConfirmed) & " ) and Gps_Num='" & Replace(tid, "'", "''") & "'"
                Return GetFivedataListFilterd(sqlConn, sqlCommand)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedFiveDataListByTerminalID")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Connection-string overload of the terminal lookup. It opens and disposes the connection
        ''' for each call.
        ''' </summary>
        Public Function GetAllUnsignedFiveDataListByTerminalID(ByVal dbStr As String, ByVal tid As String) As List(Of ClassFiveData)
            Try
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetAllUnsignedFiveDataListByTerminalID(sqlConn, tid)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedFiveDataListByTerminalID")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Same unsigned filter as the terminal lookup, matched on the vehicle plate in
        ''' Car_Card_Number instead of Gps_Num.
        ''' </summary>
        Public Function GetAllUnsignedFiveDataListByVehicleNo(ByVal sqlConn As SqlConnection, ByVal vno As String) As List(Of ClassFiveData)
            Try
                ' The plate is quote-escaped and compared exactly. As with the terminal query, the
                ' join can return the same header once per unsigned detail row.
                Dim sqlCommand As String = "SELECT FiveData.*  FROM  FiveData INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id  WHERE  ( FiveDetailData.currentState <>" & CInt(ZenrirenShipMainStates.ShipWaitingForRcvDone) & " and FiveDetailData.currentState <>" & CInt(ZenrirenShipMainStates.ReceiptConfirmed) & " ) and Car_Card_Number='" & Replace(vno, "'", "''") & "'"
                Return GetFivedataListFilterd(sqlConn, sqlCommand)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedFiveDataListByVehicleNo")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Connection-string overload of the vehicle lookup.
        ''' </summary>
        Public Function GetAllUnsignedFiveDataListByVehicleNo(ByVal dbStr As String, ByVal vno As String) As List(Of ClassFiveData)
            Try
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetAllUnsignedFiveDataListByVehicleNo(sqlConn, vno)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedFiveDataListByVehicleNo")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Lists the headers that have at least one detail row in any of the three in-transit
        ''' EnumFiveDataState members.
        ''' </summary>
        Public Function GetAllOnlineFiveDataList(ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
            Try
                ' The inner query collects distinct doc_Number values, and the outer query reads
                ' fivedata directly, so a header is not repeated once per detail row as it is in
                ' the join queries. The enum values are written into the SQL as byte numbers, and
                ' results are ordered by doc_number.
                Dim sqlCommand As String = "select * from fivedata where doc_Number in (SELECT distinct FiveData.doc_Number  FROM  FiveData INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id  WHERE  (  FiveDetailData.currentState =" & CByte(EnumFiveDataState.在途) & " or FiveDetailData.currentState =" & CByte(EnumFiveDataState.中转库启运) & " or FiveDetailData.currentState =" & CByte(EnumFiveDataState.战略中转库启运) & " ) )  order by doc_number"
                Return GetFivedataListFilterd(sqlConn, sqlCommand)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllOnlineFiveDataList")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Connection-string overload of the in-transit list.
        ''' </summary>
        Public Function GetAllOnlineFiveDataList(ByVal dbStr As String) As List(Of ClassFiveData)
            Try
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetAllOnlineFiveDataList(sqlConn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllOnlineFiveDataList")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Lists the headers joined to any detail row that is neither ShipWaitingForRcvDone nor
        ''' ReceiptConfirmed, with no other filter. Because of the join, headers without detail rows
        ''' are left out.
        ''' </summary>
        Public Function GetAllUnsignedFiveDataList(ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
            Try
                Dim sqlCommand As String = "SELECT FiveData.*  FROM  FiveData INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id  WHERE  ( FiveDetailData.currentState <>" & CInt(ZenrirenShipMainStates.ShipWaitingForRcvDone) & " and FiveDetailData.currentState <>" & CInt(ZenrirenShipMainStates.ReceiptConfirmed) & " ) "
                Return GetFivedataListFilterd(sqlConn, sqlCommand)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedFiveDataList")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Covers the headers the join queries miss: those with no FiveDetailData row at all. Here
        ''' the state is taken from FiveData's own currentState column.
        ''' </summary>
        Public Function GetAllUnsignedFiveDataListOrphan(ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
            Try
                ' NOT IN compares against every Header_Id in FiveDetailData, and the two state
                ' exclusions match the ones the join queries apply to detail rows.
                Dim sqlCommand As String = "select * from FiveData where FiveData.Header_Id not in(select Header_Id from FiveDetailData)   and FiveData.currentState<>" & CInt(ZenrirenShipMainStates.ShipWaitingForRcvDone) & " and FiveData.currentState <>" & CInt(ZenrirenShipMainStates.ReceiptConfirmed)
                Return GetFivedataListFilterd(sqlConn, sqlCommand)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedFiveDataListOrphan")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Connection-string overload of the unsigned list. It does not include the orphan headers,
        ''' which need a separate call.
        ''' </summary>
        Public Function GetAllUnsignedFiveDataList(ByVal dbStr As String) As List(Of ClassFiveData)
            Try
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetAllUnsignedFiveDataList(sqlConn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedFiveDataList")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Combines still-open shipments with those signed in the last day, so a view can show both
        ''' current work and recent completions.
        ''' </summary>
        Public Function GetAllUnsignedAndFinishedInOneDay(ByVal sqlConn As SqlConnection) As List(Of ClassFiveData)
            Try
                ' The OR joins two groups. The first keeps detail rows not in either finished
                ' state and not state 10. The second keeps rows whose signDate falls from one day
                ' before Now up to Now, for example from 09:00 yesterday up to 09:00 today, in the
                ' form ToSqlDateText gives. A header matching several rows is repeated.
                Dim sqlCommand As String = "SELECT FiveData.*  FROM  FiveData INNER JOIN  FiveDetailData ON FiveData.Header_Id = FiveDetailData.Header_Id  WHERE  ( FiveDetailData.currentState <>" & CInt(ZenrirenShipMainStates.ShipWaitingForRcvDone) & " and FiveDetailData.currentState <>" & CInt(ZenrirenShipMainStates.ReceiptConfirmed) & " and FiveDetailData.currentState <>" & CByte(10) & " ) or (FiveDetailData.signDate>='" & ToSqlDateText(DateAdd(DateInterval.Day, -1, Now)) & "' and FiveDetailData.signDate < '" & ToSqlDateText(Now) & "')"
                Return GetFivedataListFilterd(sqlConn, sqlCommand)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedAndFinishedInOneDay")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Connection-string overload. The one-day window is computed from the clock at the time of
        ''' the call.
        ''' </summary>
        Public Function GetAllUnsignedAndFinishedInOneDay(ByVal dbStr As String) As List(Of ClassFiveData)
            Try
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetAllUnsignedAndFinishedInOneDay(sqlConn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnsignedAndFinishedInOneDay")
            End Try
            Return Nothing
        End Function



    End Class

End Namespace
