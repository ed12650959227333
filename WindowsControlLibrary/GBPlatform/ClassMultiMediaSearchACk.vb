' Parses a multimedia search reply: a 2-byte acknowledged serial number, 2 skipped bytes, then
' entries read one after another until the body ends. Each entry is read at the current offset,
' and the offset advances by the length of that entry's own re-encoding, whether or not it was
' added. MultiMediaCount counts the parsed entries rather than reading any count from the body.
Namespace GBPlatform
Public Class ClassMultiMediaSearchACk

    Public Function CmdBatchMultiMediaSearchACK(ByVal body() As Byte, ByVal simcard As String) As Boolean
        Try
            Dim i As Integer = 0
            With Me
                .AckSerialNo = GetWordFromByte(body, i)
                i += 2

                i += 2

                Dim mmbs As ClassGBMultiMediaSearchAckBasic
                While i < body.Length
                    mmbs = New ClassGBMultiMediaSearchAckBasic()

                    If mmbs.FromBytes(body, i, simcard) Then .SearchList.Add(mmbs)

                    ' If an entry's ToBytes length ever comes back as zero, the offset stops
                    ' moving and this loop does not end.
                    i += mmbs.ToBytes().Length
                End While
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdBatchMultiMediaSearchACK")
        End Try
        Return False
    End Function

    Public Property SearchList As New List(Of ClassGBMultiMediaSearchAckBasic)
    Public ReadOnly Property MultiMediaCount As UInt16
        Get
            Return CUShort(SearchList.Count)
        End Get
    End Property

    Public Property AckSerialNo As UInt16

End Class
End Namespace
