Namespace GBPlatform
Public Class ClassInformationService
    Private infoTypeValue As Byte
    Private infoLenValue As UShort
    Private informationValue As String
    '''<remarks>信息类型 BYTE（1）</remarks>
    Public Property InfoType() As Byte
        Get
            Return Me.infoTypeValue
        End Get
        Set(ByVal value As Byte)
            Me.infoTypeValue = value
        End Set
    End Property
    ''' <summary>
    ''' This is set only through the Information setter, as the encoded byte length of the text.
    ''' </summary>
    Public ReadOnly Property InfoLen() As UShort
        Get
            Return Me.infoLenValue
        End Get
    End Property
    ''' <summary>
    ''' 信息内容
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>信息内容 N/Length</remarks>
    Public Property Information() As String
        Get
            Return Me.informationValue
        End Get
        Set(ByVal value As String)
            Me.infoLenValue = CType(ConvertStringToArray(value).Length, UShort)
            Me.informationValue = value
        End Set
    End Property
    ''' <summary>
    ''' Reads the type byte at 0, the two-byte length at 1 via GetWordFromByte, then that many text
    ''' bytes from offset 3. Bytes after the text are ignored. A length beyond the body makes
    ''' Array.Copy throw, which is logged, and False is returned.
    ''' </summary>
    Public Function FromBytes(ByVal body() As Byte) As Boolean
        Try
            With Me
                Dim i As Integer = 0

                .InfoType = body(i)
                i += 1

                Dim len As UShort = GetWordFromByte(body, i)
                i += 2

                Dim b() As Byte = New Byte((len) - 1 + 1 - 1) {}

                Array.Copy(body, i, b, 0, b.Length)
                .Information = GetStringFromByteArray(b)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassInformationService_FromBytes")
        End Try
        Return False
    End Function
    Public Function ToBytes() As Byte()
        Try
            ' The upper bound is 3 + InfoLen - 1, giving 3 + InfoLen bytes; for example, 10 bytes
            ' of encoded text gives 13.
            Dim info() As Byte = New Byte((1) + (2) + (InfoLen) - 1 + 1 - 1) {}
            Dim st As Integer = 0
            Dim temp() As Byte = {}
            With Me
                info(st) = .InfoType
                st += 1

                temp = ConvertShortToArray(.InfoLen)
                Array.Copy(temp, 0, info, st, 2)
                st += 2

                ' The text fills the rest of the buffer exactly, because InfoLen was computed from
                ' this same encoding when Information was set.
                temp = ConvertStringToArray(.Information)
                Array.Copy(temp, 0, info, st, temp.Length)
            End With

            Return info
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassInformationService_ToBytes")
        End Try
        Return Nothing
    End Function
End Class
End Namespace
