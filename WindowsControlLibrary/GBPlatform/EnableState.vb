' Integer switch where 否 is 0, so a default value reads as disabled.
Namespace GBPlatform
Public Enum EnableState As Integer
    否 = 0
    是 = 1
End Enum
End Namespace
