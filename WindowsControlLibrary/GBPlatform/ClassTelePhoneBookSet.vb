' Builds and parses a phone-book setting command: a set type plus a list of contact records. The
' wire layout is one type byte, one count byte, then each record's bytes from
' ClassTelephoneBookSubItem.ToBytes. For type 删除终端上所有存储的联系人 (0), ToBytes sends only the two header
' bytes.
Namespace GBPlatform
Public Class ClassTelePhoneBookSet
    Public Enum SetType
        删除终端上所有存储的联系人 = 0
        更新电话本删除所有并追加 = 1
        追加电话本 = 2
        修改电话本以联系人为索引 = 3

    End Enum
    Public Sub New()
        contactUsersList = New List(Of ClassTelephoneBookSubItem)
    End Sub
    ''' <summary>
    ''' Only sets the command type; the contact list is left as it is.
    ''' </summary>
    Public Sub Add(ByVal settype As SetType)
        Try
            With Me
                .PhoneSetType = settype
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTelePhoneBookSet_add")
        End Try
    End Sub
    Public Sub AddSubItem(ByVal crf As ClassTelephoneBookSubItem.CallRightFlag, ByVal contactUser As String, ByVal phoneNum As String)
        Try
            With Me
                Dim oSub As New ClassTelephoneBookSubItem
                With oSub
                    .CallRight = crf
                    .ContactUser = contactUser
                    .PhoneNum = phoneNum
                End With
                .ContactUsersList.Add(oSub)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "AddSubItem")
        End Try
    End Sub
    Public Property ContactUsersList As List(Of ClassTelephoneBookSubItem)
    ''' <summary>
    ''' List.Count is narrowed to a Byte, so the list must hold at most 255 entries for the
    ''' conversion to succeed.
    ''' </summary>
    Public ReadOnly Property ContactUserCount As Byte
        Get
            Return ContactUsersList.Count
        End Get
    End Property
    Public Property PhoneSetType As SetType

    ''' <summary>
    ''' Parsed records are appended to the existing list. An empty body throws on body(0) and
    ''' returns False, and a two-byte body yields no records and True.
    ''' </summary>
    Public Function CmdGetTelePhoneSet(ByVal body() As Byte) As Boolean
        Dim i As Integer = 0

        Try
            With Me
                .PhoneSetType = body(i)
                i += 1
                ' The second byte is the record count, which is skipped; the body length alone
                ' decides how many records are read.
                i += 1
                ' FromBytes moves i forward by reference. The loop ends when i reaches the
                ' body length, or returns False when a record cannot be read.
                While i < body.Length
                    Dim temps As New ClassTelephoneBookSubItem()
                    Dim tempb As Boolean = temps.FromBytes(i, body)
                    If tempb Then
                        .ContactUsersList.Add(temps)
                    Else
                        Return False
                    End If
                End While
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CmdGetTelePhoneSet")
        End Try
        Return False
    End Function

    Public Function ToBytes() As Byte()
        Dim tempb As Byte() = Nothing
        Try
            ' Starts as the two-byte header and grows once per record. For type 2 with one 9-byte
            ' record, the result is 11 bytes.
            Dim sendBuffer(1) As Byte
            Dim i As Integer = 0
            With Me
                sendBuffer(i) = .PhoneSetType
                i += 1
                sendBuffer(i) = .ContactUserCount
                i += 1
                If Me.PhoneSetType <> SetType.删除终端上所有存储的联系人 Then
                    For Each oTele As ClassTelephoneBookSubItem In .ContactUsersList
                        tempb = oTele.ToBytes()
                        ' A record whose ToBytes returned Nothing adds no bytes, but it is still
                        ' counted in the header byte.
                        If tempb IsNot Nothing Then
                            Array.Resize(sendBuffer, sendBuffer.Length + tempb.Length)
                            Array.Copy(tempb, 0, sendBuffer, i, tempb.Length)
                            i += tempb.Length
                        End If
                    Next
                End If
            End With
            Return sendBuffer
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTelePhoneBookSet_ToBytes")
        End Try
        Return Nothing
    End Function
End Class
End Namespace
