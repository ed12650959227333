' Builds road-transport reports for one terminal from its zone enter and exit alert logs, and
' exports lists of those reports to an Excel workbook through ClosedXML. GetRoadTransPoints pairs
' consecutive logs into stops, and BatchRoadTransReport passes those stops to
' ClassRoadTransReport.FromPts. It then adds the vehicle's group name and plate number, and sets
' each single line's stay time from the work-state records.
' ExportDataGridViewToExcelRoadTransDetail takes the finished reports and writes a 21-column
' sheet. That sheet has a title row, a two-row header, and one row per single line, with merged
' cells for each day and each vehicle. The two manager fields are created once per instance and
' shared by every call.
Imports System.Data.SqlClient
Imports ClosedXML.Excel

''' <summary>
''' 运输线路报表管理器
''' </summary>
Public Class ClassRoadTransReportManager
    Private zoneAlertLogManager As New ClassZoneAlertLogManager
    Private Event recSingleLine(ByVal o As Object, ByVal rtpsList() As ClassRoadTransPoint)
    Private workStateManager As New ClassWorkStateManager
    ''' <summary>
    ''' If the vehicle lookup returns Nothing, GroupName and VehicleNo keep the defaults set by
    ''' ClassRoadTransReport.
    ''' </summary>
    Public Function BatchRoadTransReport(ByVal sqlConn As SqlConnection, ByVal terminalid As String, ByVal startTime As Date, ByVal endTime As Date, csn As Integer) As ClassRoadTransReport
        Dim points = GetRoadTransPoints(sqlConn, terminalid, startTime, endTime)
        Dim report As New ClassRoadTransReport
        report.FromPts(points)
        Dim vehicleManager As New ClassVehicleInfoManager
        Dim vehicle = vehicleManager.GetVehicleInfoByTid(terminalid, sqlConn, True, True, csn)
        If Not vehicle Is Nothing Then
            report.GroupName = vehicle.groupName
            report.VehicleNo = vehicle.VehicleNO
        End If
        For i = 0 To report.SingleLineTotalList.Count - 1
            Dim sing = report.SingleLineTotalList.Item(i)
            For j = 0 To sing.SingleLineList.Count - 1
                Dim SL = sing.SingleLineList.Item(j)
                ' Every single line receives the same value: the parking-state time of the
                ' terminal over the whole startTime to endTime range, queried once per line.
                SL.OnlineStayTime = workStateManager.GetWorkStateTimeByTid(sqlConn, terminalid, startTime, endTime, EnumCarRunState.停车)
            Next
        Next
        Return report
    End Function

    ''' <summary>
    ''' Returns the full path of the saved workbook, or "" if any step throws; the exception is
    ''' logged as Critical and not rethrown.
    ''' </summary>
    Public Function ExportDataGridViewToExcelRoadTransDetail(ByVal rrpList As List(Of ClassRoadTransReport), ByVal pageHeader As String, ByVal dirSaveTo As String, ByVal fileName As String, startTime As Date, endTime As Date) As String
        Try
            Dim begin As Date = Now
            Dim workBook As New XLWorkbook
            Dim sheet = workBook.Worksheets.Add(pageHeader)
            ' Excel limits sheet names to 31 characters and forbids some characters, so if the
            ' date-prefixed name is rejected, the sheet falls back to the date alone.
            Try
                sheet.Name = Now.ToString("yyyy年MM月dd日") & pageHeader
            Catch ex As Exception
                sheet.Name = Now.ToString("yyyy年MM月dd日")
            End Try
            Dim nowIdx As Integer = 0
            Dim nowLine As Integer = 1
            ' Row 1 is the title, merged across all 21 columns used below.
            ExcelMergeESheet(sheet, 1, 1, 1, 21, String.Format("运输线路明细报表从{0}到{1}", startTime.ToString("yyyy-MM-dd"), endTime.ToString("yyyy-MM-dd")), 18, False)
            ExcelSetRowFontESheet(sheet, 2, 38, True, 13, "宋体")
            ExcelSetRowFontESheet(sheet, 3, 29, True, 9, "宋体")

            ' Header rows 2 and 3 are laid out as follows: columns 1 to 4 and 13 to 21 are merged
            ' vertically over both rows, while 出发点 spans columns 5 to 8 and 目的点 spans columns 9 to
            ' 12 in row 2.
            nowLine += 1
            nowIdx = 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "序号", 10, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "部门", 10, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "车牌号", 10, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "日期", 10, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx + 3, "出发点", 9, True)
            nowIdx += 4
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx + 3, "目的点", 10, True)
            nowIdx += 4
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "在途持续时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "在途停留时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "运行距离（KM）", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "油耗", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "百公里油耗", 9, True)
            nowIdx += 1

            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "总在途持续时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "总在途停留时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "总运行距离（KM）", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + 1, nowIdx, "汇总距离（KM）", 9, True)
            nowIdx += 1

            ' Row 3 fills the sub-headers under the two four-column groups, columns 5 to 12.
            nowIdx = 5
            nowLine += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx, "出发点", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx, "进入时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx, "出发时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx, "停留时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx, "目的点", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx, "到达时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx, "离开时间", 9, True)
            nowIdx += 1
            ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine, nowIdx, "停留时间", 9, True)
            nowIdx += 1

            ' Sets widths for columns 1 to 21 in the same order as the header columns.
            Dim index As Integer = 1
            sheet.Columns(index, index).Width = 3.44
            index += 1
            sheet.Columns(index, index).Width = 25.33
            index += 1
            sheet.Columns(index, index).Width = 12.67
            index += 1
            sheet.Columns(index, index).Width = 12.89
            index += 1
            sheet.Columns(index, index).Width = 15.3
            index += 1
            sheet.Columns(index, index).Width = 23.29
            index += 1
            sheet.Columns(index, index).Width = 23.29
            index += 1
            sheet.Columns(index, index).Width = 15.3
            index += 1
            sheet.Columns(index, index).Width = 15.3
            index += 1
            sheet.Columns(index, index).Width = 23.29
            index += 1
            sheet.Columns(index, index).Width = 23.29
            index += 1
            sheet.Columns(index, index).Width = 15.3
            index += 1
            sheet.Columns(index, index).Width = 13.44
            index += 1
            sheet.Columns(index, index).Width = 13.44
            index += 1
            sheet.Columns(index, index).Width = 20.86
            index += 1
            sheet.Columns(index, index).Width = 10.86
            index += 1
            sheet.Columns(index, index).Width = 11.14
            index += 1
            sheet.Columns(index, index).Width = 15.71
            index += 1
            sheet.Columns(index, index).Width = 15.71
            index += 1
            sheet.Columns(index, index).Width = 15.71
            index += 1
            sheet.Columns(index, index).Width = 15.71
            index += 1
            ' Data rows start at row 4.
            nowLine += 1

            Dim rowIndex As Integer = 1
            For Each rrp In rrpList
                Dim addPerCar As Integer = 0
                ' lastIdx remembers the vehicle's first row, so the vehicle-level cells in columns
                ' 1 to 3 and 21 can be merged downward after all its days are written.
                Dim lastIdx As Integer = nowLine
                For Each rsl In rrp.SingleLineTotalList
                    Dim line As Integer = nowLine
                    nowIdx = 4
                    ' addCnt is the row span minus one; a day with 3 lines merges rows line to
                    ' line+2 in column 4.
                    Dim addCnt = rsl.SingleLineList.Count - 1
                    ExcelMergeESheet(sheet, nowLine, nowIdx, nowLine + addCnt, nowIdx, rsl.CurrentDate.ToString("MM月dd日"), 10, True)
                    ' Each single line takes one row and fills columns 5 to 17.
                    For Each pt In rsl.SingleLineList
                        nowIdx = 5
                        sheet.Cell(nowLine, nowIdx).Value = pt.BeginRegion.zoneName
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = pt.BeginRegion.ArriveTime
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = pt.BeginRegion.LeaveTime
                        ' LastIsInZone marks a stop whose exit was not logged, so "--" replaces
                        ' the leave time and the stay time is blanked.
                        If pt.BeginRegion.LastIsInZone Then
                            sheet.Cell(nowLine, nowIdx).Value = "--"
                        End If
                        nowIdx += 1
                        ' The cell is typed as text before the value is set, so the duration
                        ' string is stored as text.
                        sheet.Cell(nowLine, nowIdx).DataType = XLDataType.Text
                        sheet.Cell(nowLine, nowIdx).Value = ConvertSecondToHourStrChinese(CInt(pt.BeginRegion.StayTime))
                        If pt.BeginRegion.LastIsInZone Then
                            sheet.Cell(nowLine, nowIdx).Value = ""
                        End If
                        nowIdx += 1

                        sheet.Cell(nowLine, nowIdx).Value = pt.DstRegion.zoneName
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = pt.DstRegion.ArriveTime
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = pt.DstRegion.LeaveTime
                        If pt.DstRegion.LastIsInZone Then
                            sheet.Cell(nowLine, nowIdx).Value = "--"
                        End If
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).DataType = XLDataType.Text
                        sheet.Cell(nowLine, nowIdx).Value = ConvertSecondToHourStrChinese(CInt(pt.DstRegion.StayTime))
                        If pt.DstRegion.LastIsInZone Then
                            sheet.Cell(nowLine, nowIdx).Value = ""
                        End If
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = ConvertSecondToHourStrChinese(pt.OnlineTime)
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = ConvertSecondToHourStrChinese(pt.OnlineStayTime)
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = pt.Distance
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = pt.Oil
                        nowIdx += 1
                        sheet.Cell(nowLine, nowIdx).Value = pt.OilPerHundred
                        nowIdx += 1
                        nowLine += 1
                    Next

                    ' After the line loop, nowIdx is 18, so the day totals go into columns 18 to
                    ' 20, merged over that day's rows.
                    ExcelMergeESheet(sheet, line, nowIdx, addCnt + line, nowIdx, ConvertSecondToHourStrChinese(rsl.TotalOnlineTime), 10, True)
                    nowIdx += 1
                    ExcelMergeESheet(sheet, line, nowIdx, addCnt + line, nowIdx, ConvertSecondToHourStrChinese(rsl.TotalOnlineStayTime), 10, True)
                    nowIdx += 1
                    ExcelMergeESheet(sheet, line, nowIdx, addCnt + line, nowIdx, CStr(rsl.TotalDistance), 10, True)
                    nowIdx += 1
                    ' The per-vehicle row count adds up over days: days with 3 and 2 lines give 5,
                    ' which becomes a span of 4, merging rows lastIdx to lastIdx+4.
                    addPerCar += rsl.SingleLineList.Count
                Next
                If addPerCar > 0 Then addPerCar -= 1
                ExcelMergeESheet(sheet, lastIdx, 1, lastIdx + addPerCar, 1, CStr(rowIndex), 10, True)
                ExcelMergeESheet(sheet, lastIdx, 2, lastIdx + addPerCar, 2, rrp.GroupName, 10, True)
                ExcelMergeESheet(sheet, lastIdx, 3, lastIdx + addPerCar, 3, rrp.VehicleNo, 10, True)

                ' When the vehicle has at least one day, nowIdx is 21 here, the 汇总距离 column.
                ExcelMergeESheet(sheet, lastIdx, nowIdx, lastIdx + addPerCar, nowIdx, CStr(rrp.TotalDistance), 10, True)

                rowIndex += 1
            Next


            ' Borders are applied once to the used range after all rows are written, so they cover
            ' the title, the header and every data row.
            sheet.RangeUsed.Style.Border.OutsideBorder = XLBorderStyleValues.Thick
            sheet.RangeUsed.Style.Border.InsideBorder = XLBorderStyleValues.Thin
            ' Gives the title and both header rows, columns 1 to 21, the header background colour.
            ExcelSetCellBackGroundESheet(sheet, 1, 1, 3, 21, XLColor.Periwinkle)

            Dim fullName = dirSaveTo & "\" & fileName
            workBook.SaveAs(fullName)
            Return fullName
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ExportDataGridViewToExcelRoadTransDetail")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 获取车辆的所有运输点
    ''' </summary>
    Public Function GetRoadTransPoints(ByVal sqlConn As SqlConnection, ByVal terminalid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassRoadTransPoint)
        ' Builds the list of stops for one terminal from its zone alert logs, in the order
        ' GetAlertLogList returns them.
        Try
            Dim zoneLogs = zoneAlertLogManager.GetAlertLogList(sqlConn, terminalid, startTime, endTime)
            Dim pointList As New List(Of ClassRoadTransPoint)
            Dim i As Integer = 0
            ' The loop stops one entry before the end so that each step can look at the pair i and
            ' i+1.
            Do While i < zoneLogs.Count - 1
                Dim first = zoneLogs(i)
                Dim second = zoneLogs(i + 1)
                ' A pair becomes a stop only when both logs share the zone name and the first is
                ' an entry and the second an exit; both logs are then consumed. Otherwise only the
                ' first is skipped. For example, A enter, A exit, B enter, C enter, C exit gives
                ' stops A and C, and B's entry is dropped.
                If first.zoneName = second.zoneName Then
                    Select Case first.ZoneState
                        Case EnumZoneState.入区域
                            Select Case second.ZoneState
                                Case EnumZoneState.出区域
                                    ' 入区域
                                    ' 出区域
                                    Dim pt As New ClassRoadTransPoint
                                    With pt
                                        .FromLog(first)
                                        .ArriveTime = first.SystemTime
                                        .LeaveTime = second.SystemTime
                                    End With
                                    pointList.Add(pt)
                                    i += 1
                            End Select
                    End Select
                End If
                i += 1
            Loop


            ' The last log is handled separately because the loop only forms complete enter and
            ' exit pairs.
            If zoneLogs.Count > 0 Then
                Dim lstLogCnt As Integer = zoneLogs.Count
                ' The vehicle is still inside the zone, so the stop is left open and runs up to
                ' the current time.
                If zoneLogs(lstLogCnt - 1).ZoneState = EnumZoneState.入区域 Then
                    ' 入区域
                    Dim pt As New ClassRoadTransPoint
                    With pt
                        .FromLog(zoneLogs(lstLogCnt - 1))
                        .ArriveTime = zoneLogs(lstLogCnt - 1).SystemTime
                        .LeaveTime = Now
                        .LastIsInZone = True
                    End With
                    pointList.Add(pt)
                ElseIf zoneLogs.Count > 1 Then
                    ' A final entry and exit of one zone is already a stop from the loop above.
                    If zoneLogs(lstLogCnt - 2).ZoneState = EnumZoneState.入区域 And zoneLogs(lstLogCnt - 2).zoneName = zoneLogs(lstLogCnt - 1).zoneName And zoneLogs(lstLogCnt - 1).ZoneState <> EnumZoneState.出区域 Then
                        ' 入区域
                        ' 确保两条为同一区域
                        Dim pt As New ClassRoadTransPoint
                        With pt
                            .FromLog(zoneLogs(lstLogCnt - 2))
                            .ArriveTime = zoneLogs(lstLogCnt - 2).SystemTime
                            .LeaveTime = zoneLogs(lstLogCnt - 1).SystemTime
                        End With
                        pointList.Add(pt)
                    End If
                End If
            End If

            ' An empty log list gives an empty list; only an exception leads to the Nothing return
            ' below, after it is logged as Critical.
            Return pointList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRoadTransPoints")
        End Try
        Return Nothing
    End Function


End Class
