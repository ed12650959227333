''' <summary>
''' Pairs a tid string with a target channel byte. Both are set by the constructor and can be
''' changed through their properties. The summaries describe the channel as the one to hang up and
''' tid as the owning fleet.
''' </summary>
Public Class ClassTaxiChairman
    Private targetChannelValue As Byte
    ''' <summary>
    ''' 挂断的通道
    ''' </summary>
    Public Property TargetChannel() As Byte
        Set(ByVal value As Byte)
            Me.targetChannelValue = value
        End Set
        Get
            Return Me.targetChannelValue
        End Get
    End Property
    ''' <summary>
    ''' 隶属的车队id
    ''' </summary>
    Private tidValue As String
    Public Property tid() As String
        Set(ByVal value As String)
            Me.tidValue = value
        End Set
        Get
            Return Me.tidValue
        End Get
    End Property

    Public Sub New(ByVal tid As String, ByVal targetChannel As Byte)
        Me.tid = tid
        Me.TargetChannel = targetChannel
    End Sub
End Class
