Namespace GBPlatform
Public Class ClassVehicleControlManager
    ''' <summary>
    ''' Holds sent commands keyed by their UShort serial number. The Synchronized wrapper serializes
    ''' each individual Hashtable call across threads, but a ContainsKey followed by Remove is still
    ''' two separate calls.
    ''' </summary>
    Private vcmList As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' Returns the command stored under serialNo, or Nothing when none is stored or the lookup
    ''' throws.
    ''' </summary>
    Private Function GetOriVehicleControl(ByVal serialNo As UShort) As ClassGBVehicleControl
        Try
            If vcmList.ContainsKey(serialNo) Then
                Return vcmList.Item(serialNo)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOriVehicleControl")
        End Try
        Return Nothing
    End Function
    Public Sub AddSendCmd(ByVal vc As ClassGBVehicleControl, ByVal serialNo As UShort)
        ' Hashtable.Add throws ArgumentException when serialNo is already present. The exception
        ' is not caught here, so it reaches the caller.
        vcmList.Add(serialNo, vc)
    End Sub
    ''' <summary>
    ''' Removing a serial number that is not present does nothing.
    ''' </summary>
    Public Sub RemoveSendCmd(ByVal serialNo As UShort)
        If vcmList.ContainsKey(serialNo) Then
            vcmList.Remove(serialNo)
        End If
    End Sub
    Public Function GetSendCmdByte(ByVal vc As ClassGBVehicleControl) As Byte
        ' The byte holds only the control flag, not the serial number. A Nothing vc throws
        ' NullReferenceException to the caller.
        Return vc.ToByte

    End Function
End Class
Public Class ClassGBVehicleControl
    Private serialNoValue As UShort '消息流水号，按发送先后顺序，从0循环累加。
    Private controlFlagValue As New ClassGBVehicleControlFlag '控制类型标志
    '0－车门解锁、1－车门加锁
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Try
            With Me
                .ControlFlag.FromByte(body(0))
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBVehicleControl_FromBytes")
        End Try
        Return False
    End Function
    Public Function ToByte() As Byte
        Try
            Return Me.ControlFlag.ToByte
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBVehicleControl_ToByte")
        End Try
        ' Nothing as a Byte is 0, so a failure returns 0.
        Return Nothing
    End Function
    Public Property SerialNo() As UShort
        Get
            Return Me.serialNoValue
        End Get
        Set(ByVal value As UShort)
            Me.serialNoValue = value
        End Set
    End Property
    Public Property ControlFlag() As ClassGBVehicleControlFlag
        Get
            Return Me.controlFlagValue
        End Get
        Set(ByVal value As ClassGBVehicleControlFlag)
            Me.controlFlagValue = value
        End Set
    End Property
End Class
Public Class ClassGBVehicleControlFlag
    Public Enum 车门控制 As Byte
        车门解锁 = &H0
        车门加锁 = &H1
    End Enum
    Private doorValue As 车门控制
    ''' <summary>
    ''' The door state occupies bit 0. Door * 2^0 is computed as a Double and converted to Byte, so
    ''' 车门加锁 (1) gives &amp;H01 and 车门解锁 gives &amp;H00.
    ''' </summary>
    Public Function ToByte() As Byte
        Try
            Dim b As Byte
            Dim i As Integer = 0
            With Me
                b = .Door * 2 ^ i
                i += 1
            End With
            Return b
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetControlFlag_ToByte")
        End Try
        Return Nothing
    End Function
    Public Function FromByte(ByVal controlFlag As Byte) As Boolean
        Try
            Dim i As Integer = 0
            With Me
                ' Only bit 0 is kept, so &H03 decodes as 车门加锁 and the higher bits are ignored.
                .Door = (controlFlag >> i) And 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBVehicleControlFlag_FromByte")
        End Try
        Return False
    End Function
    Public Property Door() As 车门控制
        Get
            Return Me.doorValue
        End Get
        Set(ByVal value As 车门控制)
            Me.doorValue = value
        End Set
    End Property
End Class
''' <summary>
''' Groups the acknowledged serial number with position info and vehicle control state. The two
''' object fields start as Nothing until they are assigned.
''' </summary>
Public Class ClassGBVehicleControlACK
    Private ackSerialNoValue As UShort
    Private positioniNFOValue As ClassGBBasicPositionInfo
    Private vehicleControlValue As ClassGBVehicleControl
    Public Property AckSerialNo() As UShort
        Get
            Return Me.ackSerialNoValue
        End Get
        Set(ByVal value As UShort)
            Me.ackSerialNoValue = value
        End Set
    End Property
    Public Property PositionInfo() As ClassGBBasicPositionInfo
        Get
            Return Me.positioniNFOValue
        End Get
        Set(ByVal value As ClassGBBasicPositionInfo)
            Me.positioniNFOValue = value
        End Set
    End Property
    Public Property VehicleControl() As ClassGBVehicleControl
        Get
            Return Me.vehicleControlValue
        End Get
        Set(ByVal value As ClassGBVehicleControl)
            Me.vehicleControlValue = value
        End Set
    End Property
End Class
End Namespace
