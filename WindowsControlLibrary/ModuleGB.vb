''' <summary>
''' Builds a binary message header for the GB platform protocol and turns a terminal registration's
''' region IDs into a region code string. The header builder writes each field high byte first, at a
''' running index, into an array sized once from the split flag.
''' </summary>
Module ModuleGB
    Public Function BatchMsgHeadCombin(ByVal msgId As GBPlatform.EnumGBMsgDefine, ByVal isPacketSplit As GBPlatform.IsPacketSplit, ByVal isEncrypt As GBPlatform.IsEncrypt, _
                               ByVal simCard As String, ByVal msgSerialNo As UInt16, ByVal bodyLen As UInt16, ByVal subMsgTotal As UInt16, ByVal subMsgSerialNo As UInt16) As Array
        Dim subLen As Byte = 0
        ' A split packet carries four more bytes at the end: the sub-message total and the
        ' sub-message serial number.
        If isPacketSplit <> 0 Then
            subLen = 4
        End If

        ' The VB upper bound gives 12 + subLen bytes, which leaves six bytes for the BCD SIM field
        ' between the attribute word and the serial number.
        Dim header(11 + subLen) As Byte
        Dim BCDArray() As Byte
        Dim attribute As Int16
        Dim index As Integer
        Try
            index = 0
            header(index) = (msgId >> 8) And &HFF
            index += 1
            header(index) = msgId And &HFF
            index += 1
            ' The split flag sits in bit 13 and the encrypt value is scaled by 512; e.g. split 1,
            ' encrypt 0, bodyLen 100 gives 8292 = &H2064.
            attribute = isPacketSplit * 8192
            attribute += isEncrypt * 512
            attribute += bodyLen
            header(index) = (attribute >> 8) And &HFF
            index += 1
            header(index) = attribute And &HFF
            index += 1

            BCDArray = ModulePacket.GetBCDArray(simCard)
            Array.Copy(BCDArray, 0, header, index, BCDArray.Length)
            index += BCDArray.Length

            header(index) = (msgSerialNo >> 8) And &HFF
            index += 1
            header(index) = msgSerialNo And &HFF
            index += 1
            If isPacketSplit <> 0 Then
                header(index) = (subMsgTotal >> 8) And &HFF
                index += 1
                header(index) = subMsgTotal And &HFF
                index += 1

                header(index) = (subMsgSerialNo >> 8) And &HFF
                index += 1
                header(index) = subMsgSerialNo And &HFF
                index += 1
            End If
        Catch ex As Exception
            ' On failure, such as a BCD array too long to fit, the partly filled header is still
            ' returned.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchMsgHeadCombin")
        End Try
        Return header
    End Function
    Public Function GetRegionCode(ByVal tr As GBPlatform.ClassGBTerminalRegister) As String
        '省（自治区、直辖市）域放在高 2 位；市（地州盟）域放在中间 2 位；
        '县（市辖区、县级市、旗）域放在低 2 位。
        '如果市（地州盟）、县（市、旗、区）行政区域不足两位数，则该位为 0
        Return (tr.SYID * 10000.0R + tr.XYID).ToString()
    End Function
End Module
