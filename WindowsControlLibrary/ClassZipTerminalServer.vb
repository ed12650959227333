''' <summary>
''' Holds one ZipTerminalServer row, pairing a zip code with an IP and port.
''' </summary>
Public Class ClassZipTerminalServer
    Public Property Zip As String
    Public Property Ip As String
    Public Property Port As Integer
    Public Property createDate As DateTime
End Class
