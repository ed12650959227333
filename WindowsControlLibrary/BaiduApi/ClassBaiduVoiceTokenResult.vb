' Holds a token reply: access and refresh tokens, their lifetime in expires_in, scope, session
' values and a success flag.
Imports Newtonsoft.Json
Namespace BaiduApi
Public Class ClassBaiduVoiceTokenResult
    Public Property success As Boolean
    Public Property access_token As String
    Public Property expires_in As Integer
    Public Property refresh_token As String
    Public Property scope As String
    Public Property session_key As String
    Public Property session_secret As String
    ''' <summary>
    ''' Every string starts empty and expires_in starts at 0, so a field the reply lacks reads as
    ''' empty rather than Nothing; success keeps False.
    ''' </summary>
    Public Sub New()
        With Me
            .access_token = ""
            .expires_in = 0
            .refresh_token = ""
            .scope = ""
            .session_key = ""
            .session_secret = ""
        End With
    End Sub
End Class
End Namespace
