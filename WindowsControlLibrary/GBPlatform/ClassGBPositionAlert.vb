' Maps a 32-bit alarm flag word onto 26 alarm properties, each holding 0 (否) or 1 (是), and back
' again. FromInt and ToInt walk the same bit sequence with a running index: bits 0 to 11, then a
' jump to bits 17 to 30. Bits 12 to 16 and bit 31 are neither read nor written, so they do not
' survive a round trip. ToString and ToStringTrace render the same properties as text for output
' and logging, in an order that differs from the bit order.
Imports System

Namespace GBPlatform
Public Class ClassGBPositionAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Enum EnumGBIsBitAlert As Byte
        否 = 0
        是 = 1
    End Enum

    ''' <summary>
    ''' Each property is set from one bit, shifted down to position 0 and masked with 1, so it is
    ''' always 0 or 1 whatever the other bits hold. For example, 131075 (bits 0, 1 and 17) sets
    ''' 紧急报警, 超速报警 and arrivalDest to 是 and every other property to 否. Returns True after all
    ''' assignments, and False only if an exception was logged.
    ''' </summary>
    Public Function FromInt(ByVal alertFlag As Integer) As Boolean
        Try
            Dim index As Integer = 0
            With Me
                .紧急报警 = alertFlag And 1
                index += 1
                .超速报警 = (alertFlag >> index) And 1
                index += 1
                .疲劳驾驶 = (alertFlag >> index) And 1
                index += 1
                .预警 = (alertFlag >> index) And 1
                index += 1
                .GNSS模块发生故障 = (alertFlag >> index) And 1
                index += 1
                .GNSS天线未接或被剪断 = (alertFlag >> index) And 1
                index += 1
                .GNSS天线短路 = (alertFlag >> index) And 1
                index += 1
                .终端主电源欠压 = (alertFlag >> index) And 1
                index += 1
                .终端主电源掉电 = (alertFlag >> index) And 1
                index += 1
                .终端LCD或显示器故障 = (alertFlag >> index) And 1
                index += 1
                .TTS模块故障 = (alertFlag >> index) And 1
                index += 1
                .摄像头故障 = (alertFlag >> index) And 1
                ' Skips bits 12 to 16, so the next property read is bit 17; this shift must stay
                ' in step with ToInt.
                index += 6
                .arrivalDest = (alertFlag >> index) And 1
                index += 1
                .当天累计驾驶超时 = (alertFlag >> index) And 1
                index += 1
                .超时停车 = (alertFlag >> index) And 1
                index += 1
                .进出区域 = (alertFlag >> index) And 1
                index += 1
                .进出路线 = (alertFlag >> index) And 1
                index += 1
                .路段行驶时间不足或过长 = (alertFlag >> index) And 1
                index += 1
                .路线偏离报警 = (alertFlag >> index) And 1
                index += 1
                .车辆VSS故障 = (alertFlag >> index) And 1
                index += 1
                .车辆油量异常 = (alertFlag >> index) And 1
                index += 1
                .车辆被盗 = (alertFlag >> index) And 1
                index += 1
                .车辆非法点火 = (alertFlag >> index) And 1
                index += 1
                .车辆非法位移 = (alertFlag >> index) And 1
                index += 1
                .碰撞报警 = (alertFlag >> index) And 1
                index += 1
                .侧翻报警 = (alertFlag >> index) And 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPositionAlert")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds the word by adding value × 2^index for each property, using the same index sequence
    ''' as FromInt. Because of this, FromInt(ToInt()) restores every property when each holds 0 or
    ''' 1. The arithmetic runs in Double and is converted back to Integer on each addition. A valid
    ''' result has bit 31 clear and is never negative, so -1 marks failure.
    ''' </summary>
    Public Function ToInt() As Integer
        Dim alertFlag As Integer = 0
        Try
            Dim index As Integer = 0
            With Me
                ' Properties are assumed to be 0 or 1, but the enum can hold any Byte. A larger
                ' value is multiplied into the sum and carries into higher bits. One large enough
                ' at a high index overflows Integer, which is caught and yields -1.
                alertFlag += .紧急报警 * 2 ^ index
                index += 1
                alertFlag += .超速报警 * 2 ^ index
                index += 1
                alertFlag += .疲劳驾驶 * 2 ^ index
                index += 1
                alertFlag += .预警 * 2 ^ index
                index += 1
                alertFlag += .GNSS模块发生故障 * 2 ^ index
                index += 1
                alertFlag += .GNSS天线未接或被剪断 * 2 ^ index
                index += 1
                alertFlag += .GNSS天线短路 * 2 ^ index
                index += 1
                alertFlag += .终端主电源欠压 * 2 ^ index
                index += 1
                alertFlag += .终端主电源掉电 * 2 ^ index
                index += 1
                alertFlag += .终端LCD或显示器故障 * 2 ^ index
                index += 1
                alertFlag += .TTS模块故障 * 2 ^ index
                index += 1
                alertFlag += .摄像头故障 * 2 ^ index
                ' Same five-bit gap as in FromInt: arrivalDest goes to bit 17, worth 131072.
                index += 6
                alertFlag += .arrivalDest * 2 ^ index
                index += 1
                alertFlag += .当天累计驾驶超时 * 2 ^ index
                index += 1
                alertFlag += .超时停车 * 2 ^ index
                index += 1
                alertFlag += .进出区域 * 2 ^ index
                index += 1
                alertFlag += .进出路线 * 2 ^ index
                index += 1
                alertFlag += .路段行驶时间不足或过长 * 2 ^ index
                index += 1
                alertFlag += .路线偏离报警 * 2 ^ index
                index += 1
                alertFlag += .车辆VSS故障 * 2 ^ index
                index += 1
                alertFlag += .车辆油量异常 * 2 ^ index
                index += 1
                alertFlag += .车辆被盗 * 2 ^ index
                index += 1
                alertFlag += .车辆非法点火 * 2 ^ index
                index += 1
                alertFlag += .车辆非法位移 * 2 ^ index
                index += 1
                alertFlag += .碰撞报警 * 2 ^ index
                index += 1
                alertFlag += .侧翻报警 * 2 ^ index
            End With
            Return alertFlag
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPositionAlertFlag")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 紧急报警 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 超速报警 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 疲劳驾驶 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 预警 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property GNSS模块发生故障 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property GNSS天线未接或被剪断 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property GNSS天线短路 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 终端主电源欠压 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 终端主电源掉电 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 终端LCD或显示器故障 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property TTS模块故障 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property arrivalDest As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 摄像头故障 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 当天累计驾驶超时 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 超时停车 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 进出区域 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 进出路线 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 路段行驶时间不足或过长 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 路线偏离报警 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 车辆VSS故障 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 车辆油量异常 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 车辆被盗 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 车辆非法点火 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 车辆非法位移 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 碰撞报警 As EnumGBIsBitAlert
    ''' <summary>
    ''' 0:否；1:是
    ''' </summary>
    Public Property 侧翻报警 As EnumGBIsBitAlert

    ''' <summary>
    ''' Yields 26 comma-separated digits with no labels, with CByte turning each enum into its
    ''' numeric value. A value is identified by its position, not a name, so a reader that splits on
    ''' commas depends on this exact order. In this order arrivalDest is the twelfth field and 侧翻报警
    ''' the last.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return CByte(.GNSS模块发生故障) & "," & CByte(.GNSS天线短路) & "," & CByte(.GNSS天线未接或被剪断) & "," & CByte(.TTS模块故障) & "," & CByte(.超时停车) & "," & CByte(.超速报警) & "," & CByte(.车辆VSS故障) & "," & CByte(.车辆被盗) & "," & CByte(.车辆非法点火) & "," _
                    & CByte(.车辆非法位移) & "," & CByte(.车辆油量异常) & "," & CByte(.arrivalDest) & "," & CByte(.当天累计驾驶超时) & "," & CByte(.紧急报警) & "," & CByte(.进出路线) & "," _
                    & CByte(.进出区域) & "," & CByte(.路段行驶时间不足或过长) & "," & CByte(.路线偏离报警) & "," & CByte(.碰撞报警) & "," & CByte(.疲劳驾驶) & "," & CByte(.摄像头故障) & "," & CByte(.预警) & "," _
                    & CByte(.终端LCD或显示器故障) & "," & CByte(.终端主电源掉电) & "," & CByte(.终端主电源欠压) & "," & CByte(.侧翻报警)
        End With
    End Function
    Public Function ToStringTrace() As String
        Try
            With Me
                ' String.Format calls ToString on each enum, so values appear as the member names
                ' 否 or 是 rather than digits. Here arrivalDest sits at {24}, unlike its place in
                ' ToString. The arguments must stay aligned with placeholders 0 to 25.
                Return String.Format(".GNSS模块发生故障 {0},GNSS天线短路 {1},GNSS天线未接或被剪断 {2},TTS模块故障 {3},超时停车 {4},超速报警 {5},车辆VSS故障{6}, .车辆被盗 {7},车辆非法点火 {8},车辆非法位移 {9},车辆油量异常 {10},当天累计驾驶超时 {11},紧急报警 {12},进出路线 {13}, .进出区域 {14},路段行驶时间不足或过长 {15},路线偏离报警 {16},碰撞报警 {17},疲劳驾驶 {18},摄像头故障 {19},预警 {20}, .终端LCD或显示器故障 {21},终端主电源掉电 {22},终端主电源欠压 {23},到达目的地：{24},侧翻报警:{25}", _
                    .GNSS模块发生故障, .GNSS天线短路, .GNSS天线未接或被剪断, .TTS模块故障, .超时停车, .超速报警, .车辆VSS故障, .车辆被盗, .车辆非法点火, .车辆非法位移, .车辆油量异常, .当天累计驾驶超时, .紧急报警, .进出路线, _
                    .进出区域, .路段行驶时间不足或过长, .路线偏离报警, .碰撞报警, .疲劳驾驶, .摄像头故障, .预警, _
                    .终端LCD或显示器故障, .终端主电源掉电, .终端主电源欠压, .arrivalDest, .侧翻报警)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToStringTrace")
        End Try
        ' Reached only after a formatting exception has been logged, so callers get an empty
        ' string instead of an error.
        Return String.Empty
    End Function
End Class
End Namespace
