''' <summary>
''' Extends the ClassSendMsg record with four oil readings, A to D, carried as four extra
''' "*"-separated fields after the base record's sixteen. ToString appends them to the base text
''' with three decimals each. FromStrD splits a received string, lets the base FromStr fill its
''' fields from the whole array, and then reads fields 16 to 19 in order A, B, C, D.
''' </summary>
Public Class ClassLiuLiangJi
    Inherits ClassSendMsg

    Private POilAValue As Single
    Public Property POilA() As Single
        Get
            Return POilAValue
        End Get
        Set(value As Single)
            POilAValue = value
        End Set
    End Property

    Private POilBValue As Single
    Public Property POilB() As Single
        Get
            Return POilBValue
        End Get
        Set(value As Single)
            POilBValue = value
        End Set
    End Property

    Private POilCValue As Single
    Public Property POilC() As Single
        Get
            Return POilCValue
        End Get
        Set(value As Single)
            POilCValue = value
        End Set
    End Property

    Private POilDValue As Single
    Public Property POilD() As Single
        Get
            Return POilDValue
        End Get
        Set(value As Single)
            POilDValue = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Each reading uses "f3", so 12.5 is written as "12.500".
        Return MyBase.ToString() & "*" & POilA.ToString("f3") & "*" & POilB.ToString("f3") & "*" & POilC.ToString("f3") & "*" & POilD.ToString("f3")
    End Function


    ''' <summary>
    ''' The argument is typed Object, so Split is late-bound; fields 0 to 15 belong to the base
    ''' record, 16 is A, 17 B, 18 C, 19 D.
    ''' </summary>
    Public Overloads Sub FromStrD(recEntireStr As Object)
        Try

            Dim strArray As String() = recEntireStr.Split("*")
            ' Fewer than 16 fields returns with nothing changed; with 16 to 19 fields the base
            ' fields are filled and reading the first missing oil field throws, is logged, and
            ' leaves the later oil values untouched.
            If strArray.Length < 16 Then
                Return
            End If
            Dim index As Integer = 0

            Me.FromStr(strArray)
            index += 16

            ' CSng parses using the current culture's number format.
            POilA = CSng(strArray(index))
            index += 1

            POilB = CSng(strArray(index))
            index += 1

            POilC = CSng(strArray(index))
            index += 1

            POilD = CSng(strArray(index))

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassExtendInfo_FromsTRING")
        End Try

    End Sub
End Class
