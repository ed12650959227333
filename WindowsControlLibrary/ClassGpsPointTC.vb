''' <summary>
''' Holds one vehicle's start and end GPS points with names, coordinates, a time limit, a radius and
''' a time window, and converts them to and from a comma-separated line of thirteen fields. ToString
''' and ToStringUtc build the same line, and FromStr reads the fields back in that order, so either
''' line can be fed to FromStr. Sn is neither written nor read.
''' </summary>
Public Class ClassGpsPointTC
    Sub New()
        EndPtName = String.Empty
        StartPtName = String.Empty
        TerminalID = String.Empty
        VehicleNo = String.Empty
        TimeLimite = 0
        ' These defaults remain when FromStr returns early on a short array.
        radius = 50
        With Me
            ' Nothing for a Date is its minimum value, 1/1/0001.
            .startTime = Nothing
            .endTime = Nothing
        End With

    End Sub
    Public Property endTime As Date
    Public Property startTime As Date
    Public Property VehicleSN As Integer
    Public Property TerminalID As String
    Public Property VehicleNo As String
    Public Property StartLng As Single
    Public Property StartLat As Single
    Public Property EndLng As Single
    Public Property EndLat As Single
    Public Property StartPtName As String
    Public Property EndPtName As String
    Public Property Sn As Integer
    Public Property TimeLimite As Integer
    Public Property radius As Integer

    Public Overrides Function ToString() As String
        With Me
            Return .VehicleSN & "," & .TerminalID & "," & .VehicleNo & "," & .StartPtName & "," & .StartLng & "," & .StartLat & "," & .EndPtName & "," & .EndLng & "," & .EndLat & "," & .TimeLimite & "," & .radius & "," & ConvertDateToUtc(startTime) & "," & ConvertDateToUtc(endTime)
        End With
    End Function
    Public Function ToStringUtc() As String
        With Me
            Return .VehicleSN & "," & .TerminalID & "," & .VehicleNo & "," & .StartPtName & "," & .StartLng & "," & .StartLat & "," & .EndPtName & "," & .EndLng & "," & .EndLat & "," & .TimeLimite & "," & .radius & "," & ConvertDateToUtc(startTime) & "," & ConvertDateToUtc(endTime)
        End With
    End Function
    Public Sub FromStr(ByVal myStr As String)
        ' Any comma inside a name or ID shifts every later field.
        Dim strarr() As String = myStr.Split(",")
        Call FromStr(strarr)
    End Sub
    Public Sub FromStr(ByVal myStr() As String)
        Dim elemtCount As Integer
        Try
            ' Fewer than 9 entries return without touching any property. Fields are assigned
            ' through implicit conversions, so text that does not convert throws.
            If myStr.Length < 9 Then Exit Sub
            elemtCount = 0
            With Me
                .VehicleSN = myStr(elemtCount)
                elemtCount += 1
                .TerminalID = myStr(elemtCount)
                elemtCount += 1

                .VehicleNo = myStr(elemtCount)
                elemtCount += 1
                .StartPtName = myStr(elemtCount)
                elemtCount += 1

                .StartLng = myStr(elemtCount)
                elemtCount += 1
                .StartLat = myStr(elemtCount)
                elemtCount += 1

                .EndPtName = myStr(elemtCount)
                elemtCount += 1
                .EndLng = myStr(elemtCount)
                elemtCount += 1
                .EndLat = myStr(elemtCount)
                elemtCount += 1

                .TimeLimite = myStr(elemtCount)
                elemtCount += 1
                .radius = myStr(elemtCount)
                elemtCount += 1
                ' A time is read as date text when IsDate accepts it, otherwise as a number passed
                ' to GetDateFromUtc, so the ConvertDateToUtc form written by ToString is also read
                ' back.
                If IsDate(myStr(elemtCount)) Then
                    .startTime = CDate(myStr(elemtCount))
                Else
                    .startTime = GetDateFromUtc(CLng(myStr(elemtCount)))
                End If

                elemtCount += 1
                If IsDate(myStr(elemtCount)) Then
                    .endTime = CDate(myStr(elemtCount))
                Else
                    .endTime = GetDateFromUtc(CLng(myStr(elemtCount)))
                End If

            End With

        Catch ex As Exception
            ' Only TerminalID is reset. Properties assigned before the failure keep their new
            ' values, and the exception is logged as critical.
            TerminalID = String.Empty
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGpsPointTC_FromStr")
        End Try
    End Sub
End Class
