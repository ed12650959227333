' Operating scope widens as the code rises, from 县内 at 0 to 国际 at 4.
Namespace GBPlatform
Public Enum EnumBussinessArea As Byte
    县内 = 0
    县际 = 1
    市际 = 2
    省际 = 3
    国际 = 4
End Enum
End Namespace
