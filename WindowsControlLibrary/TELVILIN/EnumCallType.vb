' Call kinds: 普通 is 0, 等级 is 1 and 指派 is 2.
Namespace TELVILIN
Public Enum EnumCallType As Int32
    普通 = 0
    等级 = 1
    指派 = 2
End Enum
End Namespace
