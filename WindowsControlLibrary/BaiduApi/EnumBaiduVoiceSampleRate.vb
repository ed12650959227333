' Each member's value is the sample rate in hertz, so a cast yields 8000 or 16000 directly.
Namespace BaiduApi
Public Enum EnumBaiduVoiceSampleRate As Integer
    bd8000 = 8000
    bd16000 = 16000
End Enum
End Namespace
