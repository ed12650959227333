Namespace GBPlatform
''' <summary>
''' ExtInfoLength is a Byte, so it can state at most 255 body bytes.
''' </summary>
Public Class ClassExtPositionInfoMsg
    ''' <summary>
    ''' 附加信息ID
    ''' </summary>
    Public Property ExtInfoID As EnumGBExtInfoIDEnum
    ''' <summary>
    ''' 附加信息长度
    ''' </summary>
    Public Property ExtInfoLength As Byte
    ''' <summary>
    ''' 附加信息
    ''' </summary>
    Public Property ExtInfoBody As Array
End Class
End Namespace
