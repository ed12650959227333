' Detects terminals that report nearly the same position for more than a day. A synchronized
' Hashtable maps each terminal ID to the first message of its current stop. Add either creates
' that entry, replaces it when the terminal has moved, or raises LongTimeNotMovingAlert with the
' first and latest messages and then starts a new stop. The table can be restored from a file and
' saved to one, and the constructor starts a ten-minute timer.
Imports MonitorLib
Imports System.Threading
Imports System.Timers
Imports WindowsControlLibrary.Mapx

''' <summary>
'''     长时间未移动就会发生报警
''' </summary>
<Serializable()>
Public Class ClassLongTimeNotMovingOrNoDataAlert


#Region "文件操作"

    ''' <summary>
    ''' Always returns True. When the file helper returns Nothing, the current table is kept
    ''' unchanged.
    ''' </summary>
    Public Function ReadMemFileFirstStopHash(ByVal fn As String) As Boolean
        Dim f = ReadMemFile2Hashtable(fn)
        If f IsNot Nothing Then
            firstStopSmHash = f
        End If

        Return True
    End Function

    Public Function GetMemCount() As Integer
        Return firstStopSmHash.Count
    End Function

    Public Function SaveMemFileLastState(ByVal fn As String) As Boolean
        Return SaveMemFileFromHashtable(fn, firstStopSmHash, "SaveMemFileLastState", IO.FileMode.Create)
    End Function
#End Region

    Public Event LongTimeNotMovingAlert(ByVal o As Object, ByVal firstSm As ClassSendMsg, ByVal endSm As ClassSendMsg)
    Private firstStopSmHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    Private WithEvents checkTimer As New System.Timers.Timer

    Public Sub New()
        With checkTimer
            .Interval = 1000 * 60 * 10
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Removing an ID that is not present does nothing. After a removal, the terminal's next valid
    ''' fix starts a new stop.
    ''' </summary>
    Public Sub RemoveTid(ByVal tid As String)
        firstStopSmHash.Remove(tid)
    End Sub

    Public Sub Add(ByVal sm As ClassSendMsg)
        Try
            ' Only fixes marked 高精度 or 粗精度 are used; any other validity value leaves the table
            ' untouched.
            If sm.IsValideGpsInfo <> EnumIsValideGps.高精度 And sm.IsValideGpsInfo <> EnumIsValideGps.粗精度 Then
                Exit Sub
            End If
            Dim firstSm As ClassSendMsg
            If Not firstStopSmHash.Contains(sm.MyTerminalID) Then
                firstStopSmHash.Add(sm.MyTerminalID, sm)
            Else
                firstSm = firstStopSmHash(sm.MyTerminalID)
                Dim disRandom As Double
                disRandom = 1.0
                ' A coarse stored fix doubles the movement threshold from 1 to 2, so a GetDistance
                ' result of 1.5 then still counts as standing still.
                If firstSm.IsValideGpsInfo = EnumIsValideGps.粗精度 Then
                    disRandom = 2
                End If
                Dim distance As Double = GetDistance(firstSm.MyRecLongtitude, firstSm.MyRecLatitude, sm.MyRecLongtitude, sm.MyRecLatitude)

                If distance > disRandom Then
                    firstStopSmHash(sm.MyTerminalID) = sm
                Else
                    '大于24小时后还不移动的,就产生报警
                    If DateDiff(DateInterval.Hour, firstSm.MyRecDate, sm.MyRecDate) > 24 Then
                        ' DateDiff counts hour boundaries crossed. From 08:00 to 09:00 the next
                        ' day gives 25 and raises the alert, while 08:00 to 08:59 the next day
                        ' gives 24 and does not.
                        RaiseEvent LongTimeNotMovingAlert(Me, firstSm, sm)

                        ' Replacing the entry with the latest message starts a new window, so a
                        ' terminal that stays put alerts about once a day rather than on every
                        ' fix.
                        firstStopSmHash(sm.MyTerminalID) = sm
                    Else

                    End If

                End If

            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassLongTimeNotMovingAlert_Add")
        End Try
    End Sub

End Class
