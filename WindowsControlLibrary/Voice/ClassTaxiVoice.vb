' Holds one voice session's identifiers, channel, start and end times and raw byte data as plain
' settable properties.
Namespace Voice
''' <summary>
''' 一次语音对象
''' </summary>
''' <remarks></remarks>
Public Class ClassTaxiVoice
    Public Property Id As Integer
    Public Property UserID As String
    Public Property Tid As String
    Public Property channelId As Byte
    Public Property startTime As Date = Now
    Public Property EndTime As Date = Now
    ''' <summary>
    ''' Starts as an empty array rather than Nothing, so reading Length gives 0 before any data is
    ''' assigned.
    ''' </summary>
    Public Property Data As Byte() = New Byte() {}
    ''' <summary>
    ''' 车牌号
    ''' </summary>
    Public Property vno As String
End Class
End Namespace
