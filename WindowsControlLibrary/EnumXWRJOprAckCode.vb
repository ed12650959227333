''' <summary>
''' Byte acknowledgement codes: &amp;H20 and &amp;H30 are normal, &amp;H91 to &amp;H96 are failures,
''' and &amp;HFF flags 3DES.
''' </summary>
Public Enum EnumXWRJOprAckCode As Byte
    压缩报文_成功 = &H20
    明文 = &H30
    解压解密失败 = &H91
    CRC校验不通过 = &H92
    数据库操作失败 = &H93
    终端验证失败 = &H94
    未知错误 = &H95
    重新连接中心 = &H96
    后面为3DES加密 = &HFF
End Enum
