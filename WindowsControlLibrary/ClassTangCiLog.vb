''' <summary>
''' Builds one vehicle position-and-trip log record and turns it into a comma-separated line. FromSm
''' copies the vehicle readings from a ClassSendMsg and takes the zone, order and transport context
''' from its caller. ToString then writes the properties out in a fixed order.
''' </summary>
Public Class ClassTangCiLog
    Public Sub FromSm(ByVal sm As ClassSendMsg, ByVal vsn As Integer, ByVal zoneName As String, ByVal zoneSn As Integer, ByVal zoneState As EnumZoneState, ByVal orderName As String, ByVal orderSn As Integer, ByVal tcName As String, ByVal tcState As EnumTransState)
        With Me
            ' Restamps the record with the time of this call, replacing the default set when the
            ' object was constructed.
            createDate = Now
            mile = sm.Distance
            oil = sm.Oil
            temp = sm.temp
            vehiclesn = vsn
            voltage = Convert.ToDouble(sm.voltage)
            lng = sm.MyRecLongtitude
            lat = sm.MyRecLatitude
            ' logSn, the stations, transDetails, nextStationDis, tag and vno are not touched here
            ' and must be set separately.
            isValid = sm.IsValideGpsInfo
            Me.zoneName = zoneName
            Me.zoneSn = zoneSn
            Me.zoneState = zoneState
            Me.orderSn = orderSn
            Me.OrderName = orderName
            Me.tcName = tcName
            Me.tcState = tcState
        End With
    End Sub
    Public Overrides Function ToString() As String
        ' The enums are narrowed to Byte so their numeric codes appear in the line, and a code
        ' above 255 would overflow.
        Dim ZoneStateValue As Byte = zoneState
        Dim isValidValue As Byte = isValid
        Dim tcStateValue As Byte = tcState
        ' The date is written as UTC milliseconds through ModulePacket, and a tag or string that
        ' is Nothing gives an empty field.
        Return logSn & "," & vehiclesn & "," & ModulePacket.ConvertDateToUtcMs(createDate) & "," & zoneName & "," & ZoneStateValue & "," & zoneSn & "," & mile & "," & oil & "," & temp & "," & voltage & "," & OrderName & "," & orderSn & "," & tcName & "," & lng & "," & lat & "," & isValidValue & "," & tcStateValue & "," & loadStation & "," & unloadStation & "," & transDetails & "," & nextStationDis & "," & tag & "," & vno
    End Function
    Property loadStation As String
    Property unloadStation As String
    Property transDetails As String
    Property nextStationDis As Double
    Property tag As Object
    Property vno As String
    Property tcState As EnumTransState
    Property isValid As EnumIsValideGps
    Property lat As Double
    Property lng As Double
    Property tcName As String
    Property orderSn As Integer
    Property OrderName As String
    Property voltage As Double
    Property temp As Double
    Property oil As Double
    Property mile As Double
    Property zoneSn As Integer
    Property zoneState As EnumZoneState
    Property zoneName As String
    Property createDate As Date = Now
    Property vehiclesn As Integer
    Property logSn As Integer
End Class
