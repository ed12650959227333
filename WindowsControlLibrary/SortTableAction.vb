''' <summary>
''' List change action: add is 0 and remove is 1.
''' </summary>
Public Enum SortTableAction As Byte
    add = 0
    remove = 1
End Enum
