''' <summary>
''' Holds one day's summary for a terminal. ToString writes twelve fields comma-separated in a fixed
''' order, and FromStr reads an array back in that same order, so the two must change together. The
''' remaining properties are not part of this text form. FromStr returns False when given fewer than
''' twelve entries. Text that a field cannot convert to throws, because each assignment converts
''' implicitly.
''' </summary>
Public Class ClassDailyReport
    Public Property Vno As String
    Public Property terminalid As String
    Public Property totalDistance As Double
    Public Property dayDistance As Double
    Public Property accCount As Integer
    Public Property currentTime As Date
    Public Property longititude As Double
    Public Property latitude As Double
    Public Property endLat As Decimal
    Public Property maxAddr As String
    Public Property maxLat As Decimal
    Public Property maxLng As Decimal
    Public Property endLng As Decimal
    Public Property endDate As Date
    Public Property startAddr As String
    Public Property endAddr As String
    Public Property angle As Single
    Public Property speed As UInt16
    Public Property dataUsage As Double
    Public Property systemTime As Date
    Public Overrides Function ToString() As String
        With Me
            Return String.Format("{0},{1},{2},{3},{4},{5},{6},{7},{8},{9},{10},{11}", .terminalid, .accCount, .angle, .currentTime, .dataUsage, .dayDistance, .latitude, .longititude, .speed, .totalDistance, .systemTime, .Vno)
        End With
    End Function

    Public Function FromStr(ByVal myRecStr() As String) As Boolean
        If myRecStr.Length < 12 Then Return False
        Dim i As Integer = 0
        terminalid = myRecStr(i) : i += 1
        accCount = myRecStr(i) : i += 1
        angle = myRecStr(i) : i += 1
        currentTime = myRecStr(i) : i += 1
        dataUsage = myRecStr(i) : i += 1
        dayDistance = myRecStr(i) : i += 1
        latitude = myRecStr(i) : i += 1
        longititude = myRecStr(i) : i += 1
        speed = myRecStr(i) : i += 1
        totalDistance = myRecStr(i) : i += 1
        systemTime = myRecStr(i) : i += 1
        ' Entries past the twelfth are ignored.
        Vno = myRecStr(i)

        Return True
    End Function
End Class
