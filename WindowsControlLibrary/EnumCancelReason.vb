''' <summary>
''' Ride-cancellation reasons are bytes 0–3, and 99 covers any other reason.
''' </summary>
Public Enum EnumCancelReason As Byte
    改乘其它出行工具 = 0
    等待时间太长 = 1
    临时有事 = 2
    点错了 = 3
    其它 = 99
End Enum
