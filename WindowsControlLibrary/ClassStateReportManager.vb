' Keeps the newest message per terminal and fans each position, acknowledgement, command-ack or
' alert message out to the ACC, load-on and not-moving/no-data helpers. It also keeps a monthly
' data-usage total and an oil-level baseline, which can be written to a database. Add is the entry
' point. Sync, driven by the timer that StartSendTimer starts, scans the stored messages for
' silent terminals and raises timeout and no-data events. Most helper events are raised again
' unchanged. All tables persist through SaveCurrentData and ReadCurrentData, so ReadCurrentData
' belongs before Add and the timer begin.
Imports System.Threading
<Serializable()>
Public Class ClassStateReportManager
   ''' <summary>
   ''' Terminal ID to the stored clone of that terminal's newest accepted message; it is the
   ''' "previous" message for usage, position carry-forward and the ACC and load-on helpers.
   ''' </summary>
   Dim lastSendMsgHash As Hashtable = Hashtable.Synchronized(New Hashtable)
   ''' <summary>
   ''' Terminal ID to the last message whose oil reading was accepted as a change; new readings are
   ''' compared against it, not against the newest message.
   ''' </summary>
   Dim oilSendMsgHash As Hashtable = Hashtable.Synchronized(New Hashtable)
   ''' <summary>
   ''' Its TimeArrial event starts the daily ACC report over every stored terminal.
   ''' </summary>
   Private WithEvents excuteDailyReportOnDate As New ClassExcuteOnDate(23, 50, 1, Nothing)
   Private WithEvents accReport As New ClassACCReportManager(False)
   Private WithEvents loadonReport As New ClassLoadOnReportManager(False)
   Private WithEvents longTimeNotMovingOrNoDataAlert As New ClassLongTimeNotMovingOrNoDataAlert
   Private writeOilDb As ClassWriteOilDB
   Private dataBaseStr As String = ""

   ''' <summary>
   ''' Minimum absolute oil difference that counts as a change; the constructor always overwrites
   ''' this default.
   ''' </summary>
   Private _oilChangeGate As Double = 0.01

   Private _enableWriteDB As Boolean
   Public Event DataUsageChange(ByVal sender As Object, ByVal preSm As ClassSendMsg, ByVal curSm As ClassSendMsg)
   Public Event LongTimeNoDataAlert(ByVal o As Object, ByVal startSM As ClassSendMsg)
   ''' <summary>
   ''' writeOilDb exists only when enableWriteDB is True; Add checks _enableWriteDB before touching
   ''' it, so it stays Nothing otherwise.
   ''' </summary>
   Public Sub New(ByVal dbStr As String, ByVal oilChangeGate As Double, ByVal enableWriteDB As Boolean)
      Me.dataBaseStr = dbStr
      _oilChangeGate = oilChangeGate
      _enableWriteDB = enableWriteDB
      If enableWriteDB Then
         writeOilDb = New ClassWriteOilDB(60000, Me.dataBaseStr)
      End If
   End Sub

   ''' <summary>
   ''' Diagnostic counts of the stored tables, also written to the log by SaveCurrentData.
   ''' </summary>
   Public Function GetMemCount() As String
      Dim str As String = "lastSendMsgHash.Count:{0}, Me.loadonReport.GetMemCount:{1}, Me.accReport.GetMemCount:{2},notMoveMemCount:{3}"
      str = String.Format(str, lastSendMsgHash.Count, loadonReport.GetMemCount, accReport.GetMemCount, longTimeNotMovingOrNoDataAlert.GetMemCount)
      Return str
   End Function

   ''' <summary>
   ''' Drops the terminal from every table, so its next message is treated as a first message again.
   ''' NoDataAlertTable is used because the alert table may be Nothing after deserialization.
   ''' </summary>
   Public Sub Remove(ByVal tid As String)
      lastSendMsgHash.Remove(tid)
      accReport.Remove(tid)
      loadonReport.Remove(tid)
      longTimeNotMovingOrNoDataAlert.RemoveTid(tid)
      oilSendMsgHash.Remove(tid)
      NoDataAlertTable.Remove(tid)
   End Sub

   ''' <summary>
   ''' Returns the stored object itself, or Nothing for an unknown terminal, since Hashtable.Item
   ''' gives Nothing for a missing key.
   ''' </summary>
   Public Function GetSendMsg(ByVal tid As String) As ClassSendMsg
      Return lastSendMsgHash.Item(tid)
   End Function

   ''' <summary>
   ''' Hours of silence before a no-data alert; StartSendTimer replaces this value.
   ''' </summary>
   Dim _longTimeNotMovingAlertInterval As Integer = 4
   ''' <summary>
   ''' Each path pairs one table with one Save and Read call; all files sit in the application
   ''' directory.
   ''' </summary>
   Dim lastStateFile As String = My.Application.Info.DirectoryPath & "\lastStateFile.mem"
   Dim accLastStateFile As String = My.Application.Info.DirectoryPath & "\accLastStateFile.mem"
   Dim accTodayFirstFile As String = My.Application.Info.DirectoryPath & "\accTodayFirstFile.mem"
   Dim accCounterFile As String = My.Application.Info.DirectoryPath & "\accCounterFile.mem"

   Dim loadonReportFile As String = My.Application.Info.DirectoryPath & "\loadonReportFile.mem"

   Dim workStateReportFile As String = My.Application.Info.DirectoryPath & "\workStateReportFile.mem"
   Dim oilReportMemFile As String = My.Application.Info.DirectoryPath & "\oilReport.mem"

   Dim longTimeNoDataNotMovingFile As String = My.Application.Info.DirectoryPath & "\notMovingNoDataFile.mem"

   ''' <summary>
   ''' Always returns True, including after logged exceptions, so the result carries no success
   ''' information. The caller's sm receives the derived ACC, load-on and usage fields.
   ''' </summary>
   Public Function Add(ByVal sm As ClassSendMsg, ByVal msgLen As Int16) As Boolean
      Debug.Assert(sm IsNot Nothing, "ClassStateReportManager.Add")
      Try

         ' Any other protocol returns at once and changes no state.
         Select Case sm.MyProtocolNo
            Case AckInfo.RecIntervalPosition, AckInfo.RecAckPosition, AckInfo.RecAckCmd, _
               AckInfo.RecAlert
               ' All stored state uses the clone; only the derived fields are copied back to sm.
               Dim tmpSm As ClassSendMsg = sm.Clone
               ' A future receive date is clamped to now, so it cannot block later messages
               ' through the date check or hide silence in Sync.
               If tmpSm.MyRecDate > Now() Then
                  tmpSm.MyRecDate = Now
               End If

               ' First message for a terminal: it is stored, and the ACC helper gets Nothing as
               ' the previous message. No data usage is computed.
               If Not lastSendMsgHash.ContainsKey(tmpSm.MyTerminalID) Then
                  Try

                     lastSendMsgHash.Add(tmpSm.MyTerminalID, tmpSm)

                     accReport.Add(tmpSm, Nothing, 0)
                     sm.LastAccStateTime = tmpSm.LastAccStateTime
                     sm.CurAccStateTime = tmpSm.CurAccStateTime

                     sm.LastLoadOnTime = tmpSm.LastLoadOnTime
                     sm.CurLoadOnTime = tmpSm.CurLoadOnTime
                     loadonReport.Add(tmpSm)


                     longTimeNotMovingOrNoDataAlert.Add(tmpSm)

                     ' oilSendMsgHash may already hold an entry restored by ReadCurrentData;
                     ' either way this message becomes the oil baseline.
                     Dim tmpOilSm As ClassSendMsg = oilSendMsgHash(tmpSm.MyTerminalID)
                     If tmpOilSm Is Nothing Then
                        oilSendMsgHash.Add(tmpSm.MyTerminalID, tmpSm)
                     Else
                        oilSendMsgHash(tmpSm.MyTerminalID) = tmpSm
                     End If
                  Catch ex As Exception
                     My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassStateReportManager_Add22" & ex.StackTrace)
                  End Try

               Else

                  Try

                     Dim preTmp As ClassSendMsg = lastSendMsgHash.Item(tmpSm.MyTerminalID)

                     If preTmp IsNot Nothing Then

                        ' A position of exactly 0,0 takes the previous stored coordinates, so the
                        ' stored entry keeps the last known position.
                        If tmpSm.MyRecLongtitude = 0 And tmpSm.MyRecLatitude = 0 Then
                           tmpSm.MyRecLongtitude = preTmp.MyRecLongtitude
                           tmpSm.MyRecLatitude = preTmp.MyRecLatitude
                        End If

                     End If

                     ' Usage is worked out only for a message at least as new as the stored one;
                     ' an older message never replaces the stored one.
                     If tmpSm.MyRecDate >= preTmp.MyRecDate Then BatchDataUsage(tmpSm, preTmp, tmpSm, msgLen)

                     ' A message older than the stored one falls to the Else branch and changes
                     ' nothing.
                     If tmpSm.MyRecDate >= preTmp.MyRecDate Then
                        accReport.Add(tmpSm, preTmp, 0)
                        sm.LastAccStateTime = tmpSm.LastAccStateTime
                        sm.CurAccStateTime = tmpSm.CurAccStateTime

                        sm.LastLoadOnTime = tmpSm.LastLoadOnTime
                        sm.CurLoadOnTime = tmpSm.CurLoadOnTime

                        sm.DataUsage = tmpSm.DataUsage
                        loadonReport.Add(tmpSm)
                        longTimeNotMovingOrNoDataAlert.Add(tmpSm)
                        lastSendMsgHash.Item(tmpSm.MyTerminalID) = tmpSm


                        Dim tmpOilSm As ClassSendMsg = oilSendMsgHash(tmpSm.MyTerminalID)
                        If Not tmpOilSm Is Nothing Then
                           ' Example with gate 0.01 and baseline 12.50: 12.505 differs by 0.005
                           ' and is ignored; 12.52 differs by 0.02 and becomes the new baseline,
                           ' queued for the database when enabled. A reading of 0 never becomes
                           ' the baseline.
                           If Math.Abs(tmpSm.Oil - tmpOilSm.Oil) > _oilChangeGate And tmpSm.Oil <> 0 Then
                              oilSendMsgHash.Remove(tmpSm.MyTerminalID)
                              oilSendMsgHash.Add(tmpSm.MyTerminalID, tmpSm)
                              If _enableWriteDB Then
                                 writeOilDb.Add(tmpSm)
                              End If

                           End If
                        End If

                        Return True
                     Else
                        Return True

                     End If

                  Catch ex As Exception
                     My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassStateReportManager_Add11" & ex.StackTrace)
                  End Try
               End If
               Exit Select
            Case Else
               Return True
         End Select
      Catch ex As Exception
         My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassStateReportManager_Add" & ex.StackTrace)
         Return True
      End Try
      Return True
   End Function

   ''' <summary>
   ''' Keeps a running total of message lengths per month. Add passes the same object as sm and
   ''' curTmpSm. Example: previous total 1000 and msgLen 50 give 1050 in the same month, but only 50
   ''' after a month change.
   ''' </summary>
   Public Sub BatchDataUsage(ByVal sm As ClassSendMsg, ByVal preTmp As ClassSendMsg, ByVal curTmpSm As ClassSendMsg, ByVal msgLen As ULong)
      Dim tmpDataUsage As ULong
      Try
         ' Only the month number is compared.
         If sm.MyRecDate.Month <> preTmp.MyRecDate.Month Then
            ' Raised before the reset, so handlers still see preTmp's total for the closing month.
            RaiseEvent DataUsageChange(sm, preTmp, curTmpSm)
            sm.DataUsage = msgLen
            curTmpSm.DataUsage = msgLen

         Else
            tmpDataUsage = preTmp.DataUsage + msgLen
            sm.DataUsage = tmpDataUsage
            curTmpSm.DataUsage = tmpDataUsage
         End If

      Catch ex As Exception
         My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchDataUsage")
      End Try

   End Sub

   Public Event LongTimeNotMovingAlert(ByVal o As Object, ByVal firstSm As ClassSendMsg, ByVal endSm As ClassSendMsg)

   ''' <summary>
   ''' Not serialized; StartSendTimer has to run again after the object is restored.
   ''' </summary>
   <NonSerialized()>
   Dim WithEvents sendTimer As New Timers.Timer

   ' Time of the last no-data alert per terminal; kept apart from the stored receive date.
   <NonSerialized()>
   Dim noDataAlertHash As Hashtable = Hashtable.Synchronized(New Hashtable)

   ''' <summary>
   ''' A NonSerialized field is Nothing after binary deserialization because field initializers do
   ''' not run then, so the table is recreated lazily here.
   ''' </summary>
   Private Function NoDataAlertTable() As Hashtable
      If noDataAlertHash Is Nothing Then
         noDataAlertHash = Hashtable.Synchronized(New Hashtable)
      End If
      Return noDataAlertHash
   End Function
   ''' <summary>
   ''' chkInterval is in milliseconds; any value under 1000 becomes 60000, so 500 gives a one-minute
   ''' check. longTimeNotMovingInterval is in hours and is read by Sync.
   ''' </summary>
   Public Sub StartSendTimer(ByVal chkInterval As Integer, ByVal longTimeNotMovingInterval As Integer)
      Try
         With sendTimer
            _longTimeNotMovingAlertInterval = longTimeNotMovingInterval
            If chkInterval < 1000 Then
               .Interval = 1000 * 60
            Else
               .Interval = chkInterval
            End If

            .Start()
         End With
      Catch ex As Exception
         My.Application.Log.WriteException(ex, TraceEventType.Critical, "StartSendTimer")
      End Try

   End Sub

   Public Event terminalTimeOut(ByVal sender As Object, ByVal sm As ClassSendMsg)

   ''' <summary>
   ''' Each file is overwritten through FileMode.Create. An exception stops the remaining saves and
   ''' is only logged. The no-data alert times are not saved.
   ''' </summary>
   Public Sub SaveCurrentData()
      Try
         My.Application.Log.WriteEntry("正在保存状态数据，共：" & GetMemCount)
         ModulePublicFunction.SaveMemFileFromHashtable(Me.lastStateFile, Me.lastSendMsgHash, "SaveCurrentData_lastSendMsgHash", IO.FileMode.Create)
         accReport.SaveMemFileLastState(Me.accLastStateFile)
         accReport.SaveMemFileTodayFirst(Me.accTodayFirstFile)
         accReport.SaveWorkStateFile(Me.workStateReportFile)
         loadonReport.SaveMemFile(Me.loadonReportFile)

         longTimeNotMovingOrNoDataAlert.SaveMemFileLastState(Me.longTimeNoDataNotMovingFile)

         ModulePublicFunction.SaveMemFileFromHashtable(Me.oilReportMemFile, Me.oilSendMsgHash, "oilReportMemFile", IO.FileMode.Create)
         My.Application.Log.WriteEntry("状态数据保存完成")
      Catch ex As Exception
         My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveCurrentData")
      End Try

   End Sub

   ''' <summary>
   ''' A table reader that returns Nothing keeps the current table. Whatever table the reader
   ''' returns replaces the field as it is.
   ''' </summary>
   Public Sub ReadCurrentData()
      Try
         My.Application.Log.WriteEntry("正在读取状态数据")
         Dim tmpHash As Hashtable = ModulePublicFunction.ReadMemFile2Hashtable(Me.lastStateFile)
         If tmpHash IsNot Nothing Then
            Me.lastSendMsgHash = tmpHash
         End If

         accReport.ReadMemFileLastState(Me.accLastStateFile)

         accReport.ReadMemFileTodayFirst(Me.accTodayFirstFile)

         accReport.ReadMemFileWorkState(Me.workStateReportFile)

         loadonReport.ReadMemFile(Me.loadonReportFile)


         longTimeNotMovingOrNoDataAlert.ReadMemFileFirstStopHash(Me.longTimeNoDataNotMovingFile)

         Dim tmpOilHash As Hashtable = ModulePublicFunction.ReadMemFile2Hashtable(Me.oilReportMemFile)
         If tmpOilHash IsNot Nothing Then
            Me.oilSendMsgHash = tmpOilHash
         End If
         My.Application.Log.WriteEntry("状态数据读取完成")

      Catch ex As Exception
         My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadCurrentData")
      End Try
   End Sub

   ''' <summary>
   ''' Logs every stored message with the current time.
   ''' </summary>
   Public Sub PrintConent()
      For Each de As DictionaryEntry In Me.lastSendMsgHash
         Dim tmpSm As ClassSendMsg = de.Value
         My.Application.Log.WriteEntry("内存内容:" & tmpSm.ToString & Now.ToString)
      Next
   End Sub

   Public Event recDailyReport(ByVal sender As Object, ByVal dailyDistance As Double, ByVal dailyAccCount As Integer, ByVal dailyDataUsage As Double, ByVal preTmpSm As ClassSendMsg, ByVal curTmpSm As ClassSendMsg)
   Public Event accReportWorkState(ByVal o As Object, ByVal cur As ClassExtendInfoReport)
   Private Sub sendTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles sendTimer.Elapsed
      Sync()

   End Sub

   ''' <summary>
   ''' Enumerates a clone under the lock, so entries that Add writes during the scan cannot break
   ''' the loop.
   ''' </summary>
   Public Sub Sync()
      Try
         SyncLock Me.lastSendMsgHash
            Dim tmpHash As Hashtable = Me.lastSendMsgHash.Clone
            For Each de As DictionaryEntry In tmpHash

               Dim tmpSm As ClassSendMsg = de.Value

               ' Silence is measured from the later of the last receive date and the last no-data
               ' alert.
               Dim silentSince As Date = tmpSm.MyRecDate
               Dim lastAlert As Object = NoDataAlertTable.Item(tmpSm.MyTerminalID)
               If lastAlert IsNot Nothing AndAlso CDate(lastAlert) > silentSince Then
                  silentSince = CDate(lastAlert)
               End If

               ' DateDiff counts boundaries crossed: from 08:00:59 to 08:11:00 it gives 11
               ' minutes, although only about 10 have passed. The timeout repeats on every tick
               ' until a message or alert resets silentSince.
               If DateDiff(DateInterval.Minute, silentSince, Now) > 10 Then
                  RaiseEvent terminalTimeOut(Me, tmpSm)
               End If


               ' With an interval of 4 and a last message at 08:00, DateDiff gives 4 at 12:59 and
               ' 5 at 13:00, so the alert fires at 13:00 and again at 18:00 if the terminal stays
               ' silent.
               If DateDiff(DateInterval.Hour, silentSince, Now) > Me._longTimeNotMovingAlertInterval Then
                  ' The alert time is kept apart from the stored receive date. The no-data alert
                  ' repeats only after another full interval, and the 10-minute timeout stops
                  ' firing until 10 minutes later.
                  NoDataAlertTable.Item(tmpSm.MyTerminalID) = Now
                  ' The alert carries a clone stamped with now; the stored message and its receive
                  ' date stay unchanged.
                  Dim alertSm As ClassSendMsg = tmpSm.Clone
                  alertSm.MyRecDate = Now
                  RaiseEvent LongTimeNoDataAlert(Me, alertSm)
               End If

            Next
            tmpHash = Nothing

         End SyncLock
      Catch ex As Exception
         My.Application.Log.WriteException(ex, TraceEventType.Critical, "sendTimer_Elapsed")

      End Try

   End Sub
   ''' <summary>
   ''' The helper events below are raised again with their arguments unchanged.
   ''' </summary>
   Private Sub accReport_recDailyReport(ByVal sender As Object, ByVal dailyDistance As Double, ByVal dailyAccCount As Integer, ByVal dailyDataUsage As Double, ByVal preTmpSm As ClassSendMsg, ByVal curTmpSm As ClassSendMsg) Handles accReport.recDailyReport
      RaiseEvent recDailyReport(sender, dailyDistance, dailyAccCount, dailyDataUsage, preTmpSm, curTmpSm)

   End Sub


   Private Sub accReport_workStateEvent(ByVal o As Object, ByVal cur As ClassExtendInfoReport) Handles accReport.workStateEvent
      RaiseEvent accReportWorkState(o, cur)
   End Sub
   Private Sub longTimeNotMovingOrNoDataAlert_LongTimeNotMovingAlert(ByVal o As Object, ByVal firstSm As ClassSendMsg, ByVal endSm As ClassSendMsg) Handles longTimeNotMovingOrNoDataAlert.LongTimeNotMovingAlert
      RaiseEvent LongTimeNotMovingAlert(o, firstSm, endSm)
   End Sub
   ''' <summary>
   ''' Passes the live terminal table, not a copy, to the daily report batch.
   ''' </summary>
   Private Sub excuteDailyReportOnDate_TimeArrial(ByVal o As Object, ByVal tag As Object) Handles excuteDailyReportOnDate.TimeArrial
      accReport.BatchExcuteDailyReportOnDate(lastSendMsgHash)
   End Sub
   Public Event loadonStateChange(ByVal sender As Object, ByVal preSm As ClassSendMsg, ByVal curSm As ClassSendMsg)
   Private Sub loadonReport_loadOnStateChange(ByVal sender As Object, ByVal preSm As ClassSendMsg, ByVal curSm As ClassSendMsg) Handles loadonReport.loadOnStateChange
      RaiseEvent loadonStateChange(sender, preSm, curSm)
   End Sub
End Class
