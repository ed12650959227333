''' <summary>
''' 返回结果
''' </summary>
''' <remarks></remarks>
Public Enum EnumErrorCode As Byte
    正确 = &H0
    长度不够 = &H1
    ''' <summary>
    ''' Stored as one byte; the codes run from 0 to 3 without gaps.
    ''' </summary>
    CRC校验错误 = &H2
    异常错误 = &H3
End Enum
