' Holds one transit vehicle row: its sn, project, terminal and vehicle number, with createDate set
' to the moment the object is constructed unless overwritten.
Namespace ZenriRen
Public Class ClassZenrirenTransitVehicle
    Public Property sn As Integer
	Public Property projectName As String
	Public Property terminalId As String
	Public Property vehicleNo As String
	Public Property createDate As Date = Now

    Public Overrides Function ToString() As String
        Return String.Format("createDate:{0}, projectName:{1}, sn:{2}, terminalId:{3}, vehicleNo:{4}", createDate, projectName, sn, terminalId, vehicleNo)
    End Function

End Class
End Namespace
