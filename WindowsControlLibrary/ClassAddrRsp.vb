' Extends the address request with the lookup outcome: a result byte plus a UTF-8 address with a
' 2-byte length prefix, appended after the request bytes. ToBytes serializes the request part
' through the base class and then enlarges the array. FromBytes parses the request part with a
' temporary ClassAddrReq and finds the appended fields by re-serializing it. recDate is set at
' construction and is not part of the byte form.
Imports System.Text
<Serializable()> _
Public Class ClassAddrRsp
    Inherits ClassAddrReq
    Implements IDisposable

  ''' <summary>
  ''' ClassAddrRsp的浅层复制
  ''' </summary>
  ''' <returns>复制结果</returns>
  ''' <remarks>对复杂类型数据修改可能会造成对方值变化</remarks>
  Public Function Clone() As ClassAddrRsp
    Return MemberwiseClone()
  End Function

  Public Sub New()
    Me.Addr = String.Empty
  End Sub

  Private addrResultValue As EnumAddrResult
  Public Property AddrResult() As EnumAddrResult
    Get
      Return addrResultValue
    End Get
    Set(ByVal value As EnumAddrResult)
      addrResultValue = value

    End Set
  End Property
  Public ReadOnly Property AddrLen() As UShort
    Get
      ' UTF-8 byte count stored as UShort, so the address may take at most 65535 bytes.
      Return Encoding.UTF8.GetBytes(Me.Addr).Length
    End Get

  End Property
  Private addrValue As String
  Public Property Addr() As String
    Get
      Return addrValue
    End Get
    Set(ByVal value As String)
      addrValue = value


    End Set
  End Property


  Private recDateValue As DateTime = Now()
    Public Property recDate As DateTime
        Get
            Return recDateValue

        End Get
        Set(value As DateTime)
            recDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Hides rather than overrides the base ToBytes, so a call through a ClassAddrReq reference
    ''' yields only the request bytes.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim index As Integer
        Try
            Dim bs As Byte() = MyBase.ToBytes()
            If bs Is Nothing Then
                Return Nothing
            End If

            index = bs.Length
            Dim len As UShort = Me.AddrLen

            ' Appends 1 + 2 + len bytes, e.g. a 24-byte request with a 9-byte address becomes 36
            ' bytes.
            Array.Resize(bs, bs.Length + 1 + 2 + len)

            bs(index) = Me.AddrResult
            index += 1
            Dim bs1 As Byte() = BitConverter.GetBytes(len)


            Array.Copy(bs1, 0, bs, index, bs1.Length)
            index += bs1.Length

            bs1 = Encoding.UTF8.GetBytes(Me.Addr)
            Array.Copy(bs1, 0, bs, index, bs1.Length)
            index += bs1.Length
            Return bs
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAddrRsp_TobYTES")

        End Try

        Return Nothing


    End Function
 
  ''' <summary>
  ''' Also hides the base FromBytes, so the address fields are parsed only when the variable is
  ''' typed ClassAddrRsp.
  ''' </summary>
  Public Function FromBytes(ByVal addBytes As Byte()) As Boolean
    Dim index As Integer
    Try
        Dim req As New ClassAddrReq
        Dim result As Boolean = req.FromBytes(addBytes)
        If Not result Then
            Return False
        End If
        Me.AddrCmd = req.AddrCmd
        Me.CmdSrc = req.CmdSrc
        Me.IndexID = req.IndexID
        Me.Lat = req.Lat
        Me.Lng = req.Lng
        Me.SocketID = req.SocketID
        Me.VehicleNo = req.VehicleNo
        ' Re-encoding the parsed request gives the offset of AddrResult, which is 19 plus the
        ' vehicle-number byte count, e.g. 24 for a 5-byte number.
        index = req.ToBytes().Length
        Me.AddrResult = addBytes(index)
        index += 1
        Dim addLen As UShort = BitConverter.ToUInt16(addBytes, index)
        index += 2
        ' A zero length leaves Addr as it was; a length that runs past the buffer makes GetString
        ' throw, so the method returns False.
        If Not addLen = 0 Then
            Me.Addr = Encoding.UTF8.GetString(addBytes, index, addLen)
        End If


        Return True
    Catch ex As Exception
        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAddrRsp_fROMbYTES")

    End Try
    Return False
End Function
    ''' <summary>
    ''' Shadows, so ToString called through Object or ClassAddrReq shows only the request fields.
    ''' </summary>
    Public Shadows Function ToString()
    Return String.Format("{0},AddrResult{1}, AddrLen{2}, Addr{3}", MyBase.ToString(), AddrResult, AddrLen, Addr)
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Only Addr and AddrResult are reset; the base Dispose(Boolean) is not called, so the
            ' request fields keep their values.
            If disposing Then
                Me.Addr = Nothing
                Me.AddrResult = EnumAddrResult.无


            End If

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.

    Public Sub Dispose() Implements IDisposable.Dispose
    ' 不要更改此代码。请将清理代码放在上面的 Dispose(ByVal disposing As Boolean) 中。
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

#End Region

End Class
