' Category filter where -1 means all and 0 means undefined; real categories run from 1 to 4.
Namespace ZenriRen
Public Enum EnumZenriRenCategoryType As Int32
    全部 = -1
    未定义 = 0
    机舱 = 1
    叶轮 = 2
    发电机 = 3
    叶片 = 4
End Enum
End Namespace
