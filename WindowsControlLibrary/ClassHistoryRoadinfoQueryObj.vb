''' <summary>
''' Carries query results: lists of departures, destinations and road names, plus the matching road
''' records, each list starting empty.
''' </summary>
Public Class ClassHistoryRoadinfoQueryObj
    Public Property destinationList As New List(Of String)
    Public Property departureList As New List(Of String)
    Public Property roadNameList As New List(Of String)
    Public Property historyRoadInfoList As New List(Of ClassHistoryRoadInfo)
End Class
