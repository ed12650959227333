' ACC status bit where 关 is 0 and 开 is 1.
Namespace GBPlatform
Public Enum EnumGBACCStatus As Byte
    关 = 0
    开 = 1
End Enum
End Namespace
