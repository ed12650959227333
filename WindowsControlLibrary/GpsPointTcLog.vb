''' <summary>
''' Defines two text records. ClassGpsPointTcLog is a comma-separated line of seven fields saying
''' whether a vehicle is in or out of a named point, with a time-out flag and a total time.
''' ClassGpsPointTcForBatch joins a terminal ID, a ClassGpsPointTC line, a status byte and two
''' ClassSendMsg texts with "|". Its FromStr splits on "|" and hands each piece to the nested
''' object's own FromStr, so the comma-separated ClassGpsPointTC line stays one field.
''' </summary>
Public Class ClassGpsPointTcLog
    Public Property VehicleNo As String
    Public Property CurrentTime As Date
    Public Property InOrOut As EnumIsPointInRadius
    Public Property PointName As String
    Public Property LogSn As Integer
    Public Property TotalTime As Integer
    Public Property IsTimeOut As EnumIsTimeOut
    ''' <summary>
    ''' &lt;VehicleNo&gt;,&lt;LogSn&gt;,&lt;currentTime&gt;,&lt;varInOfPoint&gt;,&lt;varIsOverTime&gt;,&lt;PointName&gt;,&lt;TotalTime&gt;
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            ' Enums are written as their Byte numbers, so an InOrOut with underlying value 1
            ' appears as "1".
            Dim varInOfPoint As Byte = CType(.InOrOut, Byte)
            Dim varIsOverTime As Byte = CType(.IsTimeOut, Byte)
            ' CurrentTime goes through the default Date-to-string conversion, which follows the
            ' current culture.
            Return .VehicleNo & "," & .LogSn & "," & .CurrentTime & "," & varInOfPoint & "," & varIsOverTime & "," & .PointName & "," & .TotalTime
        End With
    End Function

    Public Function ToStringUtc() As String
        With Me
            Dim varInOfPoint As Byte = CType(.InOrOut, Byte)
            Dim varIsOverTime As Byte = CType(.IsTimeOut, Byte)
            ' Same field order as ToString; only the time differs, going through ConvertDateToUtc.
            Return .VehicleNo & "," & .LogSn & "," & ConvertDateToUtc(.CurrentTime) & "," & varInOfPoint & "," & varIsOverTime & "," & .PointName & "," & .TotalTime
        End With
    End Function
    Public Sub FromStr(ByVal myStr() As String)
        ' This check sits before the Try, so fewer than 7 entries leave every property unchanged.
        If myStr.Length < 7 Then Exit Sub
        Dim elemtCount As Integer
        Try
            With Me
                elemtCount = 0
                .VehicleNo = myStr(elemtCount)
                elemtCount += 1
                .LogSn = myStr(elemtCount)
                elemtCount += 1
                ' The text is converted implicitly as a date, with no GetDateFromUtc fallback as
                ' in ClassGpsPointTC.FromStr.
                .CurrentTime = myStr(elemtCount)
                elemtCount += 1
                ' Text becomes a Byte and then the enum, the reverse of ToString.
                .InOrOut = CType(myStr(elemtCount), Byte)
                elemtCount += 1
                .IsTimeOut = CType(myStr(elemtCount), Byte)
                elemtCount += 1
                .PointName = myStr(elemtCount)
                elemtCount += 1
                .TotalTime = myStr(elemtCount)
                
            End With
        Catch ex As Exception
            ' Only logs; properties set before the failure keep their new values.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "fromstr")
        End Try
    End Sub
End Class
'//////////////////////'
' Function:ClassGpsPointTcForBatch  '
'<tid>|<CurrentTc.ToString>|<CurrentStatus>|<StartSm.ToString>|<EndSm.ToString> '
'//////////////////////'
''' <summary>
''' GpsPointTcList is never written by ToString or read by FromStr.
''' </summary>
Public Class ClassGpsPointTcForBatch
    Public Property CurrentStatus As EnumIsPointInRadius
    ''' <summary>
    ''' Created with New so FromStr can fill these nested objects in place.
    ''' </summary>
    Public Property StartSm As New ClassSendMsg
    Public Property EndSm As New ClassSendMsg
    Public Property GpsPointTcList As New List(Of ClassGpsPointTC)
    Public Property CurrentTc As New ClassGpsPointTC
    Public Property Tid As String

    ''' <summary>
    ''' &lt;Tid&gt;|&lt;CurrentTc.ToString&gt;|&lt;CurrentStatus&gt;|&lt;StartSm.ToString&gt;|&lt;EndSm.ToString&gt;
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Dim varCurrentStatus As Byte = CType(.CurrentStatus, Byte)
            Return .Tid & "|" & .CurrentTc.ToString & "|" & varCurrentStatus & "|" & .StartSm.ToString & "|" & .EndSm.ToString
        End With
    End Function
    Public Sub FromStr(ByVal myStr As String)
        Dim strarr() As String = myStr.Split("|")
        Call FromStr(strarr)
    End Sub
    Public Sub FromStr(ByVal myStr() As String)
        If myStr.Length < 5 Then Exit Sub
        Dim elemtCount As Integer
        Try
            With Me
                elemtCount = 0
                .Tid = myStr(elemtCount)
                elemtCount += 1
                ' CurrentTc splits this piece on commas itself, and its own Try catches its parse
                ' failures, so they never reach the Catch here.
                .CurrentTc.FromStr(myStr(elemtCount))
                elemtCount += 1
                .CurrentStatus = CType(myStr(elemtCount), Byte)
                elemtCount += 1
                .StartSm.FromStr(myStr(elemtCount))
                elemtCount += 1
                .EndSm.FromStr(myStr(elemtCount))
            End With
        Catch ex As Exception
            ' Tid is cleared and the failure logged; nested objects keep whatever they already
            ' parsed.
            Tid = String.Empty
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FromStr")
        End Try
    End Sub
End Class
