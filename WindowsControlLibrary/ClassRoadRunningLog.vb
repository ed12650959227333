''' <summary>
''' Serializable record pairing a send message with a zone state and zone number.
''' </summary>
<Serializable()>
Public Class ClassRoadRunningLog
    Public Property Sm As ClassSendMsg = New ClassSendMsg
    Public Property ZoneState As EnumZoneState
    Public Property ZoneSn As Integer
End Class
