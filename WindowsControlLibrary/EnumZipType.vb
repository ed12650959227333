''' <summary>
''' Region level codes: 省 is 0, 市 is 1 and 县 is 2, from broadest to narrowest.
''' </summary>
Public Enum EnumZipType As Byte
    省 = 0
    市 = 1
    县 = 2
End Enum
