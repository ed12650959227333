' Byte codes for watermark kind, text or picture, and corner position.
Namespace Imag_writer

    Public Enum EnumWaterMarkType As Byte
        文字水印 = 0
        图片水印 = 1
    End Enum

    Public Enum EnumWaterMarkPosition As Byte
        左上角 = 0
        左下角 = 1
        右上角 = 2
        右下角 = 3
    End Enum


End Namespace
