''' <summary>
''' Camera channels are numbered from zero, and 99 selects every channel.
''' </summary>
Public Enum EnumCameraNum As Byte
    一路 = 0
    二路 = 1
    三路 = 2
    四路 = 3
    五路 = 4
    六路 = 5
    七路 = 6
    八路 = 7
    所有 = 99
End Enum
