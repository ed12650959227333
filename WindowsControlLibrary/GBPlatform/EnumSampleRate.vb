' The values 0 to 3 are indexes; the actual rates appear only in the member names.
Namespace GBPlatform
Public Enum EnumSampleRate As Int32
    _8k = 0
	_11k = 1
	_23k = 2
	_32k = 3
End Enum
End Namespace
