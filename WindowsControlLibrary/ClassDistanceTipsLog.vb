''' <summary>
''' Log record of a distance tip for one vehicle and terminal; batchTime defaults to the moment of
''' creation.
''' </summary>
Public Class ClassDistanceTipsLog
    Public Property vehicleNo As String
    Public Property terminalID As String
    Public Property batchTime As Date = Now
    Public Property displayInfo As String
    Public Property basicDistance As Double
    Public Property oprState As WindowsControlLibrary.EnumDatabaseOprState
End Class
