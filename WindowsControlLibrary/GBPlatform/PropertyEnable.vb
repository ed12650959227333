' Int32 switch where 否 is 0, so the default value reads as off.
Namespace GBPlatform
Public Enum PropertyEnable As Int32
    否 = 0
    是 = 1
End Enum
End Namespace
