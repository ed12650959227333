Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.SqlServer
Namespace ZJXL
    ''' <summary>
    ''' DES round trip: Encode turns text into uppercase hex of its encrypted UTF-8 bytes, and
    ''' Decode reverses it. Both use PUBLICKEY's UTF-8 bytes as both key and IV, and DES needs 8
    ''' bytes for each, so the key string must encode to exactly 8 bytes. Crypto failures are logged
    ''' and returned as Nothing.
    ''' </summary>
    Public Class ClassTransCode
        Public Const PUBLICKEY As String = "YOURKEY1"

        Public Function Encode(ByVal message As String) As String
            ' Empty or Nothing input returns Nothing instead of an encrypted padding-only block.
            If String.IsNullOrEmpty(message) Then Return Nothing
            Dim reslut = EncryptTextToMemory(message, PUBLICKEY)
            If reslut IsNot Nothing Then
                ' BitConverter gives text like "0A-1F"; removing the dashes leaves two uppercase
                ' hex digits per byte, so the bytes {10, 31} become "0A1F".
                Return BitConverter.ToString(reslut).Replace("-", "")

            End If

            Return Nothing
        End Function
        Public Function EncryptTextToMemory(ByVal message As String, ByVal key As String) As Byte()
            Dim byKey() As Byte = System.Text.Encoding.UTF8.GetBytes(key)
            Return EncryptTextToMemory(message, byKey, byKey)
        End Function
        Public Function EncryptTextToMemory(ByVal Data As String, ByVal Key() As Byte, _
        ByVal IV() As Byte) As Byte()
            Try
                Using mStream As New MemoryStream()
                    ' DES defaults to CBC mode with PKCS7 padding, so output length is the input
                    ' byte count rounded up to the next multiple of 8: 5 bytes give 8, and 8 bytes
                    ' give 16.
                    Dim desAlgorithm As DES = DES.Create()
                    Using cStream As New CryptoStream(mStream, _
                        desAlgorithm.CreateEncryptor(Key, IV), _
                        CryptoStreamMode.Write)
                        Dim toEncrypt() As Byte = System.Text.Encoding.UTF8.GetBytes(Data)
                        cStream.Write(toEncrypt, 0, toEncrypt.Length)
                        ' FlushFinalBlock pads and writes the last block; without it, that block
                        ' would be missing from mStream.ToArray.
                        cStream.FlushFinalBlock()
                        Return mStream.ToArray()

                    End Using
                End Using

            Catch ex As CryptographicException
                ' Only CryptographicException is caught here; any other exception reaches the
                ' caller.
                My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "EncryptTextToMemory" & ex.StackTrace)
            End Try
            Return Nothing
        End Function
        Function Decode(ByVal message As String) As String
            If String.IsNullOrEmpty(message) Then Return Nothing
            Dim data() As Byte = ConvertHexStringToArray1(message)
            If data Is Nothing Then Return Nothing
            ' Uses the same key string as Encode, so only text produced by Encode round-trips.
            Return DecryptTextFromMemory(data, PUBLICKEY)

        End Function
        Public Function DecryptTextFromMemory(ByVal message As Byte(), ByVal key As String) As String
            Dim byKey() As Byte = System.Text.Encoding.UTF8.GetBytes(key)
            Return DecryptTextFromMemory(message, byKey, byKey)
        End Function
        Public Function DecryptTextFromMemory(ByVal Data() As Byte, _
        ByVal Key() As Byte, _
        ByVal IV() As Byte) As String
            Try

                Using msDecrypt As New MemoryStream(Data)
                    Dim desAlgorithm As DES = DES.Create()

                    Using csDecrypt As New CryptoStream(msDecrypt, _
                        desAlgorithm.CreateDecryptor(Key, IV), _
                        CryptoStreamMode.Read)
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ' Create buffer to hold the decrypted data.
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''
                        Dim fromEncrypt((Data.Length)) As Byte

                        ''''''''''''''''''''''''''''''''''''''''''''''''''
                        ' Read the decrypted data out of the crypto stream 
                        ' and place it into the temporary buffer.
                        ''''''''''''''''''''''''''''''''''''''''''''''''''
                        Dim readCount As Integer = csDecrypt.Read(fromEncrypt, 0, fromEncrypt.Length)

                        ''''''''''''''''''''''''''''''''''''''''''
                        ' Convert the buffer into a string and 
                        ' return it.
                        ''''''''''''''''''''''''''''''''''''''''''
                        Return Encoding.UTF8.GetString(fromEncrypt, 0, readCount)

                    End Using
                End Using
            Catch ex As CryptographicException
                ' A wrong key or damaged hex usually shows up here as a padding error and yields
                ' Nothing.
                My.Application.Log.WriteException(ex, System.Diagnostics.TraceEventType.Critical, "DecryptTextFromMemory" & ex.StackTrace)
            End Try

            Return Nothing

        End Function
    End Class
End Namespace
