Namespace GBPlatform
''' <summary>
''' 上级平台链路的CRC校验（CRC-CCITT：多项式0x1021，初值0xFFFF），高字节在前。
''' </summary>
Public Module ModuleCRC16
    Public Function CRC16(ByVal data() As Byte) As Byte()
        Dim crc As Integer = &HFFFF
        For Each b As Byte In data
            ' The byte enters the high half of the 16-bit register, and then eight shift steps
            ' run. Masking with &HFFFF keeps the wider Integer to 16 bits.
            crc = crc Xor (CInt(b) << 8)
            For i As Integer = 0 To 7
                If (crc And &H8000) <> 0 Then
                    crc = ((crc << 1) Xor &H1021) And &HFFFF
                Else
                    crc = (crc << 1) And &HFFFF
                End If
            Next
        Next
        ' The high byte comes first, so register 0xABCD gives AB CD.
        Return New Byte() {CByte((crc >> 8) And &HFF), CByte(crc And &HFF)}
    End Function
End Module
End Namespace
