' Builds a flat report row for a taxi call from either a voice call message or a regular call
' message. The constructor starts with empty text, the current time and unknown source and ack
' values, and either From method then overwrites all five properties from the message it is given.
Namespace Voice
Public Class ClassTaxiCallRecordReport
    Public Sub New()
        With Me
            .callContent = ""
            .callDate = Now
            .callPhone = ""
            .callSrc = EnumAccessDeviceType.未知
            .isAcked = EnumTaxiCallAckResult.未知_失败

        End With
    End Sub
    Public Property callPhone() As String
    Public Property callContent() As String
    Public Property callSrc() As EnumAccessDeviceType
    Public Property callDate() As Date = Now
    Public Property isAcked() As EnumTaxiCallAckResult

    Public Overrides Function ToString() As String
        With Me
            Return String.Format("callContent:{0}, callDate:{1}, callPhone:{2}, callSrc:{3}, isAcked:{4}", .callContent, .callDate, .callPhone, .callSrc, .isAcked)

        End With
    End Function

    Public Sub FromTaxiVoiceCallMsg(ByVal tcmTmp As ClassTaxiVoiceCallMsg)
        With Me
            .callContent = ""
            .callDate = tcmTmp.callDate
            .callPhone = tcmTmp.callPhone
            .callSrc = tcmTmp.callSrc
            .isAcked = tcmTmp.isAcked

        End With
    End Sub

    ''' <summary>
    ''' callContent becomes "从dep到dest". A callID of -2 or -1 forces the no-local-service or
    ''' system-failure ack result and ignores tcmTmp.isAcked; any other callID copies isAcked as it
    ''' is.
    ''' </summary>
    Public Sub FromTaxiCallMsg(ByVal tcmTmp As ClassTaxiCallMsg)
        With Me
            .callContent = String.Format("从{0}到{1}", tcmTmp.depAddr, tcmTmp.destAddr)
            .callDate = tcmTmp.callDate
            .callPhone = tcmTmp.callPhone
            .callSrc = tcmTmp.callSrc
            Select Case tcmTmp.callID
                Case -2 '当地无服务
                    .isAcked = EnumTaxiCallAckResult.当地无服务
                Case -1 '系统服务失败
                    .isAcked = EnumTaxiCallAckResult.系统服务失败
                Case Else
                    .isAcked = tcmTmp.isAcked
            End Select
        End With
    End Sub

End Class
End Namespace
