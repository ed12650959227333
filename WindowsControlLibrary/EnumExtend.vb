''' <summary>
''' Byte-backed enums: one selects an alert sound, with 0 as the blank, zero-length wave; the other
''' tags the channel a request came from, with values jumping from 23 to 50 and ending at 99 and
''' 100.
''' </summary>
Public Enum EnumALertSoundType As Byte
    无 = 0 'Blank wave (AU format, zero length wave)
    moving = 1
    onLine = 2
    offLine = 3
    overspeed = 4
    powerCutOff = 5
    warn = 6
    sound1 = 7
    sound2 = 8
End Enum

Public Enum EnumAccessDeviceType As Byte
    人工发送_语音 = 0
    转接器自动发送_语音 = 1
    微信 = 2
    IOS = 3
    安卓 = 4
    短信 = 5
    网页 = 6
    车载台 = 7
    正式热线 = 8
    网络电话 = 9
    微信叫车 = 10
    文本叫车终端 = 11
    普通热线 = 12
    司机手台语音 = 13
    邮电词典库_语音 = 14
    手机行业网车载终端_WAP = 15
    司机短信抢单 = 16
    邮电词典库_农副_WAP = 17
    中山出租电召点抢单 = 18
    手机APP = 19
    兆能汽车_实电话 = 20
    兆能汽车_虚电话 = 21
    兆能汽车_实调度 = 22
    兆能汽车_虚调度 = 23
    网约车安卓司机端 = 50
    网约车苹果司机端 = 51
    网约车安卓乘客端 = 52
    网约车苹果乘客端 = 53
    未知 = 99
    所有 = 100
End Enum
