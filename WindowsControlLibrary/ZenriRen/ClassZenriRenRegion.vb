' Pairs a region name with the list of project names it holds.
Namespace ZenriRen
Public Class ClassZenriRenRegion

    Public Property Projects As New List(Of String)

    Public Property RegionName As String


End Class
End Namespace
