''' <summary>
''' Property holder that pairs a vehicle and a point with a zone entry time, an action and a sort
''' index.
''' </summary>
Public Class SortTableInfo
    Public Property Vehiclesn() As Integer
    Public Property VehicleNO() As String
    Public Property Pointsn() As Integer
    Public Property PtName() As String
    Public Property InZoneTime() As Date
    Public Property VAction() As SortTableAction
    Public Property SortIndex() As Integer
End Class
