' Int32 call-time values: 0 forbids calls and -1 removes the limit.
Namespace GBPlatform
Public Enum EnumGBCallTime As Int32
    不允许通话 = 0
    不限制 = -1
End Enum
End Namespace
