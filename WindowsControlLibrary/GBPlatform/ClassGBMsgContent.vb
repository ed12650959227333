' Holds the header values and body bytes of one message plus a free-form Tag and a TITCP object.
' The properties only store values: nothing here checks that MsgLen matches Msgbody or that the
' sub-packet fields agree. ToString puts all header values and the body into one line.
Namespace GBPlatform

Public Class ClassGBMsgContent
    Private tagValue As Object
    ''' <summary>
    ''' Each instance starts with its own TITCP built with this class name as the argument, which
    ''' the TITCP property setter can replace.
    ''' </summary>
    Private itcpValue As New TITCP("ClassGBMsgContent")

#Region "Property"
    Public Property Tag As Object
        Set(value As Object)
            tagValue = value
        End Set
        Get
            Return tagValue
        End Get
    End Property

    Public Property TITCP As TITCP
        Set(value As TITCP)
            itcpValue = value
        End Set
        Get
            Return itcpValue
        End Get
    End Property

    ''' <summary>
    ''' 信息ID(消息ID)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MsgID() As EnumGBMsgDefine

    ''' <summary>
    ''' 分包
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsSplit() As IsPacketSplit
    ''' <summary>
    ''' 加密标志
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EnCrypt() As IsEncrypt
    ''' <summary>
    ''' 消息体长度(消息长度)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MsgLen() As UInt16
    ''' <summary>
    ''' 消息包总数
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SubPacketTotal() As UInt16
    ''' <summary>
    ''' 消息包序号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SubPacketSerialNo() As UInt16
    ''' <summary>
    ''' 终端手机号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SimCard() As String
    ''' <summary>
    ''' 消息流水号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SerialNo() As UInt16
    ''' <summary>
    ''' 消息体(消息包)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Msgbody() As Byte()
#End Region

    ''' <summary>
    ''' Msgbody is printed as dash-separated hex pairs through BitConverter.ToString, which throws
    ''' ArgumentNullException while Msgbody is still Nothing, so it must be set before this is
    ''' called.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return String.Format(".EnCrypt:{0}, .IsSplit:{1}, .Msgbody:{2}, .MsgID:{3}, .MsgLen:{4}, .SerialNo:{5}, .SimCard:{6}, .SubPacketSerialNo:{7}, .SubPacketTotal:{8}", _
                                 .EnCrypt, .IsSplit, BitConverter.ToString(.Msgbody), .MsgID, .MsgLen, .SerialNo, .SimCard, .SubPacketSerialNo, .SubPacketTotal)
        End With
    End Function
End Class

End Namespace
