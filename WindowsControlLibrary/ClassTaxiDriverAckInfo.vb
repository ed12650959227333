''' <summary>
''' Holds one driver's acknowledgement of a taxi call: position, taxi and vehicle identifiers,
''' driver phone, the caller's phone and source, and the call id. ToString renders every property as
''' name:value pairs on one line.
''' </summary>
Public Class ClassTaxiDriverAckInfo
    Public Property success As Boolean
    Public Property ackLat As Double
    Public Property ackLng As Double
    Public Property callSrc As EnumAccessDeviceType
    Public Property callPhoneNum As String
    Public Property oprState As EnumDatabaseOprState
    Public Property sn As Integer
    Public Property ackTid As String
    Public Property ackVno As String
    Public Property ackDriverPhone As String
    Public Property callId As UShort
    Public Property companyID As String
    ''' <summary>
    ''' Defaults to the moment the object is constructed, not to any time read from elsewhere.
    ''' </summary>
    Public Property createDate As Date = Now

    Public Overrides Function ToString() As String
        With Me
            ToString = String.Format(".ackDriverPhone:{0}, ackLat:{1}, ackLng:{2}, ackTid:{3}, ackVno:{4}, callId:{5}, callPhoneNum:{6}, callSrc:{7}, companyID:{8}, createDate:{9}, oprState:{10}, sn:{11}, success:{12}", .ackDriverPhone, .ackLat, .ackLng, .ackTid, .ackVno, .callId, .callPhoneNum, .callSrc, .companyID, .createDate, .oprState, .sn, .success)
        End With
        Return ToString
    End Function



End Class
