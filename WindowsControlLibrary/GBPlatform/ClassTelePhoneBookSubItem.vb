' One phone-book record with its byte form, laid out as [call right][phone length][phone
' bytes][name length][name bytes]. The setters of PhoneNum and ContactUser store the byte length
' that ModulePacket.ConvertStringToArray gives, and ToBytes uses it to size the array, so both
' strings must convert to at most 255 bytes.
Namespace GBPlatform
Public Class ClassTelephoneBookSubItem
    '联系人呼入呼出权限：1 呼入，2 呼出，3 呼入呼出
    Public Enum CallRightFlag
        呼入 = 1
        呼出 = 2
        呼入_呼出 = 3
    End Enum

    Dim contactUserValue As String

    Public Property ContactUser() As String
        Get
            Return contactUserValue
        End Get
        Set(value As String)
            ' The length is cached on every set so that ToBytes and ContactUserLen never disagree
            ' with the current name.
            contactUserLenValue = ModulePacket.ConvertStringToArray(value).Length
            contactUserValue = value
        End Set
    End Property


    Dim contactUserLenValue As Byte

    Public ReadOnly Property ContactUserLen() As Byte
        Get
            Return contactUserLenValue
        End Get
    End Property


    Dim phoneNumValue As String

    Public Property PhoneNum() As String
        Get
            Return phoneNumValue
        End Get
        Set(value As String)
            phoneLenValue = ModulePacket.ConvertStringToArray(value).Length
            phoneNumValue = value
        End Set
    End Property

    Dim phoneLenValue As Byte

    Public ReadOnly Property PhoneLen() As Byte
        Get
            Return phoneLenValue
        End Get
    End Property


    Dim callRightValue As ClassTelephoneBookSubItem.CallRightFlag

    Public Property CallRight() As ClassTelephoneBookSubItem.CallRightFlag
        Get
            Return callRightValue
        End Get
        Set(value As ClassTelephoneBookSubItem.CallRightFlag)
            callRightValue = value
        End Set
    End Property

    Public Function ToBytes() As Byte()
        Try
            ' Size is 2 + PhoneLen + 1 + ContactUserLen: a phone of 5 bytes and a name of 6 bytes
            ' give 14 bytes.
            Dim sendBuffer(2 + PhoneLen + 1 + ContactUserLen - 1) As Byte
            Dim i As Integer = 0
            With Me
                sendBuffer(i) = .CallRight
                i += 1
                sendBuffer(i) = .PhoneLen
                i += 1
                Dim temp As Byte() = (ModulePacket.ConvertStringToArray(.PhoneNum))
                Array.Copy(temp, 0, sendBuffer, i, temp.Length)
                i += temp.Length

                sendBuffer(i) = .ContactUserLen
                i += 1
                temp = (ModulePacket.ConvertStringToArray(.ContactUser))
                Array.Copy(temp, 0, sendBuffer, i, temp.Length)
            End With
            Return sendBuffer
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTelephoneBookSubItem_ToBytes")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' i is moved forward by reference past the record, which lets the caller read records one
    ''' after another. A truncated body throws, is logged and returns False, with i possibly left
    ''' partway through the record.
    ''' </summary>
    Public Function FromBytes(ByRef i As Integer, ByVal body() As Byte) As Boolean
        Try

            Dim b As Byte
            Dim tempb() As Byte
            With Me
                ' Any byte is stored as the flag, including values outside 1 to 3.
                .CallRight = CType(body(i), CallRightFlag)
                i += 1
                b = body(i)
                i += 1
                ' A length byte of 0 gives an empty array, so an empty phone number is read
                ' without error.
                ReDim tempb(b - 1)
                Array.Copy(body, i, tempb, 0, tempb.Length)
                .PhoneNum = ModulePacket.GetStringFromByteArray(tempb)
                i += tempb.Length

                b = body(i)
                i += 1
                ' The same array is resized to the name length and reused for the name.
                Array.Resize(tempb, b)
                Array.Copy(body, i, tempb, 0, tempb.Length)
                .ContactUser = ModulePacket.GetStringFromByteArray(tempb)
                i += tempb.Length
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTelephoneBookSubItem_FromBytes")
        End Try
        Return False
    End Function
End Class
End Namespace
