Namespace GBPlatform
''' <summary>
''' Only zero is success; 1 to 4 are distinct refusal reasons.
''' </summary>
Public Enum EnumTerminalRegisterACKResult As Byte
    '成功
    成功 = 0
    '车辆已被注册
    车辆已被注册 = 1
    '数据库中无此车辆
    数据库中无此车辆 = 2
    '终端已被注册
    终端已被注册 = 3
    '数据库中无此终端
    数据库中无此终端 = 4
End Enum
End Namespace
