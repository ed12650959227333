''' <summary>
''' Message kind codes: 消息 is 0, and 确认 is 128, which is bit 7 alone.
''' </summary>
Public Enum EnumXWRJMsgDefine As Byte
    消息 = 0
    确认 = 128
End Enum
