''' <summary>
''' 无 is 0, so an unset Byte field reads as neither yes, no nor all.
''' </summary>
Public Enum EnumYesNoAll As Byte
    无 = 0
    是 = 1
    否 = 2
    所有 = 3
End Enum
