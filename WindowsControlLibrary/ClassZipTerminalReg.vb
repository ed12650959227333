''' <summary>
''' Holds one ZipTerminalReg row. ToString joins sn, terminal ID, address, zip and creation time
''' (yyyyMMdd HH:mm:ss) with commas.
''' </summary>
Public Class ClassZipTerminalReg
    Public Property createDate As DateTime
    Public Property zip As String
    Public Property regAddr As String
    Public Property terminalID As String
    Public Property sn As Integer

    Public Overrides Function ToString() As String
        With Me
            Return .sn & "," & .terminalID & "," & .regAddr & "," & .zip & "," & .createDate.ToString("yyyyMMdd HH:mm:ss")
        End With
    End Function

End Class
