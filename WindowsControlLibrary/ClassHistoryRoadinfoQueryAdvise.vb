' Groups the road records for one departure and destination pair into five slots named for least
' and longest time, least and longest distance, and an advised trip. Each slot starts as a new
' ClassHistoryRoadInfo, so none of them begins as Nothing.
Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web.Script.Serialization


Public Class ClassHistoryRoadinfoQueryAdvise
    Public Property destination As String
    Public Property departure As String
    Public Property timeLeast As ClassHistoryRoadInfo = New ClassHistoryRoadInfo
    Public Property timeLongest As ClassHistoryRoadInfo = New ClassHistoryRoadInfo
    Public Property distanceLeast As ClassHistoryRoadInfo = New ClassHistoryRoadInfo
    Public Property distanceLongest As ClassHistoryRoadInfo = New ClassHistoryRoadInfo
    Public Property advise As ClassHistoryRoadInfo = New ClassHistoryRoadInfo
End Class
