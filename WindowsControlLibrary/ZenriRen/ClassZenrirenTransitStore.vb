' Holds one transit store of a project with its coordinates, unload type and transitStoreSP.
' Strings start empty and createDate at construction time; ToString lists every field except
' createDate.
Namespace ZenriRen
Public Class ClassZenrirenTransitStore
    Public Property projectName As String = ""

    Public Property transitStoreName As String = ""

    Public Property lng As Decimal
    Public Property lat As Decimal
    Public Property unloadType As String = ""

    Public Property transitStoreSP As String = ""

    Public Property sn As Integer

    Public Property createDate As Date = Now

    Public Overrides Function ToString() As String
        Return String.Format("projectName:{0}, transitStoreName:{1}, lng:{2}, lat:{3}, transitStoreSP:{4}, unloadType:{5},sn:{6}", projectName, transitStoreName, lng, lat, transitStoreSP, unloadType, sn)
    End Function

End Class
End Namespace
