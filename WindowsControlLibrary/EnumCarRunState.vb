''' <summary>
''' Motion-state byte for a vehicle: stopped is 0, moving is 1 and idling is 2.
''' </summary>
Public Enum EnumCarRunState As Byte
    停车 = &H0
    行驶 = &H1
    怠速 = &H2
End Enum
