' Splits a received byte body into a one-byte header and the payload that follows it.
' ClassDataTransMit reads the header as a message type, and ClassDataGZIP reads it as a length.
' FromBytes logs and returns False when parsing fails.
Namespace GBPlatform
Public Class ClassDataTransMit

    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Try
            Dim i As Integer
            With Me
                i = 0 : .Type = body(i) : i = i + 1
                ' The payload is every byte after the first; a one-byte body gives an empty
                ' payload, while an empty body fails at body(0).
                Dim tR(body.Length - 1 - 1) As Byte
                Array.Copy(body, i, tR, 0, tR.Length)
                .MsgBody = tR
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataTransMit_FromBytes")
        End Try
        Return False

    End Function
    Public Property MsgBody As Array
    Public Property Type As EnumDataTransType
End Class
Public Class ClassDataGZIP
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Try
            Dim i As Integer
            With Me
                ' Only the first byte is read, so GzipLen ranges from 0 to 255.
                i = 0 : .GzipLen = body(i) : i = i + 1
                Dim tR(body.Length - 1 - 1) As Byte
                Array.Copy(body, i, tR, 0, tR.Length)
                .GzipMsgBody = tR
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDataGZIP_FromBytes")
        End Try
        Return False
    End Function
    Public Property GzipMsgBody As Array
    Public Property GzipLen As Integer
End Class
End Namespace
