' Storage mode: 0 uploads in real time and 1 saves.
Namespace GBPlatform
Public Enum EnumSaveFlag As Byte
    实时上传 = 0
    保存 = 1
End Enum
End Namespace
