''' <summary>
''' Direction codes: moveIn is 0 and moveOut is 1.
''' </summary>
Public Enum IsMoveIn As Integer
    moveIn = 0
    moveOut = 1
End Enum
