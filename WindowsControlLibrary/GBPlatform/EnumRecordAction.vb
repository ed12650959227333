' Recording command: 0 stops recording and 1 starts it.
Namespace GBPlatform
Public Enum EnumRecordAction As Byte
    停止录音 = 0
    开始录音 = 1
End Enum
End Namespace
