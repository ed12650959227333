''' <summary>
''' MD5 摘要
''' </summary>
Public Module ModuleMd5
    ''' <summary>
    ''' 字符串（UTF-8）的 MD5，32 位小写十六进制
    ''' </summary>
    Public Function MD5_Calc(ByVal s As String) As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Dim hash() As Byte = md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(s))
            Return BitConverter.ToString(hash).Replace("-", "").ToLower
        End Using
    End Function
End Module
