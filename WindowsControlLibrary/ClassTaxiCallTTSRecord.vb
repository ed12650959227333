''' <summary>
''' Holds one TTS call record row; the constructor sets callDate to the current time and the four
''' text fields to empty strings, so none start as Nothing.
''' </summary>
Public Class ClassTaxiCallTTSRecord
    Public Sub New()
        With Me
            .callDate = Now
            .callPhone = ""
            .companyId = ""
            .recordFile = ""
            .ttsTxt = ""

        End With
    End Sub
    '简易呼叫中心的呼叫编号
    Public Property boxCallIndex() As Integer
    Public Property sn() As Integer
    Public Property recordFile() As String
    Public Property ttsTxt() As String
    Public Property companyId() As String
    Public Property callDate() As Date
    Public Property callPhone() As String

End Class
