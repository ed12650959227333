' Answer mode: always automatic (0), or automatic only while ACC is on (1).
Namespace GBPlatform
Public Enum EnumGBTerminalPhoneAction As Int32
    自动接听 = 0
    ACCON时自动接听_Off时手动 = 1
End Enum
End Namespace
