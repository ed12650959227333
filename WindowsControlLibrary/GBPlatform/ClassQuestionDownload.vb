' Encodes and decodes a question-download body: a flag byte, a question length byte, the question
' bytes, then zero or more answer records that ClassQuestionAnswer produces and parses. Add sets
' the flag and the question, AddAnswer appends answers, and ToBytes serializes them in list order.
' The Questions setter caches the converted byte length that ToBytes writes as the length prefix,
' so the question must be set through that property before encoding.
Namespace GBPlatform
Public Class ClassQuestionDownload
    Public Property SerialNoForAck As UInt16
    Public Property MsgFlag As GBTextMsgFlag
    Private questionContentLenValue As Byte
    Public ReadOnly Property QuestionContentLen As Byte
        Get
            Return Me.questionContentLenValue
        End Get
    End Property
    Private questionsValue As String
    Public Property Questions As String
        Get
            Return Me.questionsValue
        End Get
        Set(ByVal value As String)
            ' CByte throws for a question longer than 255 converted bytes, so such text is refused
            ' and the previous question is kept.
            Me.questionContentLenValue = CByte(ConvertStringToArray(value).Length)
            Me.questionsValue = value
        End Set
    End Property
    Public Property QuestionAnswerList As New List(Of ClassQuestionAnswer)

    Function ToBytes() As Byte()
        Try
            ' An upper bound of 1 + length gives 2 + length bytes: flag, length and question. For
            ' example, a 10-byte question gives 12 bytes before any answers.
            Dim bD(1 + Me.QuestionContentLen) As Byte
            With Me
                Dim i As Integer
                i = 0

                bD(i) = .MsgFlag : i += 1
                bD(i) = .QuestionContentLen : i += 1
                Dim t As Byte()
                t = ConvertStringToArray(.Questions)
                Array.Copy(t, 0, bD, i, t.Length) : i += t.Length

                For Each questionAnswer As ClassQuestionAnswer In .QuestionAnswerList
                    t = questionAnswer.ToBytes
                    ' An answer whose ToBytes returns Nothing is left out rather than aborting the
                    ' whole body.
                    If Not t Is Nothing Then
                        Array.Resize(bD, bD.Length + t.Length)
                        Array.Copy(t, 0, bD, i, t.Length) : i += t.Length
                    End If

                Next
                Return bD

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassQuestionDownload_ToBytes")
        End Try
        Return Nothing
    End Function

    Function FromBytes(ByVal body As Byte()) As Boolean
        Dim i As Integer
        Try
            With Me
                i = 0
                .MsgFlag = body(i) : i += 1
                Dim questionLen As Byte
                questionLen = body(i) : i += 1
                ' A zero length gives an upper bound of -1, which is an empty array, so an empty
                ' question decodes without error.
                Dim t(questionLen - 1) As Byte
                Array.Copy(body, i, t, 0, t.Length)
                .Questions = GetStringFromByteArray(t) : i += t.Length

                Do While i < body.Length
                    Dim item As New ClassQuestionAnswer
                    Dim tb As Boolean
                    Dim start As Integer
                    start = i
                    tb = item.FromBytes(i, body)
                    ' A record that fails to parse is not added, but parsing goes on if i moved
                    ' past it.
                    If tb = True Then
                        .QuestionAnswerList.Add(item)
                    End If
                    ' Stops when the answer parser leaves i where it started; otherwise the loop
                    ' would repeat the same offset forever.
                    If i <= start Then
                        Exit Do
                    End If
                Loop
            End With

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassQuestionDownload_FromBytes")
        End Try
        Return False
    End Function

    Sub AddAnswer(ByVal answerId As Byte, ByVal answerContent As String)
        Try
            With Me
                Dim Item As New ClassQuestionAnswer
                With Item
                    .AnswerID = answerId
                    .AnswerContent = answerContent
                End With
                .QuestionAnswerList.Add(Item)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddAnswer")
        End Try
    End Sub
    ''' <summary>
    ''' Stores the flag object's packed byte, so later changes to tmf do not reach MsgFlag.
    ''' </summary>
    Sub Add(ByVal questionS As String, ByVal tmf As ClassTextMsgFlag)
        Try
            With Me

                Dim tb As Byte
                tb = tmf.ToByte
                .MsgFlag = tb
                .Questions = questionS

            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassQuestionDownload_Add")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the zero-based index of the first answer with this ID, or -1 when none matches or an
    ''' exception was logged.
    ''' </summary>
    Function IsContainsAnswerId(ByVal answerId As Byte) As Integer
        Try
            With Me
                Dim intI As Integer
                intI = 0
                For Each qa As ClassQuestionAnswer In .QuestionAnswerList
                    If qa.AnswerID = answerId Then
                        Return intI 'answerId在集合中的索引
                    End If
                    intI += 1
                Next
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsAnswerId")
        End Try
        Return -1 '集合中没找到此应答ID
    End Function
End Class

End Namespace
