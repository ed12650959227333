''' <summary>
''' Plain data holders: ClassWeixinLog carries one log row and ClassWeiXin one weiXinUser row, both
''' filled column by column by ClassWeiXinManager's reader mappers.
''' </summary>
Public Class ClassWeixinLog
    Public Property server As String
    Public Property tag As String
    Public Property systemTime As Date
    Public Property actCode As EnumACKResult
    Public Property weixin As String
    Public Property sn As Int32
End Class

Public Class ClassWeiXin
    Public Property centersn As Int32
    Public Property createDate As Date
    Public Property pwd As String
    Public Property userName As String
    Public Property server As String
    Public Property weiXin As String
    Public Property sn As Int32
End Class
