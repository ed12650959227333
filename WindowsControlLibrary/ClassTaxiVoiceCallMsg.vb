''' <summary>
''' 客户呼入信息
''' </summary>
''' <remarks></remarks>
Public Class ClassTaxiVoiceCallMsg
    Public Property ackDate As Date = Now
    Public Property isAcked As Voice.EnumTaxiCallAckResult

    Public Property oprState As EnumDatabaseOprState

    ''' <summary>
    ''' 公司ID
    ''' </summary>
    Public Property companyID As String

    ''' <summary>
    ''' 索引，内部使用，对应列表中的位置
    ''' </summary>
    Public Property sn As Integer

    ''' <summary>
    ''' 呼入电话,用于与客户通话，发送数据短信
    ''' </summary>
    Public Property callPhone As String

    ''' <summary>
    ''' 呼叫者类型
    ''' </summary>
    Public Property callSrc As EnumTaxiCallType

    ''' <summary>
    ''' callID，其中高八位为主机的呼叫ID，低八位为格机的呼叫ID，每有新的客户呼入，主机的呼叫ID加1
    ''' </summary>
    Public Property callID As UInt16

    ''' <summary>
    ''' 呼叫时间 
    ''' </summary>
    Public Property callDate As Date = Now

    ''' <summary>
    ''' 接通或中断
    ''' </summary>
    Public Property callResult As Boolean

    ''' <summary>
    ''' 触发报警的通道号（认为是呼叫接入点）
    ''' </summary>
    Public Property callChannel As Byte
    Public Property createDate As Date = Now

    ''' <summary>
    ''' 呼叫关联数据
    ''' </summary>
    Public Property callData As Byte()
    Public Overrides Function toString() As String
        With Me
            ' callData has no initializer and may be Nothing. Both Nothing and an empty array log
            ' as length 0, and the bytes themselves are never printed. ackDate and isAcked are not
            ' included. callID prints as a single number: high byte 3 and low byte 5 give 3 × 256
            ' + 5 = 773.
            Return String.Format("callChannel:{0},callDate:{1},callID:{2},callPhone:{3},callResult:{4},callSrc:{5},companyID:{6},createDate:{7},oprState:{8},sn:{9},callDataLen:{10}", _
                                 .callChannel, .callDate, .callID, .callPhone, .callResult, .callSrc, .companyID, .createDate, .oprState, .sn, If(.callData Is Nothing, 0, .callData.Length))
        End With
    End Function

End Class
