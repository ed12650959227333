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
    网约车安卓司机端 = 50
    网约车苹果司机端 = 51
    网约车安卓乘客端 = 52
    网约车苹果乘客端 = 53
    未知 = 99
    所有 = 100
End Enum
