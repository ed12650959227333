' Encryption mode: 0 means none and 1 means RSA.
Namespace GBPlatform
Public Enum IsEncrypt As Byte
    无加密 = 0
    RSA加密 = 1
End Enum
End Namespace
