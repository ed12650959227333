Namespace BaiduApi
''' <summary>
''' Only 3300 is set explicitly; the others count up to 3305 in declared order, so reordering
''' members changes their codes.
''' </summary>
Public Enum EnumVoiceErrMsg As Integer
        '输入参数不正确
        '返回帮助文档
        输入参数不正确 = 3300
    '识别错误
    '返回帮助文档
    识别错误
    '验证失败
    '账号问题查看帮助文档
    验证失败
    '后端一个服务有结果，有结果的原因是发生两种情况，1.该服务没结果，2.该服务报错，所以导致这个服务的结果拿不到，所以需要延时拿结果
    '语音服务器后端问题
    'err_no非0，但是取到的result为空，通常是backup(脚本算法)出错，服务端服务不稳定的情况，需要重新发起请求
    语音服务器后端问题
    '请求GPS过大，超过限额
    '请尝试请求已进行位置解析的GPS，或登录百度开放平台升级为钻石卡
    请求GPS过大_超过限额
    '当前日请求数超过限额，请联系yuyin@baidu.com申请加量
    '产品线当前日请求数超过限额
    '您今天的请求量超出设定的限额，请联系yuyin@baidu.com申请加量
    产品线当前日请求数超过限额
End Enum
End Namespace
