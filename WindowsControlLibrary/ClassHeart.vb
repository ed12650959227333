' Builds and parses the text heartbeat a device sends, which has the form cmdhrt,<connect
' type>,<name>; and holds the device's name and connection type. ToBytes encodes the ToString text
' with the system default code page, which gives the byte form ClassHeartManager can send. FromStr
' reads fields the caller has already split, in order: command word, connect type, then name.
Imports System.IO.Ports

Public Class ClassHeart
    Implements IDisposable
    '心跳
    Private cmdName As String = "cmdhrt"
    Private nameValue As String
    Private connectTypeValue As EnumConnectType
    '编号，唯一确认设备，推荐使用设备的SIM卡号
    '设备类型,0工控网关，1列头设备，2子列设备
    Property Name As String
        Get
            Return Me.nameValue
        End Get
        Set(ByVal value As String)
            Me.nameValue = value
        End Set
    End Property
    Property ConnectType As EnumConnectType
        Get
            Return Me.connectTypeValue
        End Get
        Set(ByVal value As EnumConnectType)
            Me.connectTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' 把自己转换为byte数组
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToBytes() As Byte()
        Return System.Text.Encoding.Default.GetBytes(ToString())
    End Function
    ''' <summary>
    ''' 把自己转换为字符串
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' For example, Name "A1" with a connect type whose value is 1 gives "cmdhrt,1,A1;". A
        ' Nothing name gives "cmdhrt,1,;".
        Return Me.cmdName & "," & Me.ConnectType & "," & Me.Name & ";"
    End Function
    ''' <summary>
    ''' 用字符串赋值
    ''' </summary>
    ''' <param name="myStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FromStr(ByVal myStr() As String) As Boolean
        Try
            ' Fewer than three fields returns False and changes nothing, and any fields past the
            ' third are ignored.
            If myStr.Length < 3 Then Return False
            Me.cmdName = myStr(0)
            ' The text is converted to the enum implicitly. If that conversion throws, False is
            ' returned, but cmdName has already been replaced.
            Me.ConnectType = myStr(1)
            Me.Name = myStr(2)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
#Region "IDisposable Support"
    Private disposedValue As Boolean ' 检测冗余的调用

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                With Me
                    .cmdName = Nothing
                    .ConnectType = Nothing
                    .Name = Nothing
                End With
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
