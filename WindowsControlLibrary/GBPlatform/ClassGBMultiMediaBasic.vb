' Holds one numbered sub-packet of a multimedia upload and can format its packet number and data
' bytes as hex text.
Namespace GBPlatform
Public Class ClassGBMultiMediaBasic
    Property MultiMediaData As Array
    Property SubPackNo As UInt16

    Function ToStringDetail() As String
        With Me
            Return String.Format("包号：{0},数据：{1}", .SubPackNo, BitConverter.ToString(.MultiMediaData))
        End With
    End Function
End Class
End Namespace
