' Holds an address request for one vehicle position and converts it to and from a compact byte
' layout. The layout is: command byte, name-length byte, UTF-8 vehicle number, longitude and
' latitude as Single, socket and index IDs as Int32, then a source byte, for 19 bytes plus the
' name. ToBytes and FromBytes mirror each other field by field. FromBytes ignores trailing bytes,
' which lets the response subclass append its own fields. Failures in either direction are logged
' and reported as Nothing or False.
Imports System.Text
<Serializable()> Public Class ClassAddrReq
    Implements IDisposable

    Private addrCmdValue As EnumAddrCmd
    Public Property AddrCmd() As EnumAddrCmd
        Get
            Return addrCmdValue
        End Get
        Set(ByVal value As EnumAddrCmd)
            addrCmdValue = value

        End Set
    End Property
  Public Sub New()
    ' Starting from an empty string keeps VehicleNoLen and ToBytes from passing Nothing to
    ' UTF8.GetBytes, which throws on it.
    Me.VehicleNo = String.Empty
  End Sub


  Public ReadOnly Property VehicleNoLen() As Byte
    Get
      ' Counts UTF-8 bytes rather than characters, so multibyte names take more room on the wire
      ' than their Length; the count must fit in one byte.
      Dim len As Byte = Encoding.UTF8.GetBytes(Me.VehicleNo).Length
      Return len

    End Get
  End Property
  Private vehicleNoValue As String
  Public Property VehicleNo() As String
    Get
      Return vehicleNoValue
    End Get
    Set(ByVal value As String)
      vehicleNoValue = value


    End Set
  End Property

  Private lngValue As Single
  Public Property Lng() As Single
    Get
      Return lngValue
    End Get
    Set(ByVal value As Single)
      lngValue = value
    End Set
  End Property

  Private latValue As Single
  Public Property Lat() As Single
    Get
      Return latValue
    End Get
    Set(ByVal value As Single)
      latValue = value
    End Set
  End Property

  Private socketIDValue As Integer
  Public Property SocketID() As Integer
    Get
      Return socketIDValue
    End Get
    Set(ByVal value As Integer)
      socketIDValue = value
    End Set
  End Property
  Private indexIDValue As Integer
  Public Property IndexID() As Integer
    Get
      Return indexIDValue
    End Get
    Set(ByVal value As Integer)
      indexIDValue = value
    End Set
  End Property
  Private cmdSrcValue As EnumAddrReqCmdSrc
  Public Property CmdSrc() As EnumAddrReqCmdSrc
    Get
      Return cmdSrcValue
    End Get
    Set(ByVal value As EnumAddrReqCmdSrc)
      cmdSrcValue = value
    End Set
  End Property
  Public Function ToBytes() As Array
    Dim index As Integer
    Try
        ' VB array bounds are upper indices, hence the final -1; a 5-byte vehicle number gives a
        ' 24-byte array, indices 0 to 23.
        Dim bs(2 + Me.VehicleNoLen + 4 + 4 + 4 + 4 + 1 - 1) As Byte
        index = 0
        ' The enum is narrowed to one byte here and again for CmdSrc, so its values must lie in
        ' 0..255.
        bs(index) = Me.AddrCmd
        index += 1

        bs(index) = Me.VehicleNoLen
        index += 1

        Dim bs1 As Byte() = Encoding.UTF8.GetBytes(Me.VehicleNo)
        Array.Copy(bs1, 0, bs, index, bs1.Length)
        index += bs1.Length

        ' BitConverter writes in the machine's byte order, so the reading side must use the same
        ' order.
        bs1 = BitConverter.GetBytes(Me.Lng)
        Array.Copy(bs1, 0, bs, index, bs1.Length)
        index += bs1.Length

        bs1 = BitConverter.GetBytes(Me.Lat)
        Array.Copy(bs1, 0, bs, index, bs1.Length)
        index += bs1.Length

        bs1 = BitConverter.GetBytes(Me.SocketID)
        Array.Copy(bs1, 0, bs, index, bs1.Length)
        index += bs1.Length

        bs1 = BitConverter.GetBytes(Me.IndexID)
        Array.Copy(bs1, 0, bs, index, bs1.Length)
        index += bs1.Length

        bs(index) = Me.CmdSrc
        Return bs
    Catch ex As Exception
        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAddrReq_Tobytes")

    End Try

    Return Nothing
    End Function


  Public Function FromBytes(ByVal addrReq As Byte()) As Boolean
    Dim index As Integer = 0
    Try

        ' This first check guarantees the 19 fixed bytes; the second check, made once the name
        ' length is known, guarantees the 17 fixed bytes after the name.
        If addrReq.Length < 1 + 1 + 4 + 4 + 4 + 4 + 1 Then
            Return False

        End If
        Me.AddrCmd = addrReq(index)
        index += 1

        Dim vehicleNoByteCount As Byte = addrReq(index)
        index += 1

        ' A zero count leaves VehicleNo unchanged, which is String.Empty for a new instance.
        If Not vehicleNoByteCount = 0 Then
            Dim bs1(vehicleNoByteCount - 1) As Byte
            Array.Copy(addrReq, index, bs1, 0, vehicleNoByteCount)
            Me.VehicleNo = Encoding.UTF8.GetString(bs1)
            index += vehicleNoByteCount
        End If
        If addrReq.Length < 1 + 1 + 4 + 4 + 4 + 4 + 1 + vehicleNoByteCount Then
            Return False
        End If
        Me.Lng = BitConverter.ToSingle(addrReq, index)
        index += 4

        Me.Lat = BitConverter.ToSingle(addrReq, index)
        index += 4

        Me.SocketID = BitConverter.ToInt32(addrReq, index)
        index += 4


        Me.IndexID = BitConverter.ToInt32(addrReq, index)
        index += 4

        ' Bytes after CmdSrc are ignored, which is how ClassAddrRsp reuses this parser on its
        ' longer buffer.
        Me.CmdSrc = addrReq(index)
        index += 1
        Return True
    Catch ex As Exception
        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAddrReq_Frombytes" & BitConverter.ToString(addrReq))
    End Try

    Return False
  End Function

    ''' <summary>
    ''' Returns a System.String that represents the current System.Object.
    ''' </summary>
    ''' <returns>A System.String that represents the current System.Object.</returns>
  Public Overrides Function ToString() As String
    Return String.Format("AddrCmd{0}, CmdSrc{1}, IndexID{2}, Lat{3}, Lng{4}, SocketID{5}, VehicleNo{6}, VehicleNoLen{7}", _
                         Me.AddrCmd, Me.CmdSrc, Me.IndexID, Me.Lat, Me.Lng, Me.SocketID, Me.VehicleNo, Me.VehicleNoLen)
  End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.AddrCmd = EnumAddrCmd.无
                Me.CmdSrc = EnumAddrReqCmdSrc.无
                Me.IndexID = 0
                ' Assigning Nothing to the Single and Integer properties stores 0; VehicleNo
                ' becomes Nothing, after which VehicleNoLen throws.
                Me.Lat = Nothing
                Me.Lng = Nothing
                Me.SocketID = Nothing
                Me.VehicleNo = Nothing

            End If

        End If
        Me.disposedValue = True
    End Sub

    ' 此代码添加 Visual Basic 是正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放在上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
