' Collects terminal parameters as ID and byte-payload entries, and turns them into message bodies
' or reads them back from one. Each AddParameter overload picks an encoding from the argument's
' type and appends one ClassGBTerminalParameter to the shared list. GetTerminalParameterForSend
' then writes a one-byte count followed by each entry's serialized bytes, in the order the entries
' were added. QueryTerminalParameterACK parses a terminal's reply body into a new list and passes
' the acknowledged serial number to crcList.Remove. The shared list is never cleared here, so an
' instance reused for several sends repeats earlier entries.
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
Public Class ClassGBTerminalParameterManager

    ''' <summary>
    ''' 参数内容 n个参数
    ''' </summary>
    Private tpList As List(Of ClassGBTerminalParameter)

    Public Sub New()
        tpList = New List(Of ClassGBTerminalParameter)
    End Sub


    ''' <summary>
    ''' The enum overloads and the Int32 overload all go through ConvertInt32ToArray, so an enum
    ''' argument is encoded like its underlying integer; the argument's declared type decides which
    ''' overload runs and so which payload is produced.
    ''' </summary>
    Public Sub AddParameter(ByVal parameterId As EnumGBTerminalParameterID, ByVal para As EnumGBTerminalPhoneAction)
        Dim cp As New ClassGBTerminalParameter

        With cp
            .ParameterID = parameterId
            .ParameterValue = ConvertInt32ToArray(para)
        End With

        tpList.Add(cp)

    End Sub

    Public Sub AddParameter(ByVal parameterId As EnumGBTerminalParameterID, ByVal para As EnumGBCallTime)
        Dim cp As New ClassGBTerminalParameter

        With cp
            .ParameterID = parameterId
            .ParameterValue = ConvertInt32ToArray(para)
        End With

        tpList.Add(cp)
    End Sub

    Public Sub AddParameter(ByVal parameterId As EnumGBTerminalParameterID, ByVal para As EnumGBPositonUpType2)
        Dim cp As New ClassGBTerminalParameter

        With cp
            .ParameterID = parameterId
            .ParameterValue = ConvertInt32ToArray(para)
        End With

        tpList.Add(cp)
    End Sub

    Public Sub AddParameter(ByVal parameterId As EnumGBTerminalParameterID, ByVal para As EnumGBPositonUpType)
        Dim cp As New ClassGBTerminalParameter

        With cp
            .ParameterID = parameterId
            .ParameterValue = ConvertInt32ToArray(para)
        End With

        tpList.Add(cp)
    End Sub


    Public Sub AddParameter(ByVal parameterId As EnumGBTerminalParameterID, ByVal para As Int32)
        Dim cp As New ClassGBTerminalParameter

        With cp
            .ParameterID = parameterId
            .ParameterValue = ConvertInt32ToArray(para)
        End With

        tpList.Add(cp)
    End Sub

    Public Sub AddParameter(ByVal parameterId As EnumGBTerminalParameterID, ByVal para As String)
        Dim cp As New ClassGBTerminalParameter

        With cp
            .ParameterID = parameterId
            .ParameterValue = ConvertStringToArray(para)
        End With

        tpList.Add(cp)
    End Sub

    ''' <summary>
    ''' Int16 values go through ConvertShortToArray instead, so passing a Short rather than an
    ''' Integer changes the payload.
    ''' </summary>
    Public Sub AddParameter(ByVal parameterId As EnumGBTerminalParameterID, ByVal para As Int16)
        Dim cp As New ClassGBTerminalParameter

        With cp
            .ParameterID = parameterId
            .ParameterValue = ConvertShortToArray(para)
        End With

        tpList.Add(cp)
    End Sub

    Public Sub AddParameter(ByVal parameterId As EnumGBTerminalParameterID, ByVal para As EnumCarColor)
        ' Car colour is stored as a one-byte payload holding the enum's value.
        Dim cp As New ClassGBTerminalParameter, ary As Byte() = {para}

        With cp
            .ParameterID = parameterId
            .ParameterValue = ary
        End With

        tpList.Add(cp)
    End Sub


    Public Sub AddParameterControlEquipment(ByVal parameterId As EnumGBTerminalParameterID, ByVal oc As Boolean, ByVal workTime As Byte, ByVal tempUpper As Byte, ByVal tempLower As Byte)
        Dim cp As New ClassGBTerminalParameter
        Dim index As Integer, ary(3) As Byte

        With cp
            .ParameterID = EnumGBTerminalParameterID.设置外加热设备参数

            ' The payload is four bytes: on/off flag, work time, upper temperature, lower
            ' temperature.
            index = 0
            ary(index) = ConvertBooleanToByte(oc) : index += 1
            ary(index) = workTime : index += 1
            ary(index) = tempUpper : index += 1
            ary(index) = tempLower


            .ParameterValue = ary
        End With

        tpList.Add(cp)
    End Sub

    Public Sub AddParameterZhenDong(ByVal parameterId As EnumGBTerminalParameterID, ByVal xAlert As Double, ByVal yAlert As Double, ByVal zAlert As Double, ByVal xWarning As Double, ByVal yWarning As Double, ByVal zWarning As Double)
        Dim cp As New ClassGBTerminalParameter
        Dim ary(11) As Byte
        Dim index As Integer, cbytes As Byte()

        With cp
            .ParameterID = EnumGBTerminalParameterID.设置震动报警阀值

            ' Warnings are written first (x, y, z), then alerts (x, y, z), which is the reverse of
            ' the argument order; each value's bytes follow directly after the previous value's
            ' bytes in the 12-byte buffer.
            index = 0
            cbytes = ConvertAlarm2Byte(xWarning)
            Array.Copy(cbytes, 0, ary, index, cbytes.Length)
            index += cbytes.Length
            cbytes = ConvertAlarm2Byte(yWarning)
            Array.Copy(cbytes, 0, ary, index, cbytes.Length)
            index += cbytes.Length
            cbytes = ConvertAlarm2Byte(zWarning)
            Array.Copy(cbytes, 0, ary, index, cbytes.Length)
            index += cbytes.Length

            cbytes = ConvertAlarm2Byte(xAlert)
            Array.Copy(cbytes, 0, ary, index, cbytes.Length)
            index += cbytes.Length
            cbytes = ConvertAlarm2Byte(yAlert)
            Array.Copy(cbytes, 0, ary, index, cbytes.Length)
            index += cbytes.Length
            cbytes = ConvertAlarm2Byte(zAlert)
            Array.Copy(cbytes, 0, ary, index, cbytes.Length)
            index += cbytes.Length


            .ParameterValue = ary
        End With

        tpList.Add(cp)
    End Sub

    ''' <summary>
    ''' Scales the reading by 256 (2048 / 8), then puts the sign in bit 11 and the magnitude in the
    ''' bits below it. For example, 1.5 gives 384 (0x0180), and -0.5 gives 2048 + 128 = 2176
    ''' (0x0880).
    ''' </summary>
    Private Function ConvertAlarm2Byte(ByVal alarm As Double) As Byte()
        ' Assigning to Int16 rounds the scaled Double and throws for results outside the Int16
        ' range; the magnitude stays below bit 11 only while the absolute reading is under 8.
        Dim tempAlarm As Int16 = (alarm * 2048) / 8, temp As Int16
        temp = IIf(tempAlarm >= 0, 0, 1)
        temp = temp << 11

        temp += Math.Abs(tempAlarm)
        Return ConvertShortToArray(temp)
    End Function


    ''' <summary>
    ''' Returns the count-prefixed body built from every entry added so far, or Nothing if building
    ''' it throws.
    ''' </summary>
    Public Function GetTerminalParameterForSend(ByVal tid As String, ByVal crcList As ClassCrcSendByte) As Array
        Try
            Return GetTerminalParametersToArray()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetTerminalParaMeter")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 转换成
    ''' </summary>
    Private Function GetTerminalParametersToArray() As Array
        Try
            Dim index As Integer
            ' The count is a single byte, so more than 255 entries cannot be expressed; the
            ' conversion fails and the method returns Nothing.
            Dim cnt As Byte = tpList.Count
            Dim body(0) As Byte
            body(0) = cnt
            index = 1

            Dim paramBytes As Byte()
            For Each tp In tpList
                paramBytes = tp.ConvertTerminalParameterToArray
                ' Grows the buffer by exactly one entry's length before copying, so index always
                ' equals the number of bytes already written. For example, entries of 8 and 7
                ' bytes give 1 + 8 + 7 = 16 bytes.
                Array.Resize(body, body.Length + paramBytes.Length)
                Array.Copy(paramBytes, 0, body, index, paramBytes.Length)
                index += paramBytes.Length
            Next

            Return body
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalParametersToArray")
        End Try
        Return Nothing

    End Function


    ''' <summary>
    ''' 转换成
    ''' </summary>
    Private Function GetTerminalParametersToArray(ByVal ACKSerialNo As UInt16) As Array
        Try
            Dim index As Integer
            Dim cnt As Byte = tpList.Count
            ' The header is three bytes: serial number high byte, serial number low byte, then the
            ' entry count. For example, serial 0x1234 with two entries starts 12 34 02.
            Dim body(2) As Byte

            index = 0
            body(index) = (ACKSerialNo >> 8) And &HFF : index += 1
            body(index) = ACKSerialNo And &HFF : index += 1
            body(index) = cnt And &HFF : index += 1

            Dim paramBytes As Byte()
            For Each tp In tpList
                paramBytes = tp.ConvertTerminalParameterToArray
                Array.Resize(body, body.Length + paramBytes.Length)
                Array.Copy(paramBytes, 0, body, index, paramBytes.Length)
                index += paramBytes.Length
            Next

            Return body
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalParametersToArray2")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Reads a reply laid out as a 2-byte serial number, a 1-byte count, then parameter entries,
    ''' and returns the entries parsed before any failure.
    ''' </summary>
    Private Function GetTerminalParametersListACK(ByVal body As Byte(), ByRef serialNo As UInt16) As List(Of ClassGBTerminalParameter)
        Dim rList As New List(Of ClassGBTerminalParameter)
        Try
            Dim index As Integer = 0
            Dim isOK As Boolean
            serialNo = GetWordFromByte(body, index) : index += 2
            ' The count byte is skipped; the loop relies on the body length rather than on the
            ' stated count.
            index += 1
            Dim tp As ClassGBTerminalParameter
            ' The loop stops only at the end of the body or on a failed parse, so it depends on
            ' GetTerminalParameter moving index forward.
            While index < body.Length
                tp = New ClassGBTerminalParameter
                isOK = tp.GetTerminalParameter(body, index)
                Select Case isOK
                    Case True
                        rList.Add(tp)
                    Case Else
                        ' On a failed entry, the whole body is logged in hex and parsing stops,
                        ' keeping the entries already read.
                        My.Application.Log.WriteEntry("GetTerminalParameter Error：" & BitConverter.ToString(body))
                        Exit While
                End Select
            End While

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalParametersListACK" & BitConverter.ToString(body) & "--" & serialNo)
        End Try

        Return rList
    End Function


    ''' <summary>
    ''' 查询终端参数响应：终端 --> 平台
    ''' </summary>
    Public Function QueryTerminalParameterACK(ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte) As List(Of ClassGBTerminalParameter)
        Try
            Dim pList As List(Of ClassGBTerminalParameter)
            Dim sn As UInt16
            ' sn is set before any entry is parsed, so Remove also runs for partial replies; if
            ' reading the serial throws, sn stays 0.
            pList = GetTerminalParametersListACK(mc.Msgbody, sn)
            crcList.Remove(sn)
            Return pList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "QueryTerminalParameterACK")
        End Try
        Return Nothing

    End Function


End Class
End Namespace
