' Resolution codes 1 to 8 are indexes, not pixel counts; 无 is 0.
Namespace GBPlatform
Public Enum EnumResolution As Byte
    无 = 0
	R320_240 = 1
	R640_480 = 2
	R800_600 = 3
	R1024_768 = 4
	R176_144_QCIF = 5
	R352_288_CIF = 6
	R704_288_HALFD1 = 7
	R704_576_D1 = 8
End Enum
End Namespace
