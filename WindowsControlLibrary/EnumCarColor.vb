''' <summary>
''' Vehicle colours are coded as bytes 1–10, and no member takes zero.
''' </summary>
Public Enum EnumCarColor As Byte
    蓝色 = 1
    黄色 = 2
    黑色 = 3
    白色 = 4
    红色 = 5
    银色 = 6
    绿色 = 7
    紫色 = 8
    灰色 = 9
    其它 = 10
End Enum
