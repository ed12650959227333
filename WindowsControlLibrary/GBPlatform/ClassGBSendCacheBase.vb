' Holds one outgoing message as a serializable record with its raw bytes, send time, message ID
' and serial number, plus a ToString that prints all four.
Namespace GBPlatform
<Serializable()> Public Class ClassGBSendCacheBase
    Private sendBytesValue As Byte()
    Property SendBytes() As Byte()
        Get
            Return sendBytesValue
        End Get
        Set(ByVal value As Byte())
            sendBytesValue = value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to the moment the instance is created, so a record has a send time even if the
    ''' setter is never called.
    ''' </summary>
    Private sendTimeValue As Date = Now
    Property SendTime() As Date
        Get
            Return sendTimeValue
        End Get
        Set(ByVal value As Date)
            sendTimeValue = value
        End Set
    End Property
    Private msgIdValue As UInteger
    Property MsgID() As UInteger
        Get
            Return msgIdValue
        End Get
        Set(ByVal value As UInteger)
            msgIdValue = value
        End Set
    End Property
    Private serialNoValue As UShort
    Property SerialNo() As UShort
        Get
            Return serialNoValue
        End Get
        Set(ByVal value As UShort)
            serialNoValue = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        With Me
            ' BitConverter.ToString prints the bytes as dash-separated hex pairs, and it rejects a
            ' null array, so SendBytes must be set first.
            Return String.Format("msgId:{0},ba:{1},st:{2},sn:{3}", .MsgID, BitConverter.ToString(.SendBytes), .SendTime, .SerialNo)
        End With
    End Function

End Class
End Namespace
