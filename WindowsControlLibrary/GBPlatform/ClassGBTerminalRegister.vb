' Encodes and decodes terminal registration bodies and their acknowledgements.
' ClassGBTerminalRegister writes province and county IDs as high-byte-first words, then
' fixed-width manufacturer, model and terminal ID fields, a plate color byte and a variable-length
' vehicle identifier. GetTerminalRegister reads the same layout from a received message.
' ClassGBTerminalRegisterAck parses or builds the reply: the answered serial number, a result byte
' and, only on success, a trailing password.
Namespace GBPlatform
''' <summary>
''' 终端注册
''' </summary>
''' <remarks></remarks>
Public Class ClassGBTerminalRegister
    Public Property SYID As UInt16
    Public Property XYID As UInt16
    Public Property ManufacturerID As String
    Public Property TerminalModel As String
    Public Property Terminalid As String
    Public Property CarColor As EnumCarColor
    Public Property CarNo As String
    Public Property SimCard As String

    Public Overrides Function ToString() As String
        With Me
            ToString = _
            String.Format _
                    (".CarColor:{0}, .CarNo:{1}, .ManufacturerID:{2}, .SimCard:{3}, .SYID:{4}, .Terminalid:{5}, .TerminalModel:{6}, .XYID:{7}", _
                     .CarColor, .CarNo, .ManufacturerID, .SimCard, .SYID, .Terminalid, .TerminalModel, .XYID)
        End With
    End Function

    ''' <summary>
    ''' The fixed header is 37 bytes (2+2+5+20+7+1). For example, plate AB123 combined with SIM 0001
    ''' gives AB123,0001, which is 10 GBK bytes, so the body has 47 bytes.
    ''' </summary>
    Function ConvertToBytes(ByVal isCombin As Boolean) As Array
        Try
            Dim i As Integer
            i = 0
            Dim strCarNoAndSimCard As String
            strCarNoAndSimCard = Me.CarNo
            If isCombin = True Then
                '是否合并车牌号和终端号，如果合并，车牌号和终端号用,分割，终端号用于唯一确定终端，所以不能不发
                strCarNoAndSimCard = Me.CarNo & "," & Me.SimCard
            End If

            Dim bCarNoAndSimCard As Byte()
            ' The vehicle identifier is GBK-encoded here, while the other text fields go through
            ' ConvertStringToArray.
            bCarNoAndSimCard = System.Text.Encoding.GetEncoding("GBK").GetBytes(strCarNoAndSimCard)

            Dim body() As Byte
            ReDim body(37 + bCarNoAndSimCard.Length - 1)

            With Me

                body(i) = (.SYID >> 8) And &HFF : i += 1 '省域ID
                body(i) = .SYID And &HFF : i += 1

                body(i) = (.XYID >> 8) And &HFF : i += 1 '县域ID
                body(i) = .XYID And &HFF : i += 1

                Dim t As Byte()
                t = ConvertStringToArray(.ManufacturerID, 5) '制造厂商ID
                ' The offset advances by the field width rather than by t.Length, which keeps
                ' every later field at a fixed position.
                Array.Copy(t, 0, body, i, t.Length) : i += 5


                t = ConvertStringToArray(.TerminalModel, 20) '终端型号
                Array.Copy(t, 0, body, i, t.Length) : i += 20

                t = ConvertStringToArray(.Terminalid, 7) '终端ID
                Array.Copy(t, 0, body, i, t.Length) : i += 7


                body(i) = .CarColor : i += 1  '车牌颜色

                '车辆标识
                t = bCarNoAndSimCard
                Array.Copy(t, 0, body, i, t.Length)
                ConvertToBytes = body
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertToBytes")
            ' Callers must check for Nothing, which comes back after any logged exception.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Field offsets mirror ConvertToBytes: province at 0, county at 2, manufacturer at 4, model at
    ''' 9, terminal ID at 29, color at 36 and the vehicle identifier from 37 onward.
    ''' </summary>
    Function GetTerminalRegister(ByVal mc As ClassGBMsgContent, _
                                 ByVal isWriteLog As Boolean) As Boolean
        Try
            Dim i As Integer
            i = 0

            With Me
                .SYID = GetWordFromByte(mc.Msgbody, i) : i += 2 '省域ID
                .XYID = GetWordFromByte(mc.Msgbody, i) : i += 2 '县域ID

                .ManufacturerID = GetStringFromByteArray(mc.Msgbody, 5, i) : i += 5
                .TerminalModel = GetStringFromByteArray(mc.Msgbody, 20, i) : i += 20

                ' The 7 terminal ID bytes are skipped and the message's SIM number is used
                ' instead, so Terminalid and SimCard end up equal.
                .Terminalid = mc.SimCard : i += 7

                .CarColor = mc.Msgbody(i) : i += 1  '车牌颜色

                ' Takes every remaining byte, so a combined plate-and-SIM identifier arrives whole
                ' in CarNo, comma included.
                .CarNo = GetStringFromByteArray(mc.Msgbody, mc.Msgbody.Length - i, i)

                .SimCard = mc.SimCard
                If isWriteLog = True Then
                    My.Application.Log.WriteEntry(String.Format("TerminalRegister:{0},mc:{1}", .ToString, mc.ToString))
                End If
            End With


            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalRegister")
        End Try
        ' A body too short for the fixed fields throws while reading; the exception is logged and
        ' False is returned.
        Return False
    End Function
End Class

Public Class ClassGBTerminalRegisterAck

    ''' <summary>
    '''应答流水号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SerialNo As UInt16
    Public Property Result As EnumTerminalRegisterACKResult
    Public Property Pwd As String

    ''' <summary>
    ''' Body layout: serial number at offset 0, result at 2, and the password from 3 to the end.
    ''' </summary>
    Function GetTerminalRegisterACK(ByVal mc As ClassGBMsgContent) As Boolean
        Dim i As Integer
        i = 0
        Try
            With Me
                .SerialNo = GetWordFromByte(mc.Msgbody, i) : i += 2

                .Result = mc.Msgbody(i) : i += 1

                .Pwd = GetStringFromByteArray(mc.Msgbody, mc.Msgbody.Length - i, i)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetNormalAck")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A success result yields 3 bytes plus the password bytes; for example, a 6-byte password
    ''' gives 9 bytes. Any other result yields exactly 3 bytes with no password.
    ''' </summary>
    Function ConverteToBytes() As Array
        Try
            Dim i As Integer = 0
            With Me
                If .Result = EnumTerminalRegisterACKResult.成功 Then
                    Dim tArray As Byte()
                    tArray = ConvertStringToArray(.Pwd)
                    ' An upper bound of 2 + length means 3 + length elements, room for the header
                    ' and the password.
                    Dim b(2 + tArray.Length) As Byte
                    b(i) = (.SerialNo >> 8) And &HFF : i += 1
                    b(i) = .SerialNo And &HFF : i += 1
                    b(i) = .Result : i += 1
                    Array.Copy(tArray, 0, b, i, tArray.Length)
                    Return b
                Else
                    Dim b(2) As Byte
                    b(i) = (.SerialNo >> 8) And &HFF : i += 1
                    b(i) = .SerialNo And &HFF : i += 1
                    b(i) = .Result : i += 1
                    Return b
                End If

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetNormalAck")
            Return Nothing
        End Try
    End Function

End Class
End Namespace
