''' <summary>
''' Holds one driver work-state record with identity, position and sensor readings, and converts it
''' to and from one comma-separated text line. ToString writes sixteen fields in a fixed order. The
''' array overload of FromString reads them back by position in that same order, so the two must
''' change together. The string and offset overloads only build an array and pass it to the array
''' overload, which does all parsing and reports success as a Boolean.
''' </summary>
Public Class ClassDriverWorkLog
    Property simNo As String
    Property groupName As String
    Property oil As Double
    Property mile As Double
    Property speed As Short
    Property weight As Double
    Property temp As Double
    Property tag As String = ""
    Property lat As Double
    Property lng As Double
    Property DriverName As String
    Property VehicleNo As String
    Property workState As EnumDriverWorkState
    Property createDate As DateTime = Now
    Property driverID As Integer = -1
    Property logID As Integer
    Property terminalid As String = ""
    Property addr As String = ""

    Sub New()
        DriverName = ""
        terminalid = ""
        VehicleNo = ""
        addr = ""
        groupName = ""
    End Sub

    Public Overrides Function ToString() As String
        With Me
            ' The enum is written as its Byte value and speed as an Integer, so both come back
            ' through FromString as plain numbers.
            Return .createDate & "," & .driverID & "," & .DriverName & "," & .logID & "," & .VehicleNo & "," & CType(
                .workState, Byte) & "," & Me.lng & "," & Me.lat & "," & Me.terminalid & "," & .tag & "," & .temp & "," & .mile & "," & .oil & "," &
                   CType(.speed, Integer) & "," & .weight & "," & .addr
        End With
    End Function

    Public Function FromString(recStr As String()) As Boolean
        Try
            ' Only six fields are checked here. A record with 6 to 15 fields runs past the end of
            ' the array, is caught below and returns False, and the fields set before that point
            ' stay overwritten.
            If recStr.Length < 6 Then Return False

            Dim i As Integer = 0
            With Me

                ' Each field relies on implicit VB conversion from text, so an unparsable date or
                ' number throws and goes to the Catch.
                .createDate = CType(recStr(i), Date)
                i += 1
                .driverID = recStr(i)
                i += 1
                .DriverName = recStr(i)
                i += 1
                .logID = recStr(i)
                i += 1
                .VehicleNo = recStr(i)
                i += 1
                .workState = CType(recStr(i), EnumDriverWorkState)
                i += 1
                .lng = recStr(i)
                i += 1
                .lat = recStr(i)
                i += 1
                .terminalid = recStr(i)
                i += 1
                .tag = recStr(i)
                i += 1
                .temp = recStr(i)
                i += 1
                .mile = recStr(i)
                i += 1
                .oil = recStr(i)
                i += 1
                .speed = recStr(i)
                i += 1
                .weight = recStr(i)
                i += 1
                .addr = recStr(i)
            End With
            Return True

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCDWLFromString")
        End Try
        Return False
    End Function

    Public Function FromString(recstr As String) As Boolean
        Dim tempsplit As String() = recstr.Split(","c)
        Return fromString(tempsplit)
    End Function

    Public Function FromString(recStr As String(), startIndex As Integer) As Boolean
        If startIndex >= recStr.Length Then Return False
        ' Copies the tail of the array starting at startIndex; for example, length 20 and
        ' startIndex 4 gives a 16-element copy of items 4 to 19.
        Dim tempsplit(recStr.Length - startIndex - 1) As String
        Array.Copy(recStr, startIndex, tempsplit, 0, tempsplit.Length)
        Return fromString(tempsplit)
    End Function

End Class
