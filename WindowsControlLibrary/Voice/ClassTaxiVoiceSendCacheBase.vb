' Holds one pending outbound voice packet for the resend cache: the raw bytes, the tid, the
' command and the TITCP connection used to resend it. The constructor stamps SendTime with the
' current time, and the cache sets it again on Add. SendTime alone decides when the entry expires
' and which entry GetHeadCache returns as the oldest.
Namespace Voice
<Serializable()> Public Class ClassTaxiVoiceSendCacheBase
    Public Sub New()
        sendTimeValue = Now
    End Sub

    Public Overrides Function ToString() As String
        ' Renders SendBytes as dash-separated hex; BitConverter.ToString throws if SendBytes was
        ' never set.
        Return String.Format("msgId:{0},ba:{1},st:{2},tid:{3}", Me.MsgID, BitConverter.ToString(Me.SendBytes), Me.SendTime, Me.Tid)
    End Function

    Private sendBytesValue() As Byte
    Public Property SendBytes() As Byte()
        Get
            Return sendBytesValue
        End Get
        Set(ByVal value As Byte())
            sendBytesValue = value
        End Set
    End Property
    Private tidValue As String
    Public Property Tid() As String
        Get
            Return tidValue
        End Get
        Set(ByVal value As String)
            tidValue = value
        End Set
    End Property

    ''' <summary>
    ''' 为何要发送时间，时间一长可以作废
    ''' </summary>
    Private sendTimeValue As Date
    Public Property SendTime() As Date
        Get
            Return sendTimeValue
        End Get
        Set(ByVal value As Date)
            sendTimeValue = value
        End Set
    End Property
    Private msgIdValue As EnumVoiceCmd
    Public Property MsgID() As EnumVoiceCmd
        Get
            Return msgIdValue
        End Get
        Set(ByVal value As EnumVoiceCmd)
            msgIdValue = value
        End Set
    End Property

    Private itcpValue As TITCP
    Public Property Itcp() As TITCP
        Get
            Return itcpValue
        End Get
        Set(ByVal value As TITCP)
            itcpValue = value
        End Set
    End Property
End Class
End Namespace
