' Holds one taxi voice call with its acknowledgement details, such as vehicle, driver phone and
' address, plus display fields like company name. createDate and callDate default to the moment
' the object is created, and callId is an unsigned 16-bit number.
Imports WindowsControlLibrary.Voice

Public Class ClassTaxiVoiceCallRecord

    Property callSrc As EnumAccessDeviceType
    Property sendSms As String
    Property sn As Integer
    Property callPhone As String
    Property ackTid As String
    Property ackVno As String

    Property ackDriverPhone As String

    Property ackAddr As String
    Property companyName As String
    Property result As EnumVoiceCmdResult

    Property oprState As EnumDatabaseOprState
    Property callId As UInt16
    Property companyID As String

    Property createDate As Date = Now
    Property AckDate As Date

    Property callDate As Date = Now
    Property callResult As Boolean

    Property callChannel As Byte
    Property callData As Byte()

End Class
