''' <summary>
''' Cleans sequences of ClassSendMsg readings and turns changes in their Oil value between
''' neighbouring readings into report events. One path drops readings with a repeated time or zero
''' values, then replaces each interior reading's Oil (or weight) with a value fitted through a
''' nine-reading window around it. The other path, BatchSpeedFilter, runs Filter, FilterJump and
''' FilterByTimeAndValue in that order, with the maximum Oil found by Filter scaling the later two.
''' It then feeds each consecutive pair of surviving readings to the normal add or subtract handler.
''' The four handlers share the oilAddGate/oilSubGate thresholds and the oilAddCount/oilSubCount
''' counters, so serial numbers keep rising across calls on one instance.
''' </summary>
Public Class ClassOilReport
#Region "参数"
  ''' <summary>
  ''' Both backing lists start empty rather than Nothing; the setters replace the reference, so a
  ''' caller holding the old list no longer sees the one the properties return.
  ''' </summary>
  Private oilReportListValue As New List(Of ClassExtendInfoReport)
  Private oilDetailsValue As New List(Of ClassSendMsg)

#End Region
#Region "构造函数"

#End Region
#Region "属性"
  ''' <summary>
  ''' 油量报警记录
  ''' </summary>
  Public Property OilReportList() As List(Of ClassExtendInfoReport)
    Get
      Return oilReportListValue
    End Get
    Set(ByVal value As List(Of ClassExtendInfoReport))
      oilReportListValue = value
    End Set
  End Property
  ''' <summary>
  ''' 显示明细记录
  ''' </summary>
  Public Property oilDetails() As List(Of ClassSendMsg)
    Get
      Return oilDetailsValue
    End Get
    Set(ByVal value As List(Of ClassSendMsg))
      oilDetailsValue = value
    End Set
  End Property
#End Region
#Region "事件"
  ''' <summary>
  ''' In every RaiseEvent in this class the sender argument is the same ClassExtendInfoReport as the
  ''' second argument, not this ClassOilReport.
  ''' </summary>
  Public Event Oil_AddUnNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport)
  Public Event Oil_SubTractUnNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport)
  Public Event Oil_AddNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport)
  Public Event Oil_SubTractNormal(ByVal sender As Object, ByVal oilReport As ClassExtendInfoReport)
#End Region

#Region "方法"
  ''' <summary>
  ''' Keeps a reading only when its MyRecDate differs from the reading just before it and both
  ''' Distance and Oil are non-zero; the first reading is always skipped because it has no
  ''' predecessor. The kept readings are then smoothed by GetKFilter. Any exception, including a
  ''' Nothing list, makes the result Nothing, and a Nothing from GetKFilter is passed straight back.
  ''' </summary>
  Public Function GetExtendInfoAfterOilFilter(ByVal extendInfoList As List(Of ClassSendMsg), _
                                              ByVal filterCount As Integer, _
                                              ByVal batchOilChange As Boolean, ByVal niHeNum As Integer) As List(Of ClassSendMsg)
    Try
      Dim k As Integer = 0
      Dim outExtList As New List(Of ClassSendMsg)
      For k = 0 To extendInfoList.Count - 1
        If k > 0 Then
          ' The date comparison uses the previous input reading, not the last one kept, so a
          ' reading rejected for zero Oil still serves as the comparison point for the next one.
          If extendInfoList(k).MyRecDate <> extendInfoList(k - 1).MyRecDate And extendInfoList(k).Distance <> 0 And extendInfoList(k).Oil <> 0 Then
            outExtList.Add(extendInfoList(k))
          End If
        End If
      Next
      outExtList = GetKFilter(outExtList, niHeNum)
      Return outExtList
    Catch ex As Exception
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Refits Oil for each reading c with 4 &lt;= c &lt; Count - 5, using the nine readings c-4..c+4,
  ''' and takes the fitted value at c's own time. Readings outside that range are added unchanged,
  ''' so a list of nine or fewer comes back with the same items. Example: with Count = 12 only
  ''' indices 4, 5 and 6 are refitted, using windows 0..8, 1..9 and 2..10; indices 0-3 and 7-11 pass
  ''' through as the original objects.
  ''' </summary>
  Public Function GetKFilter(ByVal extList As List(Of ClassSendMsg), ByVal niHeNum As Integer) As List(Of ClassSendMsg)
    Try
      Dim outExtList As New List(Of ClassSendMsg)
      Dim c As Integer = 0
      For c = 0 To extList.Count - 1
        If c < extList.Count - 5 Then
          If c > 3 Then
            Dim list As New List(Of ClassSendMsg)
            list.Add(extList(c - 4))
            list.Add(extList(c - 3))
            list.Add(extList(c - 2))
            list.Add(extList(c - 1))
            list.Add(extList(c))
            list.Add(extList(c + 1))
            list.Add(extList(c + 2))
            list.Add(extList(c + 3))
            list.Add(extList(c + 4))
            ' X is the OLE Automation date of each reading's MyRecDate (days as a Double, time as
            ' the fraction) and Y its Oil; niHeNum is handed to ClassCurveFit unchanged.
            Dim myArrayX(0 To list.Count - 1) As Double
            Dim myArrayY(0 To list.Count - 1) As Double
            Dim i As Integer = 0
            For Each p As ClassSendMsg In list
              myArrayX(i) = p.MyRecDate.ToOADate
              myArrayY(i) = p.Oil
              i = i + 1
            Next
            Dim cf As New ClassCurveFit(myArrayX, myArrayY, niHeNum)
            Dim zs() As Double = cf.PolyFit
            ' The fitted value is written to the object returned by Clone, not to extList(c)
            ' itself.
            Dim pp As ClassSendMsg = extList(c).Clone
            Dim newY As Double = cf.PolyVal(zs, pp.MyRecDate.ToOADate)
            ' A fitted value that is infinite or NaN drops this reading from the output entirely,
            ' so the result can be shorter than the input.
            If Not Double.IsInfinity(newY) And Not Double.IsNaN(newY) Then
              pp.Oil = newY
              ' A zero Distance is replaced by the mean of the two neighbours' Distance, but only
              ' when both are non-zero; e.g. neighbours 100 and 104 give 102.
              If pp.Distance = 0 Then
                If extList(c + 1).Distance <> 0 And extList(c - 1).Distance <> 0 Then
                  pp.Distance = (extList(c + 1).Distance + extList(c - 1).Distance) / 2
                End If
              End If
              outExtList.Add(pp)
            End If
          Else
            outExtList.Add(extList(c))
          End If
        Else
          outExtList.Add(extList(c))
        End If
      Next
      Return outExtList
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Returns the change in Oil from p1 to p2 per FILETIME tick (100 ns) of SystemTime, as a Single.
  ''' Example: Oil 50 to 60 over one minute is 10 / 600,000,000, about 1.67E-8. Equal times return 0
  ''' instead of dividing by zero; after a logged exception the function ends with the Single
  ''' default of 0.
  ''' </summary>
  Public Function GetKValue(ByVal p1 As ClassSendMsg, ByVal p2 As ClassSendMsg) As Single
    Try
      If p1.SystemTime <> p2.SystemTime Then
        Dim dt1 As Long = p1.SystemTime.ToFileTimeUtc
        Dim dt2 As Long = p2.SystemTime.ToFileTimeUtc
        Return CSng((p2.Oil - p1.Oil) / (dt2 - dt1))
      Else
        Return 0
      End If
    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetKValue")
    End Try

  End Function

  ''' <summary>
  ''' Same as GetExtendInfoAfterOilFilter but tests and smooths the weight field instead of Oil;
  ''' Distance must still be non-zero for a reading to be kept.
  ''' </summary>
  Public Function GetExtendInfoAfterWeightFilter(ByVal extendInfoList As List(Of ClassSendMsg), _
                                              ByVal filterCount As Integer, _
                                              ByVal batchOilChange As Boolean, ByVal niHeNum As Integer) As List(Of ClassSendMsg)
    Try
      Dim k As Integer = 0
      Dim outExtList As New List(Of ClassSendMsg)
      For k = 0 To extendInfoList.Count - 1
        If k > 0 Then
          If extendInfoList(k).MyRecDate <> extendInfoList(k - 1).MyRecDate And extendInfoList(k).Distance <> 0 And extendInfoList(k).weight <> 0 Then
            outExtList.Add(extendInfoList(k))
          End If
        End If
      Next
      outExtList = GetKFilterWeight(outExtList, niHeNum)
      Return outExtList
    Catch ex As Exception
      Return Nothing
    End Try

  End Function
  ''' <summary>
  ''' Weight counterpart of GetKFilter: identical window bounds, pass-through and drop rules, with
  ''' weight as the fitted Y value written back to the copy.
  ''' </summary>
  Public Function GetKFilterWeight(ByVal extList As List(Of ClassSendMsg), ByVal niHeNum As Integer) As List(Of ClassSendMsg)
    Try
      Dim outExtList As New List(Of ClassSendMsg)
      Dim c As Integer = 0
      For c = 0 To extList.Count - 1
        If c < extList.Count - 5 Then
          If c > 3 Then
            Dim list As New List(Of ClassSendMsg)
            list.Add(extList(c - 4))
            list.Add(extList(c - 3))
            list.Add(extList(c - 2))
            list.Add(extList(c - 1))
            list.Add(extList(c))
            list.Add(extList(c + 1))
            list.Add(extList(c + 2))
            list.Add(extList(c + 3))
            list.Add(extList(c + 4))
            Dim myArrayX(0 To list.Count - 1) As Double
            Dim myArrayY(0 To list.Count - 1) As Double
            Dim i As Integer = 0
            For Each p As ClassSendMsg In list
              myArrayX(i) = p.MyRecDate.ToOADate
              myArrayY(i) = p.weight
              i = i + 1
            Next
            Dim cf As New ClassCurveFit(myArrayX, myArrayY, niHeNum)
            Dim zs() As Double = cf.PolyFit
            Dim pp As ClassSendMsg = extList(c).Clone
            Dim newY As Double = cf.PolyVal(zs, pp.MyRecDate.ToOADate)
            If Not Double.IsInfinity(newY) And Not Double.IsNaN(newY) Then
              pp.weight = newY
              If pp.Distance = 0 Then
                If extList(c + 1).Distance <> 0 And extList(c - 1).Distance <> 0 Then
                  pp.Distance = (extList(c + 1).Distance + extList(c - 1).Distance) / 2
                End If
              End If
              outExtList.Add(pp)
            End If
          Else
            outExtList.Add(extList(c))
          End If
        Else
          outExtList.Add(extList(c))
        End If
      Next
      Return outExtList
    Catch ex As Exception
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Weight counterpart of GetKValue: change in weight per 100 ns tick between the two SystemTime
  ''' values, 0 for equal times or after a logged exception.
  ''' </summary>
  Public Function GetKValueWeight(ByVal p1 As ClassSendMsg, ByVal p2 As ClassSendMsg) As Single
    Try
      If p1.SystemTime <> p2.SystemTime Then
        Dim dt1 As Long = p1.SystemTime.ToFileTimeUtc
        Dim dt2 As Long = p2.SystemTime.ToFileTimeUtc
        Return CSng((p2.weight - p1.weight) / (dt2 - dt1))
      Else
        Return 0
      End If
    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetKValueWeight")
    End Try

  End Function

  ''' <summary>
  ''' 添加油量增加异常事件
  ''' </summary>
  Public Sub Batch_Oil_AddUnNormal_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
    Try
      ' Any change under one unit in either direction returns before the gate test, so no report,
      ' counter change or event happens.
      If Math.Abs(preEI.Oil - curEI.Oil) < 1 Then Return
      ' Only rises of at least oilAddGate are reported; because of the check above, the rise must
      ' also be at least one unit even when the gate is lower.
      If curEI.Oil - preEI.Oil >= oilAddGate Then
        Dim oilReport As New ClassExtendInfoReport
        With oilReport
          .PreExtendInfo = preEI
          .CurExtendInfo = curEI
          ' These checks come after the report is filled but before Sn is set, so a reading
          ' without Vno ends the call with no counter change and no event; the partly built report
          ' is discarded.
          If preEI.Vno Is Nothing Then Return
          If curEI.Vno Is Nothing Then Return
          .Sn = oilAddCount
        End With
        ' oilAddCount is shared with Batch_Oil_Add_Normal_Event, so Sn numbers from both handlers
        ' form one sequence: on a fresh instance, unnormal, normal, unnormal get Sn 0, 1, 2.
        oilAddCount = oilAddCount + 1
        RaiseEvent Oil_AddUnNormal(oilReport, oilReport)
      End If
    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Oil_AddUnNormal_Event")
    End Try
  End Sub
  ''' <summary>
  '''  添加油量减少异常事件
  ''' </summary>
  Public Sub Batch_Oil_SubtractUnNormal_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
    Try
      ' Here the one-unit check runs after the gate test; either order rejects a drop under one
      ' unit, whatever oilSubGate is.
      If preEI.Oil - curEI.Oil >= oilSubGate Then
        If Math.Abs(preEI.Oil - curEI.Oil) < 1 Then Return
        Dim oilReport As New ClassExtendInfoReport
        With oilReport
          .PreExtendInfo = preEI
          .CurExtendInfo = curEI
          If preEI.Vno Is Nothing Then Return
          If curEI.Vno Is Nothing Then Return
          .Sn = oilSubCount
        End With
        ' Shares oilSubCount with Batch_Oil_SubtractNormal_Event, so drops reported by either
        ' handler take consecutive Sn values.
        oilSubCount = oilSubCount + 1
        RaiseEvent Oil_SubTractUnNormal(oilReport, oilReport)
      End If

    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Oil_SubtractUnNormal_Event")
    End Try
  End Sub
  ''' <summary>
  ''' Same as Batch_Oil_AddUnNormal_Event except that there is no one-unit minimum, so oilAddGate is
  ''' the only threshold, and it raises Oil_AddNormal.
  ''' </summary>
  Public Sub Batch_Oil_Add_Normal_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
    Try

      If curEI.Oil - preEI.Oil >= oilAddGate Then
        Dim oilReport As New ClassExtendInfoReport
        With oilReport
          .PreExtendInfo = preEI
          .CurExtendInfo = curEI
          If preEI.Vno Is Nothing Then Return
          If curEI.Vno Is Nothing Then Return
          .Sn = oilAddCount
        End With
        oilAddCount = oilAddCount + 1
        RaiseEvent Oil_AddNormal(oilReport, oilReport)
      End If
    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Oil_Add_Normal_Event")
    End Try

  End Sub
  ''' <summary>
  ''' Drop counterpart of Batch_Oil_Add_Normal_Event. BatchSpeedFilter also calls it when Oil is
  ''' unchanged; a zero drop is reported only if oilSubGate is zero or less.
  ''' </summary>
  Public Sub Batch_Oil_SubtractNormal_Event(ByVal preEI As ClassSendMsg, ByVal curEI As ClassSendMsg)
    Try
      If preEI.Oil - curEI.Oil >= oilSubGate Then
        Dim oilReport As New ClassExtendInfoReport
        With oilReport
          .PreExtendInfo = preEI
          .CurExtendInfo = curEI
          If preEI.Vno Is Nothing Then Return
          If curEI.Vno Is Nothing Then Return
          .Sn = oilSubCount
        End With
        oilSubCount = oilSubCount + 1
        RaiseEvent Oil_SubTractNormal(oilReport, oilReport)
      End If
    Catch ex As Exception
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "Batch_Oil_SubtractNormal_Event")
    End Try

  End Sub

  ''' <summary>
  ''' Gates are compared directly with raw Oil differences: curEI minus preEI for rises, preEI minus
  ''' curEI for drops.
  ''' </summary>
  Private oilAddGate As Integer
  Private oilSubGate As Integer
  ''' <summary>
  ''' Next Sn for rise and drop reports; each grows by one per raised event and persists for the
  ''' life of the instance.
  ''' </summary>
  Private oilAddCount As Integer = 0
  Private oilSubCount As Integer = 0

  ''' <summary>
  ''' Keeps the first and last readings and, among the rest, only readings whose step continues the
  ''' direction of the step before; flat steps and the first step after a change of direction are
  ''' dropped. It also raises maxValue to the largest Oil among interior readings only. Example: Oil
  ''' 10, 11, 12, 12, 11, 10, 9 keeps 10, 11, 12, 10, 9.
  ''' </summary>
  Private Function Filter(ByVal extendInfoList As List(Of ClassSendMsg), ByRef maxValue As Double) As List(Of ClassSendMsg)
    ''过滤点高度相同的连续几个点
    Dim c As Integer = 0
    Dim myOilChangeType As EnumOilChangeType = EnumOilChangeType.无
    Dim resultCheckExtList As New List(Of ClassSendMsg)
    Do While c < extendInfoList.Count
      If c >= 1 And c < extendInfoList.Count - 1 Then
        If extendInfoList(c).Oil > maxValue Then maxValue = extendInfoList(c).Oil
        ' The step is scaled by 1000 and integer-divided by 10, so steps under about 0.01 count as
        ' flat: 0.004 gives 4 \ 10 = 0, while 0.012 gives 12 \ 10 = 1.
        Dim s As Integer = (extendInfoList(c).Oil - extendInfoList(c - 1).Oil) * 1000 \ 10
        Select Case s
          Case 0
            ' The second reading has no earlier direction, so the direction is seeded from the
            ' current step, which lets that reading be kept when it rises or falls.
            If c = 1 Then
              myOilChangeType = EnumOilChangeType.稳定
            End If
            Select Case myOilChangeType
              Case EnumOilChangeType.增加
              Case EnumOilChangeType.减少
              Case EnumOilChangeType.稳定
            End Select
            myOilChangeType = EnumOilChangeType.稳定
          Case Is < 0
            If c = 1 Then
              myOilChangeType = EnumOilChangeType.减少
            End If
            Select Case myOilChangeType
              Case EnumOilChangeType.增加
              Case EnumOilChangeType.减少
                resultCheckExtList.Add(extendInfoList(c))
              Case EnumOilChangeType.稳定
            End Select
            myOilChangeType = EnumOilChangeType.减少
          Case Is > 0
            If c = 1 Then
              myOilChangeType = EnumOilChangeType.增加
            End If
            Select Case myOilChangeType
              Case EnumOilChangeType.增加
                resultCheckExtList.Add(extendInfoList(c))
              Case EnumOilChangeType.减少
              Case EnumOilChangeType.稳定
            End Select
            myOilChangeType = EnumOilChangeType.增加
        End Select
      Else
        resultCheckExtList.Add(extendInfoList(c))
      End If
      c = c + 1
    Loop


    Return resultCheckExtList
  End Function

  ''' <summary>
  ''' Keeps the first reading, then any reading that is more than one minute after the previous
  ''' input reading by DateDiff and whose Oil differs from it by more than 0.5% of maxValue.
  ''' Example: with maxValue 200 the change must exceed 1.0. Both tests compare against the previous
  ''' input reading, not the last one kept.
  ''' </summary>
  Public Function FilterByTimeAndValue(ByVal extendInfoList As List(Of ClassSendMsg), ByVal maxValue As Double) As List(Of ClassSendMsg)

    ''按照时间过滤
    ''按照数值过滤
    Dim resultExtList As New List(Of ClassSendMsg)
    Dim c As Integer = 0
    Do While c < extendInfoList.Count
      If c > 0 Then
        If DateDiff(DateInterval.Minute, extendInfoList(c - 1).SystemTime, extendInfoList(c).SystemTime) > 1 And _
                  Math.Abs(extendInfoList(c).Oil - extendInfoList(c - 1).Oil) / maxValue > 0.005 Then
          resultExtList.Add(extendInfoList(c))
        End If
      Else
        resultExtList.Add(extendInfoList(c))
      End If
      c = c + 1
    Loop

    Return resultExtList
  End Function
  ''' <summary>
  ''' 按照跳变阈值过滤
  ''' </summary>
  Public Function FilterJump(ByVal extendInfoList As List(Of ClassSendMsg), ByVal maxValue As Double, ByVal oag As Double, ByVal osg As Double) As List(Of ClassSendMsg)
    ''按照跳变阈值过滤
    Dim resultExtList As New List(Of ClassSendMsg)
    Dim c As Integer = 0

    ' Both gates become fractions of maxValue with floors of 5% for rises and 2% for drops.
    ' Example: maxValue 200 and oag 6 give 0.03, raised to 0.05, so a rise must exceed 10; oag 30
    ' gives 0.15.
    If oag / maxValue < 0.05 Then
      oag = 0.05
    Else
      oag = oag / maxValue
    End If
    If osg / maxValue < 0.02 Then
      osg = 0.02
    Else
      osg = osg / maxValue
    End If

    Do While c < extendInfoList.Count
      If c > 0 Then
        If c < extendInfoList.Count - 1 Then
          ' Each interior reading is judged by the jump between its two input neighbours, not by
          ' its own value: a rising span must exceed oag and any other span must exceed osg, so a
          ' reading between equal neighbours is dropped.
          If (extendInfoList(c + 1).Oil - extendInfoList(c - 1).Oil) > 0 Then
            If (Math.Abs(extendInfoList(c - 1).Oil - extendInfoList(c + 1).Oil)) / maxValue > oag Then
              resultExtList.Add(extendInfoList(c))
            End If
          Else
            If (Math.Abs(extendInfoList(c - 1).Oil - extendInfoList(c + 1).Oil)) / maxValue > osg Then
              resultExtList.Add(extendInfoList(c))
            End If
          End If

        Else
          ' The last reading is kept without a test, as is the first.
          resultExtList.Add(extendInfoList(c))
        End If

      Else
        resultExtList.Add(extendInfoList(c))
      End If
      c = c + 1
    Loop

    Return resultExtList
  End Function

  ''' <summary>
  ''' Returns interior readings only; the first and last are never included. A reading is kept when
  ''' it rises after a rise or flat step, falls after a fall or flat step, or is the first flat step
  ''' after a rise or fall. It is dropped when flat after flat or when it reverses direction.
  ''' Example: Oil 10, 11, 11, 11, 10, 12, 13 returns 11, 11, 10.
  ''' </summary>
  Private Function CombinBySystemTime(ByVal extendInfoList As List(Of ClassSendMsg)) As List(Of ClassSendMsg)
    Dim c As Integer = 0
    Dim myOilChangeType As EnumOilChangeType = EnumOilChangeType.无
    Dim combinByTimeExtList As New List(Of ClassSendMsg)

    Do While c < extendInfoList.Count
      If c >= 1 And c < extendInfoList.Count - 1 Then
        ' Same flat-step rule as Filter: steps under about 0.01 in magnitude give s = 0.
        Dim s As Integer = (extendInfoList(c).Oil - extendInfoList(c - 1).Oil) * 1000 \ 10
        Select Case s
          Case 0
            If c = 1 Then
              myOilChangeType = EnumOilChangeType.稳定
            End If
            Select Case myOilChangeType
              Case EnumOilChangeType.增加
                combinByTimeExtList.Add(extendInfoList(c))
              Case EnumOilChangeType.减少
                combinByTimeExtList.Add(extendInfoList(c))
              Case EnumOilChangeType.稳定
            End Select
            myOilChangeType = EnumOilChangeType.稳定
          Case Is < 0
            If c = 1 Then
              myOilChangeType = EnumOilChangeType.减少
            End If
            Select Case myOilChangeType
              Case EnumOilChangeType.增加
              Case EnumOilChangeType.减少
                combinByTimeExtList.Add(extendInfoList(c))
              Case EnumOilChangeType.稳定
                combinByTimeExtList.Add(extendInfoList(c))
            End Select
            myOilChangeType = EnumOilChangeType.减少
          Case Is > 0
            If c = 1 Then
              myOilChangeType = EnumOilChangeType.增加
            End If
            Select Case myOilChangeType
              Case EnumOilChangeType.增加
                combinByTimeExtList.Add(extendInfoList(c))
              Case EnumOilChangeType.减少
              Case EnumOilChangeType.稳定
                combinByTimeExtList.Add(extendInfoList(c))
            End Select
            myOilChangeType = EnumOilChangeType.增加
        End Select
      End If
      c = c + 1
    Loop

    Return combinByTimeExtList

  End Function


#Region "速度检查"
  ''' <summary>
  ''' 速度过滤,按照信息出现的顺序检测
  ''' 第一个点暂时无法检查(看了数据是对的)
  ''' </summary>
  Public Sub BatchSpeedFilter(ByVal extendInfoList As List(Of ClassSendMsg), ByVal isRun As Boolean, ByVal filterCount As Integer, ByVal oag As Double, ByVal osg As Double)
    Try
      Dim i As Integer = 0

      Dim maxValue As Double = 0
      ' The caller's list is not changed: each filter builds a new list and only this local
      ' reference is reassigned. Filter must run first because it computes the maxValue that the
      ' next two divide by; maxValue starts at 0, so only interior Oil values set it.
      extendInfoList = Filter(extendInfoList, maxValue)
      extendInfoList = FilterJump(extendInfoList, maxValue, oag, osg)
      extendInfoList = FilterByTimeAndValue(extendInfoList, maxValue)


      i = 0
      Dim myOilChangeType As EnumOilChangeType = EnumOilChangeType.无
      Dim preEI As New ClassSendMsg
      ' With an empty result the loop below does nothing, so the placeholder preEI is never passed
      ' to a handler.
      If extendInfoList.Count > 0 Then
        preEI = extendInfoList(0)
      End If

      Do While i < extendInfoList.Count
        If i > 0 Then
          ' preEI holds the previous reading here, so each event compares neighbours. A strict
          ' rise goes to the add handler; an equal or lower value goes to the subtract handler,
          ' where it must still pass oilSubGate.
          If extendInfoList(i).Oil > extendInfoList(i - 1).Oil Then
            Batch_Oil_Add_Normal_Event(preEI, extendInfoList(i))
          Else
            Batch_Oil_SubtractNormal_Event(preEI, extendInfoList(i))
          End If
          preEI = extendInfoList(i)
        End If
        i = i + 1
      Loop
    Catch ex As Exception
      ' An exception stops the loop, so events already raised stay raised and the rest of the list
      ' is not processed.
      My.Application.Log.WriteException(ex, TraceEventType.Critical, "batchSpeedFilter")
    End Try

  End Sub

#End Region

#End Region

End Class
