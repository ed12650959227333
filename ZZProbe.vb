Public Class ClassVehicleInfo
End Class
Public Class ClassInfoPoint
End Class
Public Class ClassTaxiCallCountReport
End Class
Public Class GateCfgGB
End Class
Public Class UserControlSoundPlayer
End Class
Public Class ClassWriteOilDB
Public Sub New(a, b)
End Sub
End Class
Public Class BufferManager
Public Sub New(a, b)
End Sub
End Class
Namespace ZenriRen
Public Class ClassZenriRenDailyReport
End Class
Public Class ClassZenriRenMonthReport
End Class
End Namespace
Namespace GBPlatform
Public Class ClassGBBasicPositionInfo
End Class
Public Class ClassSendMsgToTerminal
End Class
Public Class ClassSendMsgToUpPlatForm
Public Sub New(a, b)
End Sub
End Class
End Namespace
