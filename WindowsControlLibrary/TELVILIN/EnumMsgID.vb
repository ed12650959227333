' Message IDs: a distinct heartbeat value, login at &HD00001 and &HD00002, and order messages at 1
' to 5.
Namespace TELVILIN
Public Enum EnumMsgID As Integer
    心跳消息 = &H19810803
	登陆请求 = &HD00001
	登陆回应 = &HD00002
	订单请求下发 = &H1
	有车订单响应 = &H2
	无车抢答 = &H3
	乘客取消订单 = &H4
	出租车取消订单 = &H5
End Enum
End Namespace
