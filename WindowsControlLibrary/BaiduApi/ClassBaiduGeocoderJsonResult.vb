' Data classes that Newtonsoft.Json fills from the place-search reply in GetBaiduCoord: a response
' with a message, total and status that holds a list of results, each with its own location.
Imports Newtonsoft.Json
Namespace BaiduApi
Public Class ClassBaiduGeocoderJsonResult
    Public Property uid As String
    Public Property detail As String
    Public Property telephone As String
    Public Property street_id As String
    Public Property address As String
    Public Property name As String
    Public Property location As New ClassBaiduLocation
End Class

Public Class ClassBaiduGeocoderJsonResponse
    Public Property message As String
    Public Property total As Integer
    Public Property results As New List(Of ClassBaiduGeocoderJsonResult)
    Public Property status As String
End Class

End Namespace
