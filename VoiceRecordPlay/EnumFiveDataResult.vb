''' <summary>
''' 5条数据的返回码
''' </summary>
''' <remarks></remarks>
Public Enum EnumFiveDataResult As Byte
    返回不成功 = 0
    成功调用 = 1
    写库错误 = 2
    其他错误 = 3
    格式错误 = 4
    已存在此ID = 5
    没有此ID = 6
End Enum
