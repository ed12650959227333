' Collects the filtered oil-change points that a ClassOilReport produces from one batch of
' ClassSendMsg records. BatchOilReport first empties four lists, raises totalReport spanning the
' first and last record, and then starts cOilReport.BatchSpeedFilter. The four event handlers pass
' each reported ClassExtendInfoReport to a matching add method, which sorts it into add or
' subtract and normal or unnormal. Callers read the results through the read-only properties,
' which return the live list objects, so a later BatchOilReport or Clear also empties what a
' caller holds.
Imports WindowsControlLibrary.ClassOilReport
Public Class ClassOilReportManager

    Public Event totalReport(ByVal o As Object, ByVal totalReport As ClassExtendInfoReport)
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below tie its four Oil_ events to this instance's
    ''' lists; replacing the field rewires the handlers to the new object.
    ''' </summary>
    Private WithEvents cOilReport As New ClassOilReport

    ''' <summary>
    ''' The normal and unnormal lists are kept apart so each kind of point can be read on its own;
    ''' both hold only points that passed the add-method checks.
    ''' </summary>
    Private oilAddNormalListValue As New List(Of ClassExtendInfoReport)
    Private oilSubNormalListValue As New List(Of ClassExtendInfoReport)


    Private oilAddUnNormalListValue As New List(Of ClassExtendInfoReport)
    Private oilSubUnNormalListValue As New List(Of ClassExtendInfoReport)

    ''' <summary>
    ''' Returns the list itself, not a copy, so callers see later additions and clears.
    ''' </summary>
    ReadOnly Property oilAddNormalList() As List(Of ClassExtendInfoReport)
        Get
            Return oilAddNormalListValue
        End Get
    End Property
    ReadOnly Property oilSubNormalList() As List(Of ClassExtendInfoReport)
        Get
            Return oilSubNormalListValue
        End Get
    End Property


    ReadOnly Property oilAddUnNormalList() As List(Of ClassExtendInfoReport)
        Get
            Return oilAddUnNormalListValue
        End Get
    End Property
    ReadOnly Property oilSubUnNormalList() As List(Of ClassExtendInfoReport)
        Get
            Return oilSubUnNormalListValue
        End Get
    End Property

    ''' <summary>清空子函数中的list数据 </summary>
    Sub Clear()
        ' All four lists are emptied together, so results from different batches never mix.
        oilAddUnNormalListValue.Clear()
        oilSubUnNormalListValue.Clear()
        oilAddNormalListValue.Clear()
        oilSubNormalListValue.Clear()
    End Sub

    ''' <summary>
    ''' Each handler forwards one point to its add method; the Try only matters if that method
    ''' itself throws, because the add methods already catch and log their own errors.
    ''' </summary>
    Private Sub OilReport_Oil_AddUnNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport) Handles cOilReport.Oil_AddUnNormal
        Try
            '********************************加水点宽松的********************************
            oilAddList_AddUnNormal(oilReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "OilReport_Oil_AddUnNormal")
        End Try

    End Sub

    Private Sub OilReport_Oil_SubTractUnNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport) Handles cOilReport.Oil_SubTractUnNormal
        Try
            '********************************减水点宽松的********************************
            oilSubList_AddUnNormal(oilReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "OilReport_Oil_SubTractUnNormal")


        End Try
    End Sub
    ''' <summary>
    ''' 加水记录宽松的点 添加list 放进add的集合中
    ''' </summary>
    Sub oilAddList_AddUnNormal(ByVal oilReport As ClassExtendInfoReport)

        Try
            ' A point is kept only if it is not Nothing, not already in the list, and both
            ' endpoints have a VehicleSN other than -1 and a non-empty Vno.
            If oilReport IsNot Nothing Then
                ' Contains uses the equality of ClassExtendInfoReport, so a duplicate raised by
                ' the filter is stored once.
                If oilAddUnNormalListValue.Contains(oilReport) = False Then
                    If oilReport.CurExtendInfo.VehicleSN = -1 Then
                        Return
                    End If
                    ' If Vno or either endpoint is Nothing, this line throws; the Catch logs it
                    ' and the point is dropped, not stored.
                    If oilReport.CurExtendInfo.Vno.Length = 0 Then
                        Return
                    End If
                    If oilReport.PreExtendInfo.VehicleSN = -1 Then
                        Return
                    End If
                    If oilReport.PreExtendInfo.Vno.Length = 0 Then
                        Return
                    End If
                    oilAddUnNormalListValue.Add(oilReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oilAddList_AddUnNormal")
        End Try
    End Sub
    ''' <summary>
    ''' 减水记录宽松的点  添加list 放进sub的集合中
    ''' </summary>
    Sub oilSubList_AddUnNormal(ByVal oilReport As ClassExtendInfoReport)
        Try
            If oilReport IsNot Nothing Then
                If oilSubUnNormalList.Contains(oilReport) = False Then
                    If oilReport.CurExtendInfo.VehicleSN = -1 Then
                        Return
                    End If
                    If oilReport.CurExtendInfo.Vno.Length = 0 Then
                        Return
                    End If
                    If oilReport.PreExtendInfo.VehicleSN = -1 Then
                        Return
                    End If
                    If oilReport.PreExtendInfo.Vno.Length = 0 Then
                        Return
                    End If
                    oilSubUnNormalListValue.Add(oilReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oilSubList_AddUnNormal")
        End Try
    End Sub

    '==================================================================================
    Private Sub OilReport_Oil_AddNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport) Handles cOilReport.Oil_AddNormal
        Try
            '********************************加水点较小的********************************
            oilAddList_AddNormal(oilReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "OilReport_Oil_AddNormal")
        End Try

    End Sub

    Private Sub OilReport_Oil_SubTractNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport) Handles cOilReport.Oil_SubTractNormal
        Try
            '********************************减水点较小的********************************
            oilSubList_AddNormal(oilReport)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "OilReport_Oil_SubTractNormal")
        End Try

    End Sub

    ''' <summary>
    ''' 加水记录较小的点 添加list 放进add的集合中
    ''' </summary>
    Sub oilAddList_AddNormal(ByVal oilReport As ClassExtendInfoReport)
        Try
            If oilReport IsNot Nothing Then
                ' Same checks as oilAddList_AddUnNormal, but the point goes into the normal add
                ' list.
                If oilAddNormalListValue.Contains(oilReport) = False Then
                    If oilReport.CurExtendInfo.VehicleSN = -1 Then
                        Return
                    End If
                    If oilReport.CurExtendInfo.Vno.Length = 0 Then
                        Return
                    End If
                    If oilReport.PreExtendInfo.VehicleSN = -1 Then
                        Return
                    End If
                    If oilReport.PreExtendInfo.Vno.Length = 0 Then
                        Return
                    End If
                    oilAddNormalListValue.Add(oilReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oilAddList_AddNormal")
        End Try
    End Sub



    ''' <summary>
    ''' Same checks as the other add methods, but the point goes into the normal subtract list.
    ''' </summary>
    Sub oilSubList_AddNormal(ByVal oilReport As ClassExtendInfoReport)
        Try
            If oilReport IsNot Nothing Then
                If oilSubNormalList.Contains(oilReport) = False Then
                    If oilReport.CurExtendInfo.VehicleSN = -1 Then
                        Return
                    End If
                    If oilReport.CurExtendInfo.Vno.Length = 0 Then
                        Return
                    End If
                    If oilReport.PreExtendInfo.VehicleSN = -1 Then
                        Return
                    End If
                    If oilReport.PreExtendInfo.Vno.Length = 0 Then
                        Return
                    End If
                    oilSubNormalListValue.Add(oilReport)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "oilSubList_AddNormal")
        End Try
    End Sub
    ''' <summary>
    ''' 进行油耗滤波
    ''' </summary>

    Sub BatchOilReport(ByVal extList As List(Of ClassSendMsg), _
                       ByVal oag As Integer, _
                       ByVal osg As Integer, _
                       ByVal filterCount As Integer)
        Try
            '清空里面的list
            Clear()

            ' After Clear, an empty input leaves all four lists empty, and neither totalReport nor
            ' the filter runs.
            If extList.Count = 0 Then
                Return
            End If
            ''汇总时，不调用该函数的，时间太长

            Dim lastReport As New ClassExtendInfoReport
            ' The total spans the first and last records of the batch; with one record, Pre and
            ' Cur are the same object.
            lastReport.PreExtendInfo = extList(0)
            lastReport.CurExtendInfo = extList(extList.Count - 1)

            ' Raised before filtering, with the report as both sender and argument, so listeners
            ' get the whole-span total before any point events.
            RaiseEvent totalReport(lastReport, lastReport)

            ' Arguments go in the order filterCount, oag, osg, which differs from this method's
            ' parameter order.
            cOilReport.BatchSpeedFilter(extList, False, filterCount, oag, osg)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchOilReport")
        End Try
    End Sub

    ''' <summary>
    ''' Averages Oil over a window around index i that leaves out i itself. For example, with
    ''' filterLen 3, j takes the values 1 and 2, so four neighbours are summed and divided by
    ''' (3-1)*2 = 4.
    ''' </summary>
    Private Function GetAVGOil(ByVal extList As List(Of ClassSendMsg), ByVal i As Integer, ByVal filterLen As Integer) As Double
        ''求油耗的均值

        Dim j = 1
        Dim sum As Double = 0
        ' The range i-(filterLen-1) through i+(filterLen-1) must lie inside extList, or the
        ' indexer throws, and nothing here catches it.
        While j < filterLen
            sum += extList(i + j).Oil
            sum += extList(i - j).Oil
            j += 1
        End While
        ' When filterLen is 1 or less the loop never runs, so j stays 1 and the result is 0
        ' instead of a division by zero.
        Return If(j > 1, sum / ((j - 1) * 2), 0)

    End Function
End Class
