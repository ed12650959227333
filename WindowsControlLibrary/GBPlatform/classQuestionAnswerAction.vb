Namespace GBPlatform
''' <summary>
''' Represents one answer entry laid out as an ID byte, a two-byte content length, then the content
''' bytes.
''' </summary>
Public Class ClassQuestionAnswer
    Private answerIDValue As Byte '答案ID
    Private answerContentLenValue As UShort '答案内容  N2/Answer Content Len
    Private answerContentValue As String '答案内容
    Public Function ToBytes() As Byte()
        Try
            Dim answertail() As Byte = {}
            Dim answer() As Byte = {}
            Dim st As Integer = 0
            With Me
                ' The total size is 1 + 2 + content length, so content encoding to 5 bytes gives
                ' 8. Above 65532 content bytes the sum no longer fits a UShort, and the assignment
                ' throws; this is logged, and Nothing is returned.
                Dim SendMesgLen As UShort = 1 + 2 + .AnswerContentLen
                ' answer starts empty, so this resizes it to exactly SendMesgLen bytes.
                ReDim Preserve answer(answer.Length + SendMesgLen - 1)
                answer(st) = .AnswerID
                st += 1
                answertail = ConvertShortToArray(.AnswerContentLen)
                Array.Copy(answertail, 0, answer, st, 2)
                st = st + 2
                answertail = ConvertStringToArray(.AnswerContent)
                Array.Copy(answertail, 0, answer, st, answertail.Length)
                st = st + answertail.Length
            End With
            Return answer
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassQuestionAnswer_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Takes the index first, unlike the other FromBytes methods. It reads one answer at i and
    ''' leaves i past it, advancing by 3 plus the content length.
    ''' </summary>
    Public Function FromBytes(ByRef i As Integer, ByVal body() As Byte) As Boolean
        Try
            With Me
                .AnswerID = body(i)
                i += 1
                Dim answertail() As Byte = {}
                Dim tmpAnswerContentLen As UShort
                tmpAnswerContentLen = GetWordFromByte(body, i)
                i += 2
                ' With a zero length this becomes ReDim answertail(-1), an empty array, so an
                ' empty answer parses to an empty string.
                ReDim Preserve answertail(answertail.Length + tmpAnswerContentLen - 1)
                Array.Copy(body, i, answertail, 0, answertail.Length)
                .AnswerContent = GetStringFromByteArray(answertail)
                i += answertail.Length
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassQuestionAnswer_FromBytes")
        End Try
        Return False
    End Function
    Public Property AnswerID() As Byte
        Get
            Return Me.answerIDValue
        End Get
        Set(ByVal value As Byte)
            Me.answerIDValue = value
        End Set
    End Property
    Public ReadOnly Property AnswerContentLen() As UShort
        Get
            Return Me.answerContentLenValue
        End Get
    End Property
    Public Property AnswerContent() As String
        Get
            Return Me.answerContentValue
        End Get
        Set(ByVal value As String)
            ' This keeps AnswerContentLen equal to the encoded length that ToBytes writes and uses
            ' for sizing.
            Me.answerContentLenValue = CType(ConvertStringToArray(value).Length, UShort)
            Me.answerContentValue = value
        End Set
    End Property
End Class
''' <summary>
''' Holds an answer serial number and the chosen answer ID; no byte conversion is defined on this
''' class.
''' </summary>
Public Class QuestionAnswerAction
    Private answerSerialNoValue As UShort '应答流水号
    Private answerIDValue As Byte '答案ID
    Public Property AnswerSerialNo() As UShort
        Get
            Return Me.answerSerialNoValue
        End Get
        Set(ByVal value As UShort)
            Me.answerSerialNoValue = value
        End Set
    End Property
    Public Property AnswerID() As Byte
        Get
            Return Me.answerIDValue
        End Get
        Set(ByVal value As Byte)
            Me.answerIDValue = value
        End Set
    End Property
End Class
End Namespace
