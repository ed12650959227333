' Delete marker: 保留 is 0, so a default value keeps the record.
Namespace GBPlatform
Public Enum EnumDeleteFlag As Byte
    保留 = 0
    删除 = 1
End Enum
End Namespace
