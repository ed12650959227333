Namespace BaiduApi
''' <summary>
''' 百度语音识别结果。err_no 为 0 时 success 为 True，result 是识别出的候选文字；
''' 否则 err_no 是错误号（见 EnumVoiceErrMsg），err_msg 是服务的说明。
''' </summary>
Public Class ClassBaiduVoiceConvertResult
    Public Property success As Boolean
    Public Property err_no As Integer
    Public Property err_msg As String = ""
    Public Property result As New List(Of String)
End Class
End Namespace
