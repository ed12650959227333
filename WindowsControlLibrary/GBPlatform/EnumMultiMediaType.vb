' Media kinds: image is 0, audio is 1 and video is 2.
Namespace GBPlatform
Public Enum EnumMultiMediaType As Byte
    图像 = 0
	音频 = 1
	视频 = 2
End Enum
End Namespace
