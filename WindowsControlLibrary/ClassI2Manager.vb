' Frames and parses comma-separated I2 messages exchanged with terminals over a TITCP connection.
' BatchRecI2 counts commas in the received text to find the length field, then copies that many
' bytes from the raw buffer and raises recI2TransMitData with the terminal id. The BatchSend
' overloads build an ASCII header with the terminal id, current time, a T or L field, flag and
' length, then append the content and a closing '#' and send it. Failures in both directions are
' written to the shared Log, not rethrown.
Imports System.String
Imports System.Text
Imports Microsoft.VisualBasic.Logging

Public Class ClassI2Manager


    ''' <summary>
    ''' The Log must exist before any method runs, since every catch block writes to it.
    ''' </summary>
    Sub New()
        myLog = New Log
    End Sub

    ''' <summary>
    ''' Only recI2TransMitData is raised within this class.
    ''' </summary>
    Event RecI2TimeEvent(o As Object, tid As String, flag As EnumComControlType, posBytes As Byte(), content As Byte(), interval As Integer, itcp As TITCP)
    Event RecI2LMsgEvent(o As Object, tid As String, flag As EnumComControlType, posBytes As Byte(), content As Byte(), msgType As EnumI2MessageType, itcp As TITCP)
    Event recI2TransMitData(o As Object, tid As String, content As Byte())
    Event RecI2ErrorMsgEvent(o As Object, tid As String, recStr As String, recBytes As Byte(), itcp As TITCP)

    Event RecI2NormalICCard(o As Object, tid As String, dtQian As EnumDriverWorkState, cardNo As String, itcp As TITCP)

    ''' <summary>
    ''' Walks backward from the character before i and returns the index of the nearest comma; index
    ''' 0 is never examined, and with no comma found the function falls through, returning Integer's
    ''' default 0. For "a,b,12," with i = 6 it returns 3.
    ''' </summary>
    Function GetPreSplitterIndex(recStr As String, i As Integer) As Integer
        i -= 1
        While i > 0
            If recStr.Chars(i) = "," Then
                Return i
            End If
            i -= 1
        End While
    End Function

    Sub BatchRecI2(ByVal recStr As String, recBytes As Byte(), tcp As TITCP)

        Try


            Dim strlist As String() = recStr.Split(",")
            Dim tid As String = strlist(1)

            Dim lastindex As Integer
            Dim firstindex As Integer

            Dim length As Integer
            ' Starting at -1 makes the first IndexOf search from index 0. After seven passes
            ' lastindex is the seventh comma, and GetPreSplitterIndex then finds the sixth. In
            ' "*HQ,T1,I2,083015,T5,2,3,abc" those commas bound "3".
            lastindex = -1
            For n As Integer = 1 To 7
                lastindex = recStr.IndexOf(",", lastindex + 1)
                If lastindex < 0 Then Exit For
            Next
            firstindex = GetPreSplitterIndex(recStr, lastindex) + 1
            ' The length field is the text between the sixth and seventh commas. Mid is 1-based,
            ' hence firstindex + 1. For "...,3,abc" the length is 3 and the content is the 3 bytes
            ' after that comma. A non-numeric field fails the implicit Integer conversion and is
            ' logged.
            length = Mid(recStr, firstindex + 1, lastindex - firstindex)
            ' A declared length larger than the bytes left after that comma is rejected, so
            ' Array.Copy never reads past recBytes.
            If length < 0 OrElse length > recBytes.Length - lastindex - 1 Then
                Throw New ArgumentOutOfRangeException("length")
            End If
            Dim content(length - 1) As Byte

            ' Content is copied from recBytes rather than recStr, so byte values that text
            ' decoding would alter pass unchanged. This depends on character positions in recStr
            ' matching byte offsets in recBytes. Handlers receive the whole raw buffer as the
            ' sender.
            Array.Copy(recBytes, lastindex + 1, content, 0, content.Length)

            'process I2'
            RaiseEvent recI2TransMitData(recBytes, tid, content)

            lastindex = lastindex + 1

        Catch ex As Exception
            ' A missing field or a bad length ends up here, so the message is dropped without
            ' raising the event.
            myLog.WriteException(ex, TraceEventType.Critical, "BatchRecI2")

        End Try
    End Sub

    Private myLog As Log

    'Get*HQ,XXXX(TERMINID),I2,HHmmss,F{Flag},L{Length},CONTENT#
    Sub BatchSend(itcp As TITCP, tid As String, time As Integer, flag As EnumComControlType, content As Byte(), isCancel As Byte)
        ' For tid T1, time 60, flag 2 and content "abc" this sends *HQ,T1,I2,083015,T60,2,3,abc#.
        ' The flag is converted to Byte, so an enum value outside 0–255 throws and is logged.
        Try
            Dim tmpFlag As Byte = flag
            Dim tmpLength As Integer = content.Length
            ' When isCancel is 0 the frame carries length 0 and no content; any other value sends
            ' the content. Array.Resize rebinds only the local parameter, so the caller's array is
            ' unchanged.
            If isCancel = 0 Then
                tmpLength = 0
                Array.Resize(content, 0)
            End If

            Dim strbefore As String = "*HQ," & tid & ",I2," & Now.ToString("HHmmss") & ",T" & time & "," & tmpFlag & "," & tmpLength & ","
            Dim bytBefore As Byte() = ASCIIEncoding.ASCII.GetBytes(strbefore)
            Dim bytAll(bytBefore.Length + content.Length + 1 - 1) As Byte
            Dim pos As Integer = 0

            Array.Copy(bytBefore, 0, bytAll, pos, bytBefore.Length)
            pos += bytBefore.Length

            Array.Copy(content, 0, bytAll, pos, content.Length)
            pos += content.Length

            ' 35 is ASCII '#', stored in the one extra byte reserved when bytAll was sized.
            bytAll(pos) = 35
            itcp.Send(bytAll)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "BatchSendI2T")
        End Try
    End Sub

    ''' <summary>
    ''' Same framing as the time overload, except the fourth field is L followed by the message
    ''' type's Byte value, e.g. L3 for type 3.
    ''' </summary>
    Sub BatchSend(itcp As TITCP, tid As String, msgType As EnumI2MessageType, flag As EnumComControlType, content As Byte(), isCancel As Byte)
        Try
            Dim tmpFlag As Byte = flag
            Dim tmpLength As Integer = content.Length
            If isCancel = 0 Then
                tmpLength = 0
                Array.Resize(content, 0)
            End If
            Dim tmpType As Byte = msgType


            Dim strbefore As String = "*HQ," & tid & ",I2," & Now.ToString("HHmmss") & ",L" & tmpType & "," & tmpFlag & "," & tmpLength & ","
            Dim bytBefore As Byte() = ASCIIEncoding.ASCII.GetBytes(strbefore)
            Dim bytAll(bytBefore.Length + content.Length + 1 - 1) As Byte
            Dim pos As Integer = 0

            Array.Copy(bytBefore, 0, bytAll, pos, bytBefore.Length)
            pos += bytBefore.Length

            Array.Copy(content, 0, bytAll, pos, content.Length)
            pos += content.Length


            bytAll(pos) = 35
            itcp.Send(bytAll)
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "BatchSendI2L")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the same frame as the message-type BatchSend overload into a local array, with no
    ''' TITCP to send it on.
    ''' </summary>
    Sub GenerateSendTest(tid As String, msgType As EnumI2MessageType, flag As EnumComControlType, content As Byte(), isCancel As Byte)
        Try
            Dim tmpFlag As Byte = flag
            Dim tmpLength As Integer = content.Length
            If isCancel = 0 Then
                tmpLength = 0
                Array.Resize(content, 0)
            End If
            Dim tmpType As Byte = msgType


            Dim strbefore As String = "*HQ," & tid & ",I2," & Now.ToString("HHmmss") & ",L" & tmpType & "," & tmpFlag & "," & tmpLength & ","
            Dim bytBefore As Byte() = ASCIIEncoding.ASCII.GetBytes(strbefore)
            Dim bytAll(bytBefore.Length + content.Length + 1 - 1) As Byte
            Dim pos As Integer = 0

            Array.Copy(bytBefore, 0, bytAll, pos, bytBefore.Length)
            pos += bytBefore.Length

            Array.Copy(content, 0, bytAll, pos, content.Length)
            pos += content.Length


            bytAll(pos) = 35

        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "BatchSendI2L")
        End Try
    End Sub
    ''' <summary>
    ''' Time-field counterpart of the previous method, matching the first BatchSend overload.
    ''' </summary>
    Sub GenerateSendTest(tid As String, time As Integer, flag As EnumComControlType, content As Byte(), isCancel As Byte)
        Try
            Dim tmpFlag As Byte = flag
            Dim tmpLength As Integer = content.Length
            If isCancel = 0 Then
                tmpLength = 0
                Array.Resize(content, 0)
            End If

            Dim strbefore As String = "*HQ," & tid & ",I2," & Now.ToString("HHmmss") & ",T" & time & "," & tmpFlag & "," & tmpLength & ","
            Dim bytBefore As Byte() = ASCIIEncoding.ASCII.GetBytes(strbefore)
            Dim bytAll(bytBefore.Length + content.Length + 1 - 1) As Byte
            Dim pos As Integer = 0

            Array.Copy(bytBefore, 0, bytAll, pos, bytBefore.Length)
            pos += bytBefore.Length

            Array.Copy(content, 0, bytAll, pos, content.Length)
            pos += content.Length

            bytAll(pos) = 35
        Catch ex As Exception
            myLog.WriteException(ex, TraceEventType.Critical, "BatchSendI2L")
        End Try
    End Sub


    ''' <summary>
    ''' Joins a fixed 46-byte prefix and content into one buffer; the buffer and both local values
    ''' stay within the method.
    ''' </summary>
    Sub GenerateRecTest(content As Byte())
        Dim preBytes As Byte() = New Byte(45) {36, 65, 0, 64, 3, 51, 0, 34, 55, 6, 5, 16, 54, 65, 39, 37, 0, 17, 112, 41, 117, 142, 0, 0, 0, 255, 255, 223, 255, 255, 0, 19, 0, 0, 0, 0, 0, 0, 0, 0, 0, 74, 84, 221, 35, 222}
        Dim bytAll(preBytes.Length + content.Length - 1) As Byte

        Array.Copy(preBytes, 0, bytAll, 0, preBytes.Length)
        Array.Copy(content, 0, bytAll, preBytes.Length, content.Length)

        Dim testValue As Integer = 60
        Dim loginType As Byte = 1
    End Sub

End Class
