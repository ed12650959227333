' Each request code has bit 7 set, and its reply is the same code with bit 7 cleared; for example
' &H81 pairs with &H01 and &H88 with &H08.
Namespace GBPlatform
Public Enum EnumVoiceSubCmd As byte
    获取终端对讲信息 = &h81

    获取终端对讲信息应答 = &h01   

    修改终端对讲频道 = &h82

    修改终端对讲频道应答 = &h02

    修改对讲服务器地址 = &h83 

    修改对讲服务器地址应答 = &h03

    修改终端频道锁定状态 = &h84

    修改终端频道锁定状态应答 = &h04

    修改终端监听频道 = &h85

    修改终端监听频道应答 = &h05

    关闭_开启对讲功能 = &h88

    关闭_开启对讲功能应答 = &h08
End Enum
End Namespace
