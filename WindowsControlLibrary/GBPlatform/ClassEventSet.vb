' Builds and parses the body of an event-setting message: a set-type byte, an entry-count byte,
' then the entries. Tobytes writes the two header bytes and appends whatever GetEventSet produces
' for the current EventSetType. FromBytes reads the same layout back into EventSetlist. Deleting
' specific events encodes each entry as its ID byte alone. Update, append and modify encode each
' entry as ID, content length and content bytes. Deleting all events carries no entries. Add and
' FromBytes both append to EventSetlist without clearing it, so a reused instance keeps collecting
' entries.
Namespace GBPlatform
Public Class ClassEventSet
    Public Property EventSetlist As New List(Of ClassEventSetSubContent)
    Public Property EventSetType As EnumEventSetType
    Enum EnumEventSetType
        删除终端所有现有事件 = 0
        更新事件 = 1
        追加事件 = 2
        修改事件 = 3
        删除特定几项事件 = 4
    End Enum

    ''' <summary>
    ''' The result is 2 header bytes plus the entry bytes. For example, type append (2) with one
    ''' entry of ID 3 and 4-byte content yields 2, 1, 3, 4, then the 4 content bytes, 8 bytes in
    ''' all.
    ''' </summary>
    Public Function Tobytes() As Byte()

        Try
            With Me
                Dim i As Integer
                i = 0
                Dim bD(1) As Byte
                bD(i) = .EventSetType : i += 1

                ' The count is stored in a single byte, so it can only mirror the list size up to
                ' 255 entries.
                bD(i) = .EventSetlist.Count : i += 1

                Dim t As Byte()
                t = .GetEventSet(.EventSetType)
                Array.Resize(bD, bD.Length + t.Length)
                Array.Copy(t, 0, bD, i, t.Length)

                Return bD

            End With


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassEventSet_Tobytes")

        End Try
        ' Reached only after a logged exception, so callers must check for Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns False for a logged exception or for a type byte outside the five enum values, since
    ''' no Select branch returns in that case.
    ''' </summary>
    Public Function FromBytes(ByVal body As Byte()) As Boolean
        Try
            Dim i As Integer
            i = 0
            Dim eventtype As EnumEventSetType
            eventtype = body(i)
            With Me
                .EventSetType = eventtype
                i += 1

                Select Case eventtype
                    Case EnumEventSetType.删除终端所有现有事件
                        Return True
                    Case EnumEventSetType.删除特定几项事件
                        ' Skips the count byte; the number of IDs comes from the remaining length
                        ' instead, one ID per byte.
                        i += 1
                        Dim subids(body.Length - i - 1) As Byte
                        Array.Copy(body, i, subids, 0, subids.Length)
                        For Each subid As Byte In subids
                            Dim item As New ClassEventSetSubContent
                            With item
                                .EventSetSubID = subid
                            End With
                            .EventSetlist.Add(item)
                        Next

                        Return True
                    Case EnumEventSetType.更新事件, EnumEventSetType.追加事件, EnumEventSetType.修改事件
                        i += 1
                        ' Each record is ID, length, content. For example, bytes 5, 2, a, b
                        ' produce one entry with ID 5 and the 2-byte string. A length that points
                        ' past the end makes Array.Copy throw, which is logged and yields False.
                        Do While i < body.Length
                            Dim subid As Byte
                            subid = body(i)
                            i += 1

                            Dim subcontentlen As Byte
                            subcontentlen = body(i)
                            i += 1
                            Dim tBytes(subcontentlen - 1) As Byte
                            Array.Copy(body, i, tBytes, 0, tBytes.Length)
                            i += tBytes.Length
                            Dim tstring As String
                            tstring = GetStringFromByteArray(tBytes)

                            Dim item As New ClassEventSetSubContent
                            With item
                                .EventSetSubID = subid
                                .EventSetSubContent = tstring
                            End With
                            .EventSetlist.Add(item)
                        Loop
                        Return True
                End Select

            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassEventSet_FromBytes")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Sets EventSetType on every call, so the last call's type decides how Tobytes encodes all
    ''' entries.
    ''' </summary>
    Sub Add(ByVal EventSetType As EnumEventSetType, _
            ByVal EventSetSubID As Byte, _
            ByVal EventSetSubContent As String)
        Try
            With Me
                .EventSetType = EventSetType

                Dim Item As New ClassEventSetSubContent
                With Item
                    .EventSetSubID = EventSetSubID
                    .EventSetSubContent = EventSetSubContent
                End With
                .EventSetlist.Add(Item)


            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassEventSet_Add")

        End Try
    End Sub

    ''' <summary>
    ''' Starts from an empty array and grows it for each entry. The eventType argument, not the
    ''' individual entries, decides whether contents are written.
    ''' </summary>
    Function GetEventSet(ByVal eventType As EnumEventSetType) As Array
        Dim bBytes(0) As Byte
        Array.Resize(bBytes, 0)
        Try

            For Each subEvent As ClassEventSetSubContent In EventSetlist
                With subEvent
                    Dim Index As Integer
                    Index = bBytes.Length
                    If eventType = EnumEventSetType.删除特定几项事件 Then
                        Array.Resize(bBytes, 1 + bBytes.Length)
                        bBytes(Index) = .EventSetSubID
                    Else
                        ' Grows by the ID byte, the length byte and the content. The cached
                        ' EventSetSubContentLen must equal the converted content length, which the
                        ' property setter keeps true.
                        Array.Resize(bBytes, .EventSetSubContentLen + 2 + bBytes.Length)
                        bBytes(Index) = .EventSetSubID : Index += 1
                        bBytes(Index) = .EventSetSubContentLen : Index += 1
                        Dim tData As Byte()
                        tData = ConvertStringToArray(.EventSetSubContent)
                        Array.Copy(tData, 0, bBytes, Index, tData.Length)
                    End If

                End With
            Next


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEventSet")

        End Try
        Return bBytes

    End Function

End Class


''' <summary>
''' Keeps an entry's content together with its converted byte length, so the encoder can write the
''' length prefix without converting again.
''' </summary>
Public Class ClassEventSetSubContent
    Public Property EventSetSubID As Byte
    Private eventSetSubContentLenValue As Byte
    Public ReadOnly Property EventSetSubContentLen As Byte
        Get
            Return Me.eventSetSubContentLenValue
        End Get
    End Property
    Private eventSetSubContentValue As String
    Public Property EventSetSubContent As String
        Get
            Return Me.eventSetSubContentValue
        End Get
        Set(ByVal value As String)
            ' CByte throws when the converted content exceeds 255 bytes, so longer content is
            ' refused and the previous value stays.
            Me.eventSetSubContentLenValue = CByte(ConvertStringToArray(value).Length)
            Me.eventSetSubContentValue = value
        End Set
    End Property
End Class
End Namespace
