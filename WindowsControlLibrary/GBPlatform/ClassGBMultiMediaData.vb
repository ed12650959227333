' Reassembles one terminal's multimedia upload from numbered sub-packets. FromBytesHeader parses
' the first packet: the ID, four single-byte fields and a 28-byte position block. It stores the
' rest of that packet as a sub-packet, and FromBytesData adds the later ones. Both skip a
' sub-packet number that is already stored and set IsComplete once the stored count equals
' TotalPackCount. GetMMData then orders the pieces by number and joins them into one byte array.
Namespace GBPlatform
Public Class ClassGBMultiMediaData
    Public Sub New(ByVal tid As String, ByVal tpc As UInt16)
        Try
            IsComplete = False
            With Me
                .MyTerminalid = tid
                .TotalPackCount = tpc
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassGBMultiMediaData_New")
        End Try
    End Sub

    Property IsComplete As Boolean
    Property MyTerminalid As String

    Property TotalPackCount As UInt16
    ''' <summary>
    ''' Returns the 1-based position of the first stored piece with this number, or -1 when it is
    ''' absent or the search throws.
    ''' </summary>
    Function IsContainsSubPackNo(ByVal pn As Integer) As Integer
        Try
            Dim i As Integer = 1
            For Each m As ClassGBMultiMediaBasic In MultiMediaDataList
                If m.SubPackNo = pn Then
                    Return i
                End If
                i += 1
            Next

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsSubPackNo")
        End Try

        Return -1
    End Function

    Function FromBytesData(ByVal body() As Byte, ByVal subPackNo As UInt16) As ClassGBMultiMediaBasic
        Try
            UpdateDate = Now
            ' With TotalPackCount 10, sub-packet 0 or 11 returns Nothing and is never stored, so
            ' it cannot count toward completion.
            If subPackNo < 1 OrElse subPackNo > TotalPackCount Then
                Return Nothing
            End If
            Dim i As Integer = IsContainsSubPackNo(subPackNo)

            If i = -1 Then
                Dim mmb As New ClassGBMultiMediaBasic
                mmb.SubPackNo = subPackNo
                mmb.MultiMediaData = body
                MultiMediaDataList.Add(mmb)
                If MultiMediaDataList.Count = TotalPackCount Then
                    IsComplete = True
                End If
                Return mmb
            End If
            ' A duplicate number leaves the list as it is and falls through to return Nothing,
            ' which callers treat as rejected.
            If MultiMediaDataList.Count = TotalPackCount Then
                IsComplete = True
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "FromBytesData")
        End Try
        Return Nothing
    End Function

    Function FromBytesHeader(ByVal body() As Byte, ByVal subPackNo As UInt16, ByVal mc As ClassGBMsgContent) As ClassGBMultiMediaBasic
        Try
            Dim i As Integer = 0
            ID = GetDWordFromByte(body, i)
            i += 4

            MultiMediaType = body(i)
            i += 1

            MultiMediaEncodeType = body(i)
            i += 1

            ActionType = body(i)
            i += 1

            ChannelID = body(i)
            i += 1

            ' The position block is 28 bytes (indices 0 to 27) starting at offset 8, after the
            ' 4-byte ID and four single bytes, so media data starts at offset 36; a 100-byte body
            ' yields 64 media bytes, and a body under 36 bytes throws and is logged.
            Dim gpsdata(27) As Byte
            Array.Copy(body, 8, gpsdata, 0, gpsdata.Length)
            Dim mmdata(body.Length - gpsdata.Length - 8 - 1) As Byte
            Array.Copy(body, 8 + gpsdata.Length, mmdata, 0, mmdata.Length)

            UpdateDate = Now

            Me.GpsData.FromBytes(gpsdata, mc.SimCard)

            ' The total from the message content replaces the count passed to the constructor.
            TotalPackCount = mc.SubPacketTotal

            MsgContent = mc

            i = IsContainsSubPackNo(subPackNo)

            If i = -1 Then
                Dim mmb As New ClassGBMultiMediaBasic
                mmb.SubPackNo = subPackNo
                mmb.MultiMediaData = mmdata
                MultiMediaDataList.Add(mmb)
                If MultiMediaDataList.Count = TotalPackCount Then
                    IsComplete = True
                End If
                Return mmb
            End If

            If MultiMediaDataList.Count = TotalPackCount Then
                IsComplete = True
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaUpLoadDataFromBytes:" & String.Format("body:{0},subPackNo:{1}", BitConverter.ToString(body), subPackNo))
        End Try
        Return Nothing
    End Function

    Public Property MsgContent As New ClassGBMsgContent
    Public Property MultiMediaDataList As New List(Of ClassGBMultiMediaBasic)
    Function GetMMData() As Array
        Try
            ' Sorting happens in place, so MultiMediaDataList itself stays in sub-packet order
            ' afterwards.
            MultiMediaDataList.Sort(Function(a As ClassGBMultiMediaBasic, c As ClassGBMultiMediaBasic) a.SubPackNo.CompareTo(c.SubPackNo))
            ' The array is emptied before the loop so joining starts at length zero; each piece
            ' grows it by its own length and is copied in at the old end.
            Dim b(0) As Byte
            Array.Resize(b, 0)
            For Each mb As ClassGBMultiMediaBasic In MultiMediaDataList
                With mb
                    Dim b1() As Byte = mb.MultiMediaData
                    Dim i As Integer = b.Length
                    Array.Resize(b, b1.Length + i)
                    Array.Copy(b1, 0, b, i, b1.Length)
                End With
            Next
            Return b
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Property UpdateDate As Date
    Public Property GpsData As New ClassGBBasicPositionInfo
    Public Property ChannelID As Byte
    Public Property ActionType As EnumActionType
    Public Property MultiMediaEncodeType As EnumMultiMediaEnCodeType
    Public Property MultiMediaType As EnumMultiMediaType
    Public Property ID As Integer

End Class
End Namespace
