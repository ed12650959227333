Namespace ZJXL
    ''' <summary>
    ''' result holds the value that ClassZJXLManager sends as token= in each later request.
    ''' </summary>
    Public Class ClassLoginResult
        Public Overrides Function ToString() As String
            With Me
                Return String.Format("登录:{0},结果:{1}", .status, .result)
            End With
        End Function

        Public Property resultStr As String = ""

        Public Property status As EnumLoginResult

        Public Property result As String
    End Class
End Namespace
