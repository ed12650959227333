' Models a terminal's work timetable for one weekday as 72 slots. Each slot is kept both as a
' ClassTerminalWorkSheetPoint object and as 5 bytes in a 360-byte buffer. UpdateData, AddData,
' RemoveData and ResetData change the object and its bytes together, so the buffer is ready to
' send or to show as hex through ToBytesString. FromBytesString goes the other way, cutting
' received bytes into 5-byte pieces that ClassTerminalWorkSheetPoint.FromBytes parses. The first
' byte of each slot is a flag whose bit fields ClassTerminalWorkSheetProperty reads and writes.
Namespace TerminalWorkSheet
''' <summary>
''' 终端工作时间表
''' </summary>
''' <remarks>一个终端时间表由0-72个时间点构成</remarks>
Public Class ClassTerminalWorkSheet
    Private workDayIndexValue As Integer 'WorkDayIndex 0==表示周天、其他的表示星期几
    Private workSheetPointValue(71) As ClassTerminalWorkSheetPoint  '时间表节点
    ''' <summary>
    ''' Slot n occupies bytes n*5 through n*5+4, so 72 slots of 5 bytes fill all 360.
    ''' </summary>
    Private workSheetDataValue(359) As Byte '用来写入、读取数据

    Public Property WorkDayIndex() As Integer
        Get
            Return workDayIndexValue
        End Get
        Set(ByVal value As Integer)
            workDayIndexValue = value
        End Set
    End Property


    Public Property workSheetPoint() As ClassTerminalWorkSheetPoint()
        Get
            Return workSheetPointValue
        End Get
        Set(ByVal value As ClassTerminalWorkSheetPoint())
            workSheetPointValue = value
        End Set
    End Property

    Public Sub New()
        ResetData()
    End Sub

#Region "添加数据、修改数据、删除数据"
    ''' <summary>
    ''' 更新数据
    ''' </summary>
    ''' <param name="twsp"></param>
    ''' <param name="workPointIndex"></param>
    ''' <remarks></remarks>
    Public Sub UpdateData(ByVal twsp As ClassTerminalWorkSheetPoint, ByVal workPointIndex As Integer)
        Me.workSheetPointValue(workPointIndex) = twsp
        Dim twspDatas() As Byte = twsp.ToBytes()
        ' Turns the slot number into a byte offset, so slot 3 writes bytes 15 to 19. An index
        ' above 71 throws, since this method has no handler.
        workPointIndex *= 5
        Array.Copy(twspDatas, 0, Me.workSheetDataValue, workPointIndex, twspDatas.Length)
    End Sub
    ''' <summary>
    ''' 添加数据 --此处工作类似于修改数据
    ''' </summary>
    ''' <param name="twsp"></param>
    ''' <param name="workPointIndex"></param>
    ''' <remarks></remarks>
    Public Sub AddData(ByVal twsp As ClassTerminalWorkSheetPoint, ByVal workPointIndex As Integer)
        UpdateData(twsp, workPointIndex)

    End Sub
    ''' <summary>
    ''' 删除数据
    ''' </summary>
    ''' <param name="workPointIndex"></param>
    ''' <remarks></remarks>
    Public Sub RemoveData(ByVal workPointIndex As Integer)
        ResetData(workPointIndex)
    End Sub
    ''' <summary>
    ''' Clears one slot to all-zero bytes, unlike ResetData() which fills the buffer with 0xFF, so a
    ''' removed slot looks different in the buffer from one never written. The slot's object is
    ''' reset to the defaults (start 0001, work time 300) even though its bytes do not encode those
    ''' defaults.
    ''' </summary>
    Public Sub ResetData(ByVal workPointIndex As Integer)
        Me.workSheetPointValue(workPointIndex) = New ClassTerminalWorkSheetPoint()
        workPointIndex *= 5
        Dim bs(4) As Byte
        For i As Integer = 0 To bs.Length - 1
            bs(i) = &H0
        Next
        Array.Copy(bs, 0, Me.workSheetDataValue, workPointIndex, bs.Length)

    End Sub
    Public Sub ResetData()
        ' 0xFF marks every byte as unset, and the constructor relies on this to start each
        ' timetable blank.
        For i As Integer = 0 To Me.workSheetDataValue.Length - 1
            Me.workSheetDataValue(i) = &HFF
        Next
        For i As Integer = 0 To Me.workSheetPointValue.Length - 1
            Me.workSheetPointValue(i) = New ClassTerminalWorkSheetPoint()
        Next

    End Sub

#End Region

#Region "从-至 "
    Public ReadOnly Property WorkSheetData() As Byte()
        Get
            Return workSheetDataValue
        End Get

    End Property
    ''' <summary>
    ''' Uppercase hex with no separators, two characters per byte, which gives 720 characters for
    ''' the default 360-byte buffer.
    ''' </summary>
    Public Function ToBytesString() As String
        Return BitConverter.ToString(workSheetDataValue).Replace("-", "")

    End Function
    Public Function FromBytesString(ByVal recBytes() As Byte) As Boolean
        Try
            Dim index As Integer = 0 '当前的workSheetdataValue中的位置

            ' The buffer becomes the caller's own array, so its length follows recBytes and later
            ' UpdateData calls write into that array.
            workSheetDataValue = recBytes
            Dim ptIndex As Integer = 0
            ' A length that is not a multiple of 5 makes the last Array.Copy throw, and more than
            ' 72 pieces make UpdateData throw. Both cases end with a logged exception and False,
            ' after the earlier slots have already been updated.
            Do While index < recBytes.Length

                Dim twsp As New ClassTerminalWorkSheetPoint()

                Dim twspByte(4) As Byte
                Array.Copy(recBytes, index, twspByte, 0, 5)

                Dim b As Boolean = twsp.FromBytes(twspByte)

                If b Then
                    UpdateData(twsp, ptIndex)
                End If
                index += 5
                ptIndex += 1
            Loop
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FromBytesString")
        End Try
        Return False
    End Function
#End Region

End Class
Public Class ClassTerminalWorkSheetPoint
    Private pointIndexValue As Integer 'Pointindex 时间节点的索引
    Private workPropertyValue As New ClassTerminalWorkSheetProperty
    Private startTimeValue As String
    Private workTimeValue As UInt16
    Public Sub New()
        StartTime = "0001"
        WorkTime = 300
    End Sub
    Public Property PointIndex() As Integer
        Get
            Return pointIndexValue
        End Get
        Set(ByVal value As Integer)
            pointIndexValue = value
        End Set
    End Property


    Public Property workProperty() As ClassTerminalWorkSheetProperty
        Get
            Return workPropertyValue
        End Get
        Set(ByVal value As ClassTerminalWorkSheetProperty)
            workPropertyValue = value
        End Set
    End Property

    ''' <summary>
    ''' 起始时间 格式HHMM
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartTime() As String
        Get
            Return startTimeValue
        End Get
        Set(ByVal value As String)
            startTimeValue = value
        End Set
    End Property

    Public Property WorkTime() As UInt16
        Get
            Return workTimeValue
        End Get
        Set(ByVal value As UInt16)
            workTimeValue = value

        End Set
    End Property
    ''' <summary>
    ''' 时间片转为5个字节
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToBytes() As Byte()
        Dim b(4) As Byte
        Dim i As Integer = 0
        b(i) = workProperty.workSheetFlag
        i += 1
        ' Each two-digit part is parsed as hexadecimal, so the digits go out as packed BCD.
        ' StartTime 0830 gives bytes 0x08 and 0x30, and FromBytes turns them back into text with
        ' X2 formatting. A StartTime shorter than four characters or containing non-hex digits
        ' throws here.
        b(i) = Convert.ToByte(Mid(StartTime, 1, 2), 16)

        i += 1
        b(i) = Convert.ToByte(Mid(StartTime, 3, 2), 16)

        i += 1
        ' Bytes 3 and 4 hold WorkTime in the order ConvertShortToArray produces. FromBytes reads
        ' them back at the same offset with GetShortFromByteArray.
        Dim dd() As Byte = ConvertShortToArray(WorkTime)
        Array.Copy(dd, 0, b, i, 2)

        Return b

    End Function
    Public Function FromBytes(ByVal b() As Byte) As Boolean
        Try
            If b.Length < 5 Then
                Return False
            End If
            Dim i As Integer = 0
            workProperty = New ClassTerminalWorkSheetProperty
            workProperty.workSheetFlag = b(i)
            i += 1
            StartTime = b(i).ToString("X2")
            i += 1
            StartTime = StartTime & b(i).ToString("X2")
            i += 1
            WorkTime = GetShortFromByteArray(b, i)
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function
    Public Function ToBytesString() As String
        Return BitConverter.ToString(ToBytes()).Replace("-", "")
    End Function
    Public Function FromBytesString(ByVal bs As String) As Boolean
        Dim b() As Byte = ConvertStringToBinary(bs)
        Return FromBytes(b)
    End Function

End Class
Public Class ClassTerminalWorkSheetProperty
    Private workSheetFlagValue As Byte

    ''' <summary>
    ''' 时间表（包括节点的标识）
    ''' </summary>
    ''' <remarks></remarks>
    Public Property workSheetFlag() As Byte
        Get
            Return workSheetFlagValue
        End Get
        Set(ByVal value As Byte)
            workSheetFlagValue = value
        End Set
    End Property

    ''' <summary>
    ''' GPS工作状态（下电前）
    ''' </summary>
    Public Property GpsWorkState() As EnumGpsWorkStateForWorkSheet
        Get
            ' Bits 3 and 4 of the flag. The setter clears them with mask 0xE7 before or-ing in the
            ' shifted value. For example, flag 0x80 with value 2 becomes 0x80 Or 0x10 = 0x90.
            Return (workSheetFlag >> 3) And &H3
        End Get
        Set(ByVal value As EnumGpsWorkStateForWorkSheet)
            workSheetFlag = (workSheetFlag And &HE7) Or (value << 3)
        End Set
    End Property

    Public Property PowerOffMod() As EnumPowerOffForWorkSheet
        Get
            ' Bits 5 and 6, cleared by mask 0x9F. None of these properties touches bits 0 to 2.
            Return (workSheetFlag >> 5) And &H3
        End Get
        Set(ByVal value As EnumPowerOffForWorkSheet)
            workSheetFlag = (workSheetFlag And &H9F) Or (value << 5)
        End Set
    End Property

    Public Property IsWorkSheetEnabled() As EnumIsWorkSheetEnabled
        Get
            ' Bit 7 alone. Shifting a Byte right by 7 leaves 0 or 1.
            Return workSheetFlag >> 7
        End Get
        Set(ByVal value As EnumIsWorkSheetEnabled)
            workSheetFlag = (workSheetFlag And &H7F) Or (value << 7)
        End Set
    End Property

    Public Sub New()
        ' The flag starts at 0, so these three setters decide bits 3 to 7 and leave bits 0 to 2 at
        ' zero.
        Me.GpsWorkState = EnumGpsWorkStateForWorkSheet.常开
        IsWorkSheetEnabled = EnumIsWorkSheetEnabled.无效
        Me.PowerOffMod = EnumPowerOffForWorkSheet.定时
    End Sub
End Class
End Namespace
