' Media encoding codes: JPEG is 0, through WMV at 4.
Namespace GBPlatform
Public Enum EnumMultiMediaEnCodeType As Byte
    JPEG = 0
	TIF = 1
	MP3 = 2
	WAV = 3
	WMV = 4
End Enum
End Namespace
