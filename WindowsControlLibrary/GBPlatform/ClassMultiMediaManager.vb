' Routes incoming multimedia upload messages and keeps one in-progress assembly per SIM card. For
' a split message, sub-packet 1 starts a fresh ClassGBMultiMediaData that replaces any entry for
' that SIM, and later sub-packets are added to the existing entry. Each accepted piece raises
' recPhotoDataPacket. On completion the manager raises recEntirePacket, then recNeedResendPacket
' carrying only the upload ID, and removes the entry. When the last-numbered sub-packet arrives
' before completion, BuildResend reports the missing numbers. An unsplit message is parsed once
' and raises recMsgPacket or recPhotoDataPacket by message ID and media type, without being
' stored.
Namespace GBPlatform
Public Class ClassMultiMediaManager
    ''' <summary>
    ''' Entries are added only when no entry for the SIM exists and are otherwise replaced, so each
    ''' SIM has at most one entry.
    ''' </summary>
    Private multiMediaDataList As New List(Of ClassGBMultiMediaData)

    Event recEntirePacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData)
    Event recPhotoDataPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaBasic, ByVal mc As ClassGBMsgContent, ByVal gpsData As ClassGBBasicPositionInfo, ByVal p4 As ClassGBMultiMediaData)
    Event recMsgPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData, ByVal mc As ClassGBMsgContent)
    Event recNeedResendPacket(ByVal o As Object, ByVal mmd As ClassGBMultiMediaData, ByVal resendArray As Array)

    Public Sub New()

        Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaManager_New")
        End Try
    End Sub

    Public Sub BatchMuitmediaDataUpload(ByVal body() As Byte, ByVal mc As ClassGBMsgContent)
        Try
            If CBool(mc.IsSplit) Then
                If mc.SubPacketSerialNo = 1 Then
                    ' A first sub-packet always starts a new assembly, which drops any partial
                    ' upload left from the same SIM.
                    Dim mmd As New ClassGBMultiMediaData(mc.SimCard, mc.SubPacketTotal)
                    Dim mmb As ClassGBMultiMediaBasic = mmd.FromBytesHeader(body, 1, mc)
                    Dim index As Integer = IsContainsTerminal(mc.SimCard)
                    If index = -1 Then
                        multiMediaDataList.Add(mmd)
                    Else
                        multiMediaDataList(index) = mmd
                    End If
                    RaiseEvent recPhotoDataPacket(body, mmb, mc, mmd.GpsData, mmd)
                Else
                    ' A later sub-packet with no stored assembly for its SIM is ignored.
                    Dim index As Integer = IsContainsTerminal(mc.SimCard)
                    If index = -1 Then
                        Exit Sub
                    End If
                    Dim mmb As ClassGBMultiMediaBasic = multiMediaDataList(index).FromBytesData(body, mc.SubPacketSerialNo)
                    If mmb Is Nothing Then
                        My.Application.Log.WriteEntry("mmb is nothing" & BitConverter.ToString(body))
                        Exit Sub
                    End If
                    RaiseEvent recPhotoDataPacket(body, mmb, mc, multiMediaDataList(index).GpsData, multiMediaDataList(index))

                    ' Sorting here means recEntirePacket handlers see the pieces in sub-packet
                    ' order.
                    If multiMediaDataList(index).IsComplete Then
                        multiMediaDataList(index).MultiMediaDataList.Sort(Function(a As ClassGBMultiMediaBasic, b As ClassGBMultiMediaBasic) a.SubPackNo.CompareTo(b.SubPackNo))
                        RaiseEvent recEntirePacket(body, multiMediaDataList(index))
                        Dim done As ClassGBMultiMediaData = multiMediaDataList(index)
                        ' Once removed, any further packets of this upload from the same SIM are
                        ' dropped by the index = -1 check.
                        multiMediaDataList.RemoveAt(index)
                        ' A completed upload is acknowledged with just its 4-byte ID and no list
                        ' of missing numbers; the same array is passed as sender and payload.
                        Dim id(3) As Byte
                        Dim idBytes() As Byte
                        idBytes = ConvertInt32ToArray(done.ID)
                        Array.Copy(idBytes, 0, id, 0, 4)
                        RaiseEvent recNeedResendPacket(id, done, id)
                        Exit Sub
                    End If

                    ' Missing pieces are reported only when the sub-packet whose number equals the
                    ' total is accepted and the upload is still incomplete.
                    If mc.SubPacketTotal = mc.SubPacketSerialNo Then
                        BuildResend(multiMediaDataList(index), mc)
                    End If
                End If
            Else

                ' An unsplit message is treated as its own sub-packet 1; the object exists only
                ' for this call and is never added to the list.
                Dim mmd As New ClassGBMultiMediaData(mc.SimCard, mc.SubPacketTotal)
                Dim mmb As ClassGBMultiMediaBasic = mmd.FromBytesHeader(body, 1, mc)
                If mmb Is Nothing Then
                    Exit Sub
                End If
                Select Case mc.MsgID
                    Case EnumGBMsgDefine.多媒体事件信息上传
                        RaiseEvent recMsgPacket(body, mmd, mc)
                    Case EnumGBMsgDefine.多媒体数据上传
                        ' Only the image media type raises an event here; other types are parsed
                        ' and then dropped.
                        Select Case mmd.MultiMediaType
                            Case EnumMultiMediaType.图像
                                RaiseEvent recPhotoDataPacket(body, mmb, mc, mmd.GpsData, mmd)
                        End Select
                End Select

            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchMuitmediaDataUpload:" & BitConverter.ToString(body) & " " & ex.StackTrace)
        End Try
    End Sub

    Public Sub BuildResend(ByVal mmdList As ClassGBMultiMediaData, ByVal mc As ClassGBMsgContent)
        Try
            Dim bt() As Byte = GetResendList(mmdList.MultiMediaDataList, mmdList.TotalPackCount)
            If bt IsNot Nothing Then
                ' The payload is the 4-byte upload ID followed by the resend list; missing numbers
                ' 3 and 5 give 4 + 1 + 2×2 = 9 bytes.
                Dim b(bt.Length - 1 + 4) As Byte
                Dim bpub() As Byte = ConvertInt32ToArray(mmdList.ID)
                Array.Copy(bpub, 0, b, 0, 4)
                Array.Copy(bt, 0, b, 4, bt.Length)
                RaiseEvent recNeedResendPacket(b, mmdList, b)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BuildResend")
        End Try
    End Sub

    ''' <summary>
    ''' Encodes the missing numbers as a count byte followed by 2 bytes each; CByte throws above
    ''' 255, so the method logs and returns Nothing, and BuildResend then raises no event.
    ''' </summary>
    Public Function GetResendList(ByVal dl As List(Of ClassGBMultiMediaBasic), ByVal total As Integer) As Array
        Try
            If dl.Count > 0 Then
                dl.Sort(Function(a As ClassGBMultiMediaBasic, b As ClassGBMultiMediaBasic) a.SubPackNo.CompareTo(b.SubPackNo))
            End If

            Dim list As New List(Of UInt16)
            For Each m As ClassGBMultiMediaBasic In dl
                list.Add(m.SubPackNo)
            Next

            Dim sl As List(Of UInt16) = GetResendList(list)

            Dim bs(0) As Byte
            Array.Resize(bs, sl.Count * 2 + 1)
            bs(0) = CByte(sl.Count)
            Dim i As Integer = 0
            While i < sl.Count
                Dim bt() As Byte = ConvertShortToArray(sl(i))
                Array.Copy(bt, 0, bs, i * 2 + 1, bt.Length)
                i += 1
            End While

            Return bs
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetResendList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Lists every number from 1 up to, but not including, the largest received one that is absent;
    ''' {6, 1, 4, 2} gives {3, 5}, and numbers above the largest received are never listed.
    ''' </summary>
    Public Function GetResendList(ByVal t As List(Of UInt16)) As List(Of UInt16)
        Dim i As UInt16 = 1
        t.Sort(Function(a As UInt16, b As UInt16) a.CompareTo(b))
        Dim sm As New List(Of UInt16)
        While i < t(t.Count - 1)
            If Not t.Contains(i) Then
                sm.Add(i)
            End If
            i += 1
        End While
        Return sm
    End Function

    ''' <summary>
    ''' Scans linearly, skips Nothing entries and returns the index of the first entry with this
    ''' terminal ID, or -1.
    ''' </summary>
    Private Function IsContainsTerminal(ByVal terminalID As String) As Integer
        Try
            Dim i As Integer = 0
            While i < multiMediaDataList.Count
                If multiMediaDataList(i) Is Nothing Then
                Else
                    With multiMediaDataList(i)
                        If .MyTerminalid = terminalID Then Return i
                    End With
                End If
                i += 1
            End While

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTerminal")
        End Try
        Return -1
    End Function

End Class
End Namespace
