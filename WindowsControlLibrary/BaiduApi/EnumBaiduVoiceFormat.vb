' Byte codes for audio formats; pcm is 0 and x_flac is 5, in declaration order.
Namespace BaiduApi
Public Enum EnumBaiduVoiceFormat As Byte
    pcm
    wav
    opus
    speex
    amr
    x_flac
End Enum
End Namespace
