' Plain property holders for track recorder data blocks. They cover a stop time with its
' speed-and-status samples, vehicle VIN, plate and type, driver code and ID, one driver's
' over-time period, and mileage and speed at a given time. SpeedAndStatus starts as an empty list,
' ready for Add.
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
Public Class ClassTrackRecorderIssueDataBlock
    Public Property StopTime As Date
    Public Property SpeedAndStatus As New List(Of ClassTrackRecorderIssueDataBlockBasic)

End Class
Public Class ClassTrackRecorderVINVnoVtype
    Public Property Vin As String
    Public Property Vno As String
    Public Property VNoType As String
End Class
Public Class ClassTrackRecorderDriverCodeDataBlock
    Public Property DriverCode As String
    Public Property DriverID As String
End Class

Public Class ClassTrackRecorderSingleDriverOverTime
    Public Property DriverID As String
    Public Property StartTime As Date
    Public Property EndTime As Date

End Class
Public Class ClassTrackRecorderMileDataBloack
    Public Property Mile As Single
    Public Property CurrentTime As Date
End Class

Public Class ClassTrackRecorderSpeedBlock
    Public Property CurrentSpeed As Byte
    Public Property CurrentTime As Date
End Class
End Namespace
