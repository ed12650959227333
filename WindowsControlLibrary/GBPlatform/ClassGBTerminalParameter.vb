' Holds one terminal parameter as an ID plus a raw value and moves it to and from a packet entry.
' The entry is a 4-byte ID, then a 1-byte length, then the value bytes. GetTerminalParameter reads
' one entry at a caller-held offset and advances that offset, so a loop can walk consecutive
' entries. ConvertTerminalParameterToArray writes the same layout back. GetIDStr turns a value's
' bytes into display text chosen by parameter ID, and uses GetAccNum to decode signed axis
' readings; reading and writing multi-byte numbers is left to ModulePacket helpers.
Imports System.Diagnostics

Namespace GBPlatform

Public Class ClassGBTerminalParameter

    ''' <summary>
    ''' 终端提供的参数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertTerminalParameterToArray() As System.Array
        ' The ID sits at 0..3, the length at 4 and the value from 5; upper bound 4 + Length gives
        ' 5 + Length bytes, so a 2-byte value yields 7 bytes. A Nothing value throws, is logged
        ' and gives Nothing.
        Try

            With Me
                Dim tmp(4 + .ParameterValue.Length - 1 + 1) As Byte
                Dim index As Integer = 0
                Dim t = ModulePacket.ConvertInt32ToArray(.ParameterID)
                Array.Copy(t, 0, tmp, index, t.Length)
                index += 4
                ' ParameterLength is derived from the value, so the length byte matches the bytes
                ' copied; a value longer than 255 bytes does not fit in it.
                tmp(index) = .ParameterLength
                index += 1
                Array.Copy(.ParameterValue, 0, tmp, index, .ParameterLength)
                Return tmp
            End With


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ConvertTerminalParameterToArray")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获得终端提供的参数
    ''' </summary>
    ''' <param name="body"></param>
    ''' <param name="i"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTerminalParameter(ByVal body As Byte(), ByRef i As Integer) As Boolean

        Try
            ' Needs at least 5 bytes from i for the ID and the length byte; otherwise it returns
            ' False and leaves i unchanged.
            If body.Length < i + 4 + 1 Then Return False
            Dim id = ModulePacket.GetDWordFromByte(body, i)
            i += 4

            Dim pLength = body(i)
            i += 1
            ' A length of 0 declares upper bound -1, an empty array, so zero-length values parse.
            Dim bodyTmp(pLength - 1) As Byte
            ' If the declared length runs past the end of body, this copy throws. By then i has
            ' already moved 5 bytes; the exception is logged with a hex dump of body and that
            ' offset, and the method returns False.
            Array.Copy(body, i, bodyTmp, 0, bodyTmp.Length)
            ' On success i points at the next entry; a 4-byte value moves i forward by 9.
            i = i + pLength

            With Me
                .ParameterID = id
                .ParameterValue = bodyTmp
            End With
            Return True
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalParameter:" & BitConverter.ToString(body) & "--" & i)
        End Try
        Return False
    End Function


    ''' <summary>
    ''' 参数ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property ParameterID As EnumGBTerminalParameterID
        Get
            Return parameterIDValue
        End Get
        Set(ByVal value As EnumGBTerminalParameterID)
            parameterIDValue = value
        End Set
    End Property
    Private parameterIDValue As EnumGBTerminalParameterID

    ''' <summary>
    ''' 参数长度
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ParameterLength As Byte
        Get
            Return Me.ParameterValue.Length
        End Get
    End Property

    ''' <summary>
    ''' 参数内容
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParameterValue As System.Array
        Get
            Return parameterValueValue
        End Get
        Set(ByVal value As System.Array)
            parameterValueValue = value
        End Set
    End Property
    Private parameterValueValue As System.Array


    Overrides Function ToString() As String
        ' Always returns an empty string; readable text for a value comes from GetIDStr.
        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns "ID,text", where ID is the enum's ToString, so an undefined ID shows as its number.
    ''' Any read past the end of tmp is logged and gives an empty string.
    ''' </summary>
    Public Function GetIDStr(id As EnumGBTerminalParameterID, tmp() As Byte) As String
        Try
            Dim res As String = String.Empty
            ' Most cases read a 4-byte value from offset 0 and add a unit suffix. Cases with an
            ' empty branch leave res empty, which gives "ID,".
            Select Case id
                Case EnumGBTerminalParameterID.SMS消息应答超时时间, EnumGBTerminalParameterID.TCP消息应答超时时间, EnumGBTerminalParameterID.UDP消息应答超时时间, EnumGBTerminalParameterID.超速持续时间, EnumGBTerminalParameterID.当天累计驾驶时间门限, EnumGBTerminalParameterID.当月最长通话时间, EnumGBTerminalParameterID.驾驶员未登录汇报时间间隔, EnumGBTerminalParameterID.紧急报警时汇报时间间隔, EnumGBTerminalParameterID.连续驾驶时间门限, EnumGBTerminalParameterID.每次最长通话时间, EnumGBTerminalParameterID.缺省时间汇报间隔, EnumGBTerminalParameterID.心跳发送间隔, EnumGBTerminalParameterID.休眠时汇报时间间隔, EnumGBTerminalParameterID.最长停车时间, EnumGBTerminalParameterID.最小休息时间
                    res = ModulePacket.GetDWordFromByte(tmp, 0) & "秒"
                Case EnumGBTerminalParameterID.SMS消息重传次数, EnumGBTerminalParameterID.TCP消息重传次数, EnumGBTerminalParameterID.UDP消息重传次数
                    res = ModulePacket.GetDWordFromByte(tmp, 0) & "次"
                Case EnumGBTerminalParameterID.饱和度, EnumGBTerminalParameterID.对比度, EnumGBTerminalParameterID.亮度, EnumGBTerminalParameterID.色度, EnumGBTerminalParameterID.图像视频质量
                    res = ModulePacket.GetDWordFromByte(tmp, 0) & " "
                Case EnumGBTerminalParameterID.报警发送文本SMS开关, EnumGBTerminalParameterID.报警拍摄开关, EnumGBTerminalParameterID.报警拍摄存储标志, EnumGBTerminalParameterID.报警屏蔽字
                Case EnumGBTerminalParameterID.车辆里程表读数
                    ' The odometer value is in tenths: 12345 gives "1234.5KM".
                    res = ModulePacket.GetDWordFromByte(tmp, 0) / 10 & "KM"
                Case EnumGBTerminalParameterID.最高速度
                    res = ModulePacket.GetDWordFromByte(tmp, 0) & "KM"
                Case EnumGBTerminalParameterID.缺省距离汇报间隔, EnumGBTerminalParameterID.驾驶员未登录汇报距离间隔, EnumGBTerminalParameterID.紧急报警时汇报距离间隔, EnumGBTerminalParameterID.休眠时汇报距离间隔
                    res = ModulePacket.GetDWordFromByte(tmp, 0) & "m"
                Case EnumGBTerminalParameterID.电子围栏半径
                    ' The fence radius and the province and city IDs are read as 2-byte values.
                    res = ModulePacket.GetWordFromByte(tmp, 0) & "m"
                Case EnumGBTerminalParameterID.服务器TCP端口, EnumGBTerminalParameterID.服务器UDP端口
                    res = ModulePacket.GetDWordFromByte(tmp, 0)
                Case EnumGBTerminalParameterID.车辆所在的省域ID, EnumGBTerminalParameterID.车辆所在的市域ID
                    res = ModulePacket.GetWordFromByte(tmp, 0)
                Case EnumGBTerminalParameterID.车辆颜色
                    Dim t = CType(tmp(0), EnumCarColor)
                    ' Enum.GetName returns Nothing for a value with no member, which concatenates
                    ' as empty text.
                    res = System.Enum.GetName(GetType(EnumCarColor), t)
                Case EnumGBTerminalParameterID.主服务器APN, EnumGBTerminalParameterID.主服务器地址, EnumGBTerminalParameterID.主服务器无线通信拨号密码, EnumGBTerminalParameterID.主服务器无线通信拨号用户名, EnumGBTerminalParameterID.备份服务器APN, EnumGBTerminalParameterID.备份服务器地址, EnumGBTerminalParameterID.备份服务器无线通信拨号密码, EnumGBTerminalParameterID.备份服务器无线通信拨号用户名, EnumGBTerminalParameterID.复位电话号码, EnumGBTerminalParameterID.监管平台特权短信号码, EnumGBTerminalParameterID.监控平台SMS电话号码, EnumGBTerminalParameterID.监控平台电话号码, EnumGBTerminalParameterID.监听电话号码, EnumGBTerminalParameterID.接收终端SMS文本报警号码, EnumGBTerminalParameterID.恢复出厂设置电话号码
                    res = ModulePacket.GetStringFromByteArray(tmp)
                Case EnumGBTerminalParameterID.关键标志, EnumGBTerminalParameterID.机动车号牌
                Case EnumGBTerminalParameterID.位置汇报策略
                    Dim t = CType(ModulePacket.GetDWordFromByte(tmp, 0), EnumGBPositonUpType)
                    res = System.Enum.GetName(GetType(EnumGBPositonUpType), t)
                Case EnumGBTerminalParameterID.位置汇报方案
                    Dim t = CType(ModulePacket.GetDWordFromByte(tmp, 0), EnumGBPositonUpType2)
                    res = System.Enum.GetName(GetType(EnumGBPositonUpType2), t)
                Case EnumGBTerminalParameterID.终端电话接听策略
                    Dim t = CType(ModulePacket.GetDWordFromByte(tmp, 0), EnumGBTerminalPhoneAction)
                    res = System.Enum.GetName(GetType(EnumGBTerminalPhoneAction), t)
                Case EnumGBTerminalParameterID.拐点补传角度
                    res = ModulePacket.GetDWordFromByte(tmp, 0) & "度"
                Case EnumGBTerminalParameterID.设置震动报警阀值
                    ' Six 2-byte signed readings sit at offsets 0, 2, ..., 10, so tmp needs 12
                    ' bytes; the first three are warning thresholds and the last three alarm
                    ' thresholds.
                    Dim index As Integer = 0
                    Dim x = GetAccNum(tmp, index)
                    index += 2
                    Dim y = GetAccNum(tmp, index)
                    index += 2
                    Dim z = GetAccNum(tmp, index)
                    index += 2
                    Dim Xb = GetAccNum(tmp, index)
                    index += 2
                    Dim Yb = GetAccNum(tmp, index)
                    index += 2
                    Dim Zb = GetAccNum(tmp, index)
                 
                    res = String.Format("警戒值 X轴:{0} Y轴:{1} Z轴:{2} 报警值 X轴:{3} Y轴:{4} Z轴:{5} ", x, y, z, Xb, Yb, Zb)
                Case EnumGBTerminalParameterID.设置外加热设备参数
                    Dim index As Integer = 0
                    ' Byte 0 is on/off and byte 1 the duration; bytes 2 and 3 are the upper and
                    ' lower temperature limits, decoded by GetTempNum.
                    Dim action = tmp(index) '0：关闭；1：开启
                    index += 1
                    Dim hour = tmp(index)
                    index += 1
                    Dim tempUp = ModulePublicFunction.GetTempNum(tmp(index))
                    index += 1
                    Dim tempDown = ModulePublicFunction.GetTempNum(tmp(index))
                    res = String.Format("外设开关状态:{0} 加热时长:{1} 温度上限:{2} 温度下限:{3}", action, hour, tempUp, tempDown)
                Case Else
                    ' Unlisted IDs fall back to a raw 4-byte number with no unit.
                    res = ModulePacket.GetDWordFromByte(tmp, 0)
            End Select
            Return id.ToString & "," & res
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "terminalPara_Tostring")
        End Try
        Return String.Empty
    End Function

 
    ''' <summary>
    ''' Reads a 16-bit value at i, using bit 11 as the sign and bits 0-10 as the magnitude; bits
    ''' 12-15 are ignored. For 0x0805 the magnitude is 5 and bit 11 is set, giving -5; 0x0005 gives
    ''' 5.
    ''' </summary>
    Private Function GetAccNum(ByVal extBody As Byte(), ByVal i As Integer) As Integer
        Dim tmp = ModulePacket.GetShortFromByteArray(extBody, i)
        Dim value As Integer = tmp And &H7FF
        Dim flag As Byte = (tmp >> 11) And 1
        Return value * IIf(flag = 0, 1, -1)


    End Function


End Class


End Namespace
