' Builds framed ASCII command strings that carry a device ID, a command code, the payload and a
' check value.
Imports Newtonsoft.Json
Imports System.Text

Namespace JT606

Public Class ClassJT606

    Private idValue As Byte

    Public Property ID() As Byte
        Get
            Return idValue
        End Get
        Set(ByVal value As Byte)
            idValue = value
        End Set
    End Property

    Public Function EscapeBasic(cmd As EnumCommand, content As String) As String

        ' Frame starts "@", ID as two decimal digits (5 gives "05"), command character, then
        ' payload length as two hex digits (12 gives "0C").
        Dim strBuilder As String = "@" & ID.ToString("D2") & Chr(cmd) & content.Length.ToString("X2") & content
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(strBuilder)
        ' The check value covers every byte after the leading "@".
        Dim res As Byte = GetAddCrc(bytes, False, 1, bytes.Length - 1)
        strBuilder &= res.ToString("X2") & "#"
        Return strBuilder

    End Function

End Class

End Namespace
