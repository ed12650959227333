''' <summary>
''' 下行数据回应的接收状态，即回应内容的第一个字节
''' </summary>
''' <remarks></remarks>
Public Enum EnumAcceptStatus As Byte
    成功接收到下行数据 = &H0
    未成功接收到下行数据 = &H1
End Enum
