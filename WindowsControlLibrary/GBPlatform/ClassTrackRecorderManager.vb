' Converts recorder data blocks to and from their byte layouts, and wraps outgoing blocks into
' recorder frames to send to a terminal. Each CmdTrackRecordGatherUpdata overload encodes its
' arguments with a CmdBatch helper and passes them through EscapeRecorderData. It then sends the
' result either through a ClassTerminalManager by terminal id or through the shared smt sender,
' using a message content's SIM card and connection. Incoming byte streams go through
' UnEscapeRecorderData, which finds each frame by its header, checks its XOR byte and raises one
' of the two events for it. The CmdGet decoders separately turn data blocks into typed objects,
' and those that read timestamps use CmdGetTrackRecorderClock.
Imports WindowsControlLibrary.GBPlatform

Namespace GBPlatform
''' <summary>
''' Builds recorder command frames and decodes recorder data blocks. Most members catch their own
''' exceptions and only log them, so callers get a default or partly filled result instead of an
''' error.
''' </summary>
Public Class ClassTrackRecorderManager
    ''' <summary>
    ''' Shared sender used by every overload that takes a ClassGBMsgContent; the terminal-id
    ''' overloads send through the ClassTerminalManager they are given instead.
    ''' </summary>
    Dim smt As New ClassSendMsgToTerminal

    ''' <summary>
    ''' Raised by UnEscapeRecorderData once for each frame it finds: this event when the frame's
    ''' last byte equals the XOR of all its other bytes, recErrorPacket otherwise. The sender is the
    ''' buffer being scanned at that point in the recursion, not necessarily the caller's original
    ''' array, and packet holds the whole frame from header to checksum.
    ''' </summary>
    Public Event recEntirePacket(ByVal sender As Object, ByVal packet() As Byte, ByVal cmd As ClassTrackRecorderBasic.TrackRecordControlCmd)
    Public Event recErrorPacket(ByVal sender As Object, ByVal packet() As Byte, ByVal cmd As ClassTrackRecorderBasic.TrackRecordControlCmd)

#Region "速度状态"
    ''' <summary>
    ''' Reads fixed 6-byte records: a 5-byte clock with seconds taken as zero, then one speed byte.
    ''' A 12-byte input gives two records.
    ''' </summary>
    Public Function CmdGetTrackRecorderSpeedBlock(ByVal data() As Byte) As List(Of ClassTrackRecorderSpeedBlock)
        CmdGetTrackRecorderSpeedBlock = New List(Of ClassTrackRecorderSpeedBlock)
        Try
            Dim pos As Integer = 0
            Dim trsb As ClassTrackRecorderSpeedBlock

            ' A trailing record shorter than 6 bytes makes the clock read or the speed index
            ' throw. The record is then dropped, and the list keeps every complete record before
            ' it.
            Do While pos < data.Length
                trsb = New ClassTrackRecorderSpeedBlock
                With trsb
                    .CurrentTime = CmdGetTrackRecorderClock(data, pos, 5)
                    pos += 5
                    .CurrentSpeed = data(pos)
                    pos += 1
                End With
                CmdGetTrackRecorderSpeedBlock.Add(trsb)
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderSpeedBlock")
        End Try
    End Function
#End Region

#Region "单程超时驾驶"
    ''' <summary>
    ''' Reads fixed 28-byte records: an 18-byte driver ID, then a 5-byte start clock and a 5-byte
    ''' end clock. A 56-byte input yields two entries, and an incomplete tail is dropped through the
    ''' logged exception.
    ''' </summary>
    Public Function CmdGetTrackRecorderSingleDriverOverTime(ByVal data() As Byte) As List(Of ClassTrackRecorderSingleDriverOverTime)
        CmdGetTrackRecorderSingleDriverOverTime = New List(Of ClassTrackRecorderSingleDriverOverTime)
        Try
            Dim pos As Integer = 0
            Dim trit As ClassTrackRecorderSingleDriverOverTime

            Do While pos < data.Length
                trit = New ClassTrackRecorderSingleDriverOverTime
                With trit
                    .DriverID = GetStringFromByteArray(data, 18, pos)
                    pos += 18
                    .StartTime = CmdGetTrackRecorderClock(data, pos, 5)
                    pos += 5
                    .EndTime = CmdGetTrackRecorderClock(data, pos, 5)
                    pos += 5
                End With
                CmdGetTrackRecorderSingleDriverOverTime.Add(trit)
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderSingleDriverOverTime")
        End Try
    End Function
#End Region

#Region "当前驾驶员代码和驾驶员证号码"
    ''' <summary>
    ''' Builds the 21-byte driver block that CmdGetTrackRecorderDriverCode reads back: the BCD
    ''' driver code starts at offset 0 and the driver ID at offset 3, with unused bytes left zero.
    ''' </summary>
    Private Function CmdBatchDriverCode(ByVal trdcdb As ClassTrackRecorderDriverCodeDataBlock) As Array
        Dim tmp(20) As Byte
        Try
            Dim pos As Integer = 0
            Dim t() As Byte 'temp storage

            With trdcdb
                t = GetBCDArray(.DriverCode)
                Array.Copy(t, 0, tmp, pos, t.Length)
                ' The driver code field is 3 bytes wide, so the ID always starts at offset 3
                ' whatever length GetBCDArray returned. A code array longer than 3 bytes would be
                ' partly overwritten by the ID.
                pos += 3

                ' Offset 3 leaves 18 bytes for the ID. If the converted ID is longer, Array.Copy
                ' throws before copying, and the block is returned with only the driver code
                ' filled.
                t = ConvertStringToArray(.DriverID)
                Array.Copy(t, 0, tmp, pos, t.Length)
                pos += 3
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdBatchDriverCode")
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' Mirrors CmdBatchDriverCode: 3 BCD bytes at offset 0 give DriverCode, and 18 bytes from
    ''' offset 3 give DriverID, so the input must be at least 21 bytes. If it is shorter, the
    ''' returned object keeps whatever fields were set before the failure.
    ''' </summary>
    Public Function CmdGetTrackRecorderDriverCode(ByVal data() As Byte) As ClassTrackRecorderDriverCodeDataBlock
        CmdGetTrackRecorderDriverCode = New ClassTrackRecorderDriverCodeDataBlock
        Try
            Dim pos As Integer = 0
            Dim t() As Byte

            With CmdGetTrackRecorderDriverCode
                ReDim t(2)
                Array.Copy(data, pos, t, 0, t.Length)
                .DriverCode = GetBCDStr(t)
                pos += 3

                .DriverID = GetStringFromByteArray(data, 18, pos)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderDriverCode")
        End Try
    End Function
#End Region

#Region "小时里程数据"
    ''' <summary>
    ''' Reads fixed 8-byte records: a 3-byte mileage, then a 5-byte clock without seconds.
    ''' </summary>
    Public Function CmdGetTrackRecorderMileData(ByVal data() As Byte) As List(Of ClassTrackRecorderMileDataBloack)
        CmdGetTrackRecorderMileData = New List(Of ClassTrackRecorderMileDataBloack)
        Try
            Dim pos As Integer = 0
            Dim mile As ClassTrackRecorderMileDataBloack
            Dim temp As Integer

            Do While pos < data.Length
                mile = New ClassTrackRecorderMileDataBloack
                ' The three mileage bytes are joined with the first byte most significant. For
                ' example, 00 01 2C gives 0x00012C = 300.
                temp = data(pos)
                pos += 1
                temp <<= 8
                temp += data(pos)
                pos += 1
                temp <<= 8
                temp += data(pos)
                pos += 1

                ' The raw value counts tenths, so 300 becomes 30.0. Dividing by 10.0 keeps the
                ' fraction, which an integer division would drop.
                mile.Mile = temp / 10.0

                mile.CurrentTime = CmdGetTrackRecorderClock(data, pos, 5)
                pos += 5

                CmdGetTrackRecorderMileData.Add(mile)
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderMileData")
        End Try
    End Function
#End Region

#Region "VIN号 车牌号码 车牌分类数据块"
    ''' <summary>
    ''' Lays out the 41-byte vehicle block: VIN at offset 0 (17 bytes), plate number at offset 17
    ''' (12 bytes) and plate type at offset 29 (12 bytes). Shorter strings leave zero bytes after
    ''' them inside their field.
    ''' </summary>
    Private Function CmdBatchVinVnoVtype(ByVal trvvv As ClassTrackRecorderVINVnoVtype) As Array
        Dim tmp(40) As Byte
        Try
            Dim data() As Byte
            With trvvv
                Dim pos As Integer = 0
                data = ConvertStringToArray(.Vin)
                Array.Copy(data, 0, tmp, pos, data.Length)
                pos += 17

                data = ConvertStringToArray(.Vno)
                Array.Copy(data, 0, tmp, pos, data.Length)
                pos += 12

                data = ConvertStringToArray(.VNoType)
                Array.Copy(data, 0, tmp, pos, data.Length)
                pos += 12
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdBatchVinVnoVtype")
            ' Unlike the other CmdBatch helpers, this one rethrows, for example when a converted
            ' string overruns its field. The calling CmdTrackRecordGatherUpdata overload then logs
            ' the error and sends nothing, instead of sending a half-filled block.
            Throw
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' Reads the layout written by CmdBatchVinVnoVtype: 17 VIN bytes from offset 0, then a plate
    ''' number field from offset 17 and a plate type field from offset 29. Each value is decoded
    ''' from its own fixed-size slice.
    ''' </summary>
    Public Function CmdGetTrackRecorderVINVnoVtype(ByVal data() As Byte) As ClassTrackRecorderVINVnoVtype
        CmdGetTrackRecorderVINVnoVtype = New ClassTrackRecorderVINVnoVtype
        Try
            Dim pos As Integer = 0
            Dim temp() As Byte

            With CmdGetTrackRecorderVINVnoVtype
                ReDim temp(16)
                Array.Copy(data, pos, temp, 0, temp.Length)
                .Vin = GetStringFromByteArray(temp)
                pos += temp.Length

                ' Shrinks the buffer to 9 bytes, so only offsets 17 to 25 are read as the plate
                ' number. The extra pos += 3 then skips the rest of the 12-byte field and lands on
                ' offset 29.
                ReDim Preserve temp(8)
                Array.Copy(data, pos, temp, 0, temp.Length)
                .Vno = GetStringFromByteArray(temp)
                pos += temp.Length
                pos += 3

                ' The plate type is read from the 8 bytes at offsets 29 to 36. The final pos += 4
                ' brings the position to 41, the block's full length.
                ReDim Preserve temp(7)
                Array.Copy(data, pos, temp, 0, temp.Length)
                .VNoType = GetStringFromByteArray(temp)
                pos += temp.Length
                pos += 4
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderVINVnoVtype")
        End Try
    End Function
#End Region

#Region "车辆特征系数"
    ''' <summary>
    ''' Encodes the coefficient as 3 bytes, most significant first; only the low 24 bits are kept.
    ''' For example, 3600 = 0x000E10 gives 00 0E 10.
    ''' </summary>
    Private Function CmdBatchVehicleSpecification(ByVal spc As Integer) As Array
        Dim tmp(2) As Byte
        Try
            Dim pos As Integer = 0
            ' And binds more loosely than >>, so each byte is shifted first and then masked to 0
            ' to 255 before it is stored.
            tmp(pos) = spc >> 16 And &HFF
            pos += 1
            tmp(pos) = spc >> 8 And &HFF
            pos += 1
            tmp(pos) = spc And &HFF
            pos += 1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdBatchVehicleSpecification")
        End Try
        Return tmp
    End Function

    ''' <summary>
    ''' Inverse of CmdBatchVehicleSpecification: three bytes are joined most significant first, so
    ''' 00 0E 10 gives 3600. With fewer than 3 bytes, the value built so far is returned, already
    ''' shifted.
    ''' </summary>
    Public Function CmdGetTrackRecorderVehicleSpecification(ByVal data() As Byte) As Integer
        Dim tmp As Integer = 0
        Try
            Dim pos As Integer = 0

            tmp += data(pos)
            pos += 1
            tmp <<= 8
            tmp += data(pos)
            pos += 1
            tmp <<= 8
            tmp += data(pos)
            pos += 1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderVehicleSpecification")
        End Try
        Return tmp
    End Function
#End Region

#Region "外部供电记录数据块"

#End Region

#Region "记录仪状态信号配置信息"

#End Region

#Region "记录仪测速脉冲系数"

#End Region

#Region "初次安装日期"

#End Region

#Region "设备状态数据"

#End Region

#Region "行驶速度记录数据"

#End Region

#Region "事故超时疲劳驾驶记录数据"

#End Region

#Region "外部供电记录数据"

#End Region

#Region "参数修改记录数据"

#End Region

#Region "速度状态日志数据"

#End Region

#Region "发生 持续 超速 (指令20040和20041)"

    ''' <summary>
    ''' Expects a 6-byte clock that includes seconds as StopTime, followed by (speed, status) byte
    ''' pairs until the end of the data. An odd trailing byte makes the status read throw, and the
    ''' pairs read before it are kept.
    ''' </summary>
    Public Function CmdGetTrackRecorderIssueSpeedData(ByVal data() As Byte) As ClassTrackRecorderIssueDataBlock
        CmdGetTrackRecorderIssueSpeedData = New ClassTrackRecorderIssueDataBlock
        Try
            Dim pos As Integer = 0
            Dim irsub As ClassTrackRecorderIssueDataBlockBasic

            With CmdGetTrackRecorderIssueSpeedData
                .StopTime = CmdGetTrackRecorderClock(data, pos, 6)
                pos += 6

                Do While pos < data.Length
                    irsub = New ClassTrackRecorderIssueDataBlockBasic
                    irsub.Speed = data(pos)
                    pos += 1
                    irsub.SetSatus(data(pos))
                    pos += 1
                    .SpeedAndStatus.Add(irsub)
                Loop

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderIssueSpeedData")
        End Try
    End Function
#End Region

#Region "时钟"
    ''' <summary>
    ''' Builds the 6-byte clock block in the same order CmdGetTrackRecorderClock decodes it: year,
    ''' month, day, hour, minute, second, each as a plain binary byte taken from the local clock.
    ''' </summary>
    Private Function CmdBatchClockData() As Array
        Dim tmp(5) As Byte
        Try
            Dim pos As Integer = 0

            ' Only the two-digit year is sent, and the decoder adds 2000 back.
            tmp(pos) = Now.Year Mod 100
            pos += 1
            tmp(pos) = Now.Month
            pos += 1
            tmp(pos) = Now.Day
            pos += 1
            tmp(pos) = Now.Hour
            pos += 1
            tmp(pos) = Now.Minute
            pos += 1
            tmp(pos) = Now.Second
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdBatchClockData")
        End Try
        Return tmp

    End Function

    ''' <summary>
    ''' Decodes length bytes starting at startPos as plain binary values, not BCD. The first byte is
    ''' added to 2000 to get the year. A length of 5 means the block has no seconds byte.
    ''' </summary>
    Public Function CmdGetTrackRecorderClock(ByVal tmp() As Byte, ByVal startPos As Integer, ByVal length As Integer) As DateTime
        Try
            Dim data(length - 1) As Byte
            Array.Copy(tmp, startPos, data, 0, data.Length)
            Dim seconds As Byte
            ' Any length other than 5 reads the seconds from the sixth byte. A length below 6
            ' therefore fails on that index, and a length below 5 fails earlier, when building the
            ' DateTime.
            If data.Length = 5 Then
                seconds = 0
            Else
                seconds = data(5)
            End If
            ' Out-of-range field values, such as month 0 or day 32, make the DateTime constructor
            ' throw, and the exception is passed on to the caller.
            Return New DateTime(2000 + data(0), data(1), data(2), data(3), data(4), seconds)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderClock")
            Throw
        End Try
        ' On a short buffer or an invalid date, the exception is logged and passed on to the
        ' caller.
        Return Now
    End Function
    ''' <summary>
    ''' Same decoding as the overload above, applied to the whole array. Five bytes mean seconds are
    ''' zero; otherwise seconds come from the sixth byte, and bytes after the sixth are ignored.
    ''' </summary>
    Public Function CmdGetTrackRecorderClock(ByVal data() As Byte) As DateTime
        Try
            Dim seconds As Byte
            If data.Length = 5 Then
                seconds = 0
            Else
                seconds = data(5)
            End If
            Return New DateTime(2000 + data(0), data(1), data(2), data(3), data(4), seconds)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderClock")
            Throw
        End Try
        Return Now
    End Function
#End Region

#Region "中心对记录仪数据采集命令的应答"
    ''' <summary>
    ''' Splits the reply into a 2-byte acknowledged serial number, a 1-byte command and the data
    ''' block that follows. The data block stops one byte short of the end of the input.
    ''' </summary>
    Public Function CmdGetTrackRecorderGatherUploadData(ByVal data() As Byte) As ClassTrackRecorderGatherDataUpload
        CmdGetTrackRecorderGatherUploadData = New ClassTrackRecorderGatherDataUpload
        Try
            Dim pos As Integer = 0
            Dim temp() As Byte 'temp

            With CmdGetTrackRecorderGatherUploadData
                .AckSerialNo = GetWordFromByte(data, pos)
                pos += 2

                .Cmd = data(pos)
                pos += 1

                ' The block length is data.Length minus 4: 2 serial bytes, 1 command byte and the
                ' final byte left out. For example, 10 input bytes give a 6-byte block taken from
                ' offsets 3 to 8.
                ReDim temp(data.Length - 2 - 1 - 1)
                Array.Copy(data, pos, temp, 0, temp.Length)

                .DataBlock = temp
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTrackRecorderGatherUploadData")
        End Try
    End Function
#End Region

#Region "记录仪数据采集命令"
    ''' <summary>
    ''' 设置记录仪时钟
    ''' </summary>
    ''' <param name="terminalId">终端Id</param>
    ''' <param name="tm">ClassTerminalManager</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalId As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte)
        Try
            Dim trrc As ClassTrackRecorderBasic.TrackRecordControlCmd
            Dim data() As Byte

            trrc = ClassTrackRecorderBasic.TrackRecordControlCmd.设置记录仪时钟
            ' The clock bytes are wrapped in a framed packet with the set-clock command. The
            ' frame's XOR checksum covers the time values, so they are read once, when the frame
            ' is built.
            data = EscapeRecorderData(trrc, CmdBatchClockData)
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录仪参数下传命令, terminalId, data, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "设置记录仪时钟")
        End Try
    End Sub

    ''' <summary>
    ''' 设置记录仪时钟
    ''' </summary>
    ''' <param name="mc">消息内容</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte)
        Try
            Dim trrc As ClassTrackRecorderBasic.TrackRecordControlCmd
            Dim data() As Byte

            trrc = ClassTrackRecorderBasic.TrackRecordControlCmd.设置记录仪时钟
            data = EscapeRecorderData(trrc, CmdBatchClockData)
            ' Same frame as the terminal-id overload, but sent straight to the SIM card and
            ' connection held in mc, asking for an acknowledgement.
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录仪参数下传命令, mc.SimCard, data, mc.TITCP, crcList, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "设置记录仪时钟")
        End Try
    End Sub

    ''' <summary>
    ''' 设置车辆特征系数
    ''' </summary>
    ''' <param name="terminalId">终端Id</param>
    ''' <param name="tm">ClassTerminalManager</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    ''' <param name="spc">系数</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalId As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte, ByVal spc As Integer)
        Try
            Dim trrc As ClassTrackRecorderBasic.TrackRecordControlCmd
            Dim mcc() As Byte
            Dim data() As Byte
            trrc = ClassTrackRecorderBasic.TrackRecordControlCmd.设置车辆特征系数
            ' Three coefficient bytes become a 10-byte frame, and EscapeRecorderData returns 11
            ' bytes once it puts the command byte in front.
            mcc = CmdBatchVehicleSpecification(spc)
            data = EscapeRecorderData(trrc, mcc)
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录仪参数下传命令, terminalId, data, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "设置车辆特征系数")
        End Try
    End Sub

    ''' <summary>
    ''' 设置车辆特征系数
    ''' </summary>
    ''' <param name="mc">消息内容</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    ''' <param name="spc">系数</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte, ByVal spc As Integer)
        Try
            Dim trrc As ClassTrackRecorderBasic.TrackRecordControlCmd
            Dim mcc() As Byte
            Dim data() As Byte
            trrc = ClassTrackRecorderBasic.TrackRecordControlCmd.设置车辆特征系数
            mcc = CmdBatchVehicleSpecification(spc)
            data = EscapeRecorderData(trrc, mcc)
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录仪参数下传命令, mc.SimCard, data, mc.TITCP, crcList, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "设置车辆特征系数")
        End Try
    End Sub

    ''' <summary>
    ''' 设置记录仪中车辆VIN号车牌号分类
    ''' </summary>
    ''' <param name="terminalId">终端Id</param>
    ''' <param name="tm">ClassTerminalManager</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    ''' <param name="vin">vin号</param>
    ''' <param name="vno">车牌</param>
    ''' <param name="vtype">车牌分类</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalId As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte, ByVal vin As String, ByVal vno As String, ByVal vtype As String)
        Try
            Dim trrc As ClassTrackRecorderBasic.TrackRecordControlCmd
            Dim mcc() As Byte
            Dim data() As Byte
            Dim trvvv As ClassTrackRecorderVINVnoVtype

            trrc = ClassTrackRecorderBasic.TrackRecordControlCmd.设置记录仪中车辆VIN号车牌号分类

            trvvv = New ClassTrackRecorderVINVnoVtype
            With trvvv
                .Vin = vin
                .Vno = vno
                .VNoType = vtype
            End With

            ' A rethrow from CmdBatchVinVnoVtype lands in this method's handler, so the send below
            ' is skipped.
            mcc = CmdBatchVinVnoVtype(trvvv)
            data = EscapeRecorderData(trrc, mcc)
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录仪参数下传命令, terminalId, data, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "设置记录仪中车辆VIN号车牌号分类")
        End Try
    End Sub

    ''' <summary>
    ''' 设置记录仪中车辆VIN号车牌号分类
    ''' </summary>
    ''' <param name="mc">消息内容</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    ''' <param name="vin">vin号</param>
    ''' <param name="vno">车牌</param>
    ''' <param name="vtype">车牌分类</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte, ByVal vin As String, ByVal vno As String, ByVal vtype As String)
        Try
            Dim trrc As ClassTrackRecorderBasic.TrackRecordControlCmd
            Dim mcc() As Byte
            Dim data() As Byte
            Dim trvvv As ClassTrackRecorderVINVnoVtype

            trrc = ClassTrackRecorderBasic.TrackRecordControlCmd.设置记录仪中车辆VIN号车牌号分类

            trvvv = New ClassTrackRecorderVINVnoVtype
            With trvvv
                .Vin = vin
                .Vno = vno
                .VNoType = vtype
            End With

            mcc = CmdBatchVinVnoVtype(trvvv)
            data = EscapeRecorderData(trrc, mcc)
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录仪参数下传命令, mc.SimCard, data, mc.TITCP, crcList, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "设置记录仪中车辆VIN号车牌号分类")
        End Try
    End Sub

    ''' <summary>
    ''' 设置驾驶员代码驾驶证号码
    ''' </summary>
    ''' <param name="terminalId">终端Id</param>
    ''' <param name="tm">ClassTerminalManager</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    ''' <param name="driverCode">驾驶员代码</param>
    ''' <param name="driverID">驾驶员证号码</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalId As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte, ByVal driverCode As String, ByVal driverID As String)
        Try
            Dim trrc As ClassTrackRecorderBasic.TrackRecordControlCmd
            Dim mcc() As Byte
            Dim data() As Byte
            Dim trdcdb As ClassTrackRecorderDriverCodeDataBlock

            trrc = ClassTrackRecorderBasic.TrackRecordControlCmd.设置驾驶员代码驾驶证号码

            trdcdb = New ClassTrackRecorderDriverCodeDataBlock
            With trdcdb
                .DriverCode = driverCode
                .DriverID = driverID
            End With

            ' If the driver ID overflows its field, the block still arrives here with only the
            ' driver code set, and it is sent that way.
            mcc = CmdBatchDriverCode(trdcdb)
            data = EscapeRecorderData(trrc, mcc)
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录仪参数下传命令, terminalId, data, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTrackRecordUpdata")
        End Try
    End Sub

    ''' <summary>
    ''' 设置驾驶员代码驾驶证号码
    ''' </summary>
    ''' <param name="mc">消息内容</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    ''' <param name="driverCode">驾驶员代码</param>
    ''' <param name="driverID">驾驶员证号码</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte, ByVal driverCode As String, ByVal driverID As String)
        Try
            Dim trrc As ClassTrackRecorderBasic.TrackRecordControlCmd
            Dim mcc() As Byte
            Dim data() As Byte
            Dim trdcdb As ClassTrackRecorderDriverCodeDataBlock

            trrc = ClassTrackRecorderBasic.TrackRecordControlCmd.设置驾驶员代码驾驶证号码

            trdcdb = New ClassTrackRecorderDriverCodeDataBlock
            With trdcdb
                .DriverCode = driverCode
                .DriverID = driverID
            End With

            mcc = CmdBatchDriverCode(trdcdb)
            data = EscapeRecorderData(trrc, mcc)
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录仪参数下传命令, mc.SimCard, data, mc.TITCP, crcList, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTrackRecordUpdata")
        End Try
    End Sub

    ''' <summary>
    ''' 记录仪数据采集命令
    ''' </summary>
    ''' <param name="terminalid">终端Id</param>
    ''' <param name="tm">ClassTerminalManager</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    ''' <param name="cmd">命令</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal terminalid As String, ByVal tm As ClassTerminalManager, ByVal crcList As ClassCrcSendByte, ByVal cmd As ClassTrackRecorderBasic.TrackRecordControlCmd)
        Try
            Dim mcc(0) As Byte

            ' Data collection requests are not framed: the whole payload is the single command
            ' byte, sent under a different message id from the parameter-setting overloads.
            mcc(0) = cmd
            tm.SendMsgToTerminal(EnumGBMsgDefine.行驶记录仪数据采集命令, terminalid, mcc, crcList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTrackRecordUpdata")
        End Try
    End Sub

    ''' <summary>
    ''' 记录仪数据采集命令
    ''' </summary>
    ''' <param name="mc">消息内容</param>
    ''' <param name="crcList">ClassCrcSendByte</param>
    ''' <param name="cmd">命令</param>
    Public Sub CmdTrackRecordGatherUpdata(ByVal mc As ClassGBMsgContent, ByVal crcList As ClassCrcSendByte, ByVal cmd As ClassTrackRecorderBasic.TrackRecordControlCmd)
        Try
            Dim mcc(0) As Byte

            mcc(0) = cmd
            smt.BatchSendMsg(EnumGBMsgDefine.行驶记录仪数据采集命令, mc.SimCard, mcc, mc.TITCP, crcList, EnumGBIsNeedAck.需要确认)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdTrackRecordUpdata")
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Walks a received buffer one frame at a time. It finds the next 55 7A header, checks or skips
    ''' the frame there, then calls itself on the bytes after it. Bytes before each header are
    ''' discarded, and the walk stops when no header remains or when an exception, such as a frame
    ''' cut short, is logged.
    ''' </summary>
    Public Sub UnEscapeRecorderData(ByVal data() As Byte)
        Dim pos As Integer
        Dim cmd As ClassTrackRecorderBasic.TrackRecordControlCmd

        Try
            pos = FindPackHead(data)
            If pos = -1 Then Exit Sub

            Dim start As Integer = pos
            ' The command byte sits right after the two header bytes.
            cmd = data(pos + 2)

            Select Case cmd
                ' Commands 250 and 251 are treated as 5-byte markers: no event is raised, and
                ' scanning resumes 5 bytes after the header.
                Case 250, 251 '结束符，不同分包命令
                    start += 5
                Case Else
                    ' The 16-bit length at header offset 3 counts only the data bytes. The frame
                    ' adds 6 header bytes and 1 checksum byte, so a length of 3 gives a 10-byte
                    ' frame. A buffer too short for that length makes the copy throw and ends the
                    ' walk.
                    Dim len As UInt16 = GetWordFromByte(data, pos + 3)
                    Dim t() As Byte
                    ReDim t(6 + len + 1 - 1)
                    Array.Copy(data, pos, t, 0, t.Length)

                    Dim i As Integer = 0
                    Dim [xor] As Byte = 0

                    ' XOR of every frame byte except the last, header included, the same rule
                    ' EscapeRecorderData uses when it writes the checksum.
                    Do While i < t.Length - 1
                        [xor] = [xor] Xor t(i)
                        i += 1
                    Loop

                    If t(t.Length - 1) = [xor] Then
                        RaiseEvent recEntirePacket(data, t, cmd)
                    Else
                        RaiseEvent recErrorPacket(data, t, cmd)
                    End If

                    ' start now points at the first byte after this frame.
                    start += t.Length
            End Select

            Dim batch() As Byte
            ' When the frame ended exactly at the buffer's end, this gives an empty array.
            ' FindPackHead then returns -1 and the recursion stops.
            ReDim batch(data.Length - start - 1)

            Array.Copy(data, start, batch, 0, batch.Length)
            ' The recursion goes one level deeper for each frame, so a buffer holding many frames
            ' uses stack space in proportion to their number.
            UnEscapeRecorderData(batch)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UnEscapeRecorderData")
        End Try
    End Sub


    ''' <summary>
    ''' Returns the index of the first 55 7A byte pair, or -1 if there is none. An array of fewer
    ''' than 2 bytes never enters the loop and gives -1.
    ''' </summary>
    Private Function FindPackHead(ByVal data() As Byte) As Integer
        Dim pos As Integer = 0
        Try
            Do While pos < data.Length - 1
                If (data(pos)) = &H55 And (data(pos + 1) = &H7A) Then
                    Return pos
                End If
                pos += 1
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FindPackHead")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Builds a frame of AA 75, the command, the data length in 2 bytes, one byte left at zero, the
    ''' data and an XOR checksum. For 3 data bytes, the frame is 10 bytes long.
    ''' </summary>
    Private Function EscapeRecorderData(ByVal cmd As ClassTrackRecorderBasic.TrackRecordControlCmd, ByVal data() As Byte) As Array
        ' The frame size is 6 header bytes, plus the data, plus 1 checksum byte.
        Dim pack(6 + data.Length + 1 - 1) As Byte
        Dim pos, t As Integer
        Dim len As UInt16
        Dim p() As Byte
        Dim [xor] As Byte

        Try
            pos = 0
            pack(pos) = &HAA
            pos += 1
            pack(pos) = &H75
            pos += 1
            pack(pos) = cmd
            pos += 1

            len = data.Length
            p = ConvertShortToArray(len)
            pack(pos) = p(0)
            pos += 1
            pack(pos) = p(1)
            ' Skipping 2 places leaves header index 5 at zero, so the data always starts at offset
            ' 6.
            pos += 2

            If data.Length > 0 Then
                Array.Copy(data, 0, pack, pos, data.Length)
                pos += data.Length
            End If

            [xor] = 0
            t = 0
            ' pack.Length - 1 excludes the checksum slot, which is still zero here. The XOR
            ' therefore covers exactly the header and data, and pos has already reached that last
            ' slot.
            Do While t < pack.Length - 1
                [xor] = [xor] Xor pack(t)
                t += 1
            Loop
            pack(pos) = [xor]

            ' Grows p to one byte more than the frame, then puts the command byte in front. The
            ' result is the command followed by the complete frame, for example 11 bytes for 3
            ' data bytes.
            ReDim Preserve p(pack.Length)
            p(0) = cmd

            Array.Copy(pack, 0, p, 1, pack.Length)

            Return p
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "EscapeRecorder")
        End Try
        ' Reached only after an exception. The frame is returned as far as it was built, without
        ' the leading command byte.
        Return pack
    End Function

End Class
End Namespace
