''' <summary>
''' Splits a voice byte array into fixed-size chunks, wraps each chunk as a downlink play-data
''' packet with a running sequence number, and hands the packets out one at a time for sending.
''' InitPlayVoice fills the shared packet list and raises InitOk or InitError. BeginPlay marks
''' playback busy and returns the first packet, GetNextPlaySerialProtocol steps through the list,
''' and IsPlayEnd tells when the last packet has been handed out. EndPlayVoice only resets the
''' position, while CancelPlayVoice also empties the list and raises UserCancelPlay. The module
''' below turns service replies into packets and group and vehicle lists into tree nodes.
''' </summary>
Public Class ClassPlayVoice
    ''' <summary>
    ''' Chunk size in bytes; every packet carries this many content bytes except possibly the last
    ''' one.
    ''' </summary>
    Dim splitSize As Integer = 600
    Public Event InitOk(ByVal sender As Object, ByVal spList As List(Of ClassSerialProtocol))
    Public Event InitError(ByVal sender As Object, ByVal voiceData As Byte(), ByVal errMsg As String, ByVal errStack As String) ''初始化出错 
    ''' <summary>
    ''' InitOk subscribers receive this same list instance, so a later Clear empties the list they
    ''' hold as well.
    ''' </summary>
    Dim playVoiceList As List(Of ClassSerialProtocol) = New List(Of ClassSerialProtocol)()
    ''' <summary>
    ''' Index of the packet most recently handed out by BeginPlay or GetNextPlaySerialProtocol.
    ''' </summary>
    Dim playCounter As Integer = 0
    Dim isPlaying As Boolean = False
    Function IsPlayingNow() As Boolean
        Return isPlaying
    End Function
    Public Event UserCancelPlay(ByVal sender As Object)

    Public Function BeginPlay() As ClassSerialProtocol
        ' A second BeginPlay while playback is marked busy returns Nothing instead of restarting
        ' from the first packet.
        If isPlaying = False Then
            isPlaying = True
            If playVoiceList IsNot Nothing Then
                If playVoiceList.Count > 0 Then
                    playCounter = 0
                    Return playVoiceList(0)
                Else
                    ' With an empty list the busy flag is cleared again and playback ends at once,
                    ' returning Nothing.
                    isPlaying = False
                    IsPlayEnd()
                    EndPlayVoice()
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If

    End Function
    Public Function IsPlayEnd() As Boolean
        ' True once the counter sits on the last index, e.g. 3 packets with the counter at 2; an
        ' empty list gives -1, which the counter never equals.
        If playCounter = playVoiceList.Count - 1 Then

            Return True
        Else
            Return False
        End If
    End Function
    Public Function GetNextPlaySerialProtocol() As ClassSerialProtocol
        If playVoiceList IsNot Nothing Then
            If playVoiceList.Count > 0 Then
                ' The counter moves before the read, so the first call after BeginPlay returns
                ' item 1; it is valid only while IsPlayEnd is False, otherwise the index runs past
                ' the last item and the list throws.
                playCounter = playCounter + 1
                Return playVoiceList(playCounter)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    Public Sub EndPlayVoice()
        playCounter = 0
        isPlaying = False

    End Sub
    Public Sub CancelPlayVoice()
        playCounter = 0
        ' Unlike EndPlayVoice, this discards the packets, so InitPlayVoice must run again before
        ' another BeginPlay can return anything.
        playVoiceList.Clear()
        isPlaying = False
        RaiseEvent UserCancelPlay(Me)
    End Sub
    Public Sub InitPlayVoice(ByVal voiceData As Byte())
        ' Old packets are dropped first, even when the new data turns out to be Nothing.
        playVoiceList.Clear()
        playCounter = 0
        Try
            If voiceData IsNot Nothing Then
                If voiceData.Length > 0 Then
                    Dim tmpSn As Integer = 0
                    ' This is ceiling division: 1300 bytes give 1300 \ 600 = 2, plus one for the
                    ' 100-byte remainder, so the chunks are 600, 600 and 100; 1200 bytes give
                    ' exactly 2.
                    Dim divideVolume As Integer = voiceData.Length \ splitSize
                    If voiceData.Length Mod splitSize > 0 Then
                        divideVolume = divideVolume + 1
                    End If
                    
                    Dim divideList As New List(Of Byte())
                    Dim tmpNewDataLen As Integer = voiceData.Length
                    Dim tmpNewSplitData() As Byte
                    While tmpSn < divideVolume
                        tmpNewSplitData = New Byte() {}
                        If tmpSn = divideVolume - 1 Then
                            ' The last chunk takes whatever remains, which is a full 600 bytes
                            ' when the length divides evenly.
                            Array.Resize(tmpNewSplitData, voiceData.Length - tmpSn * splitSize)
                            Array.Copy(voiceData, tmpSn * splitSize, tmpNewSplitData, 0, tmpNewSplitData.Length)
                            divideList.Add(tmpNewSplitData)
                        Else
                            Array.Resize(tmpNewSplitData, splitSize)
                            Array.Copy(voiceData, tmpSn * splitSize, tmpNewSplitData, 0, tmpNewSplitData.Length)
                            divideList.Add(tmpNewSplitData)
                        End If

                        tmpSn = tmpSn + 1
                    End While
                    tmpSn = 0
                    Dim tmpSp As ClassSerialProtocol
                    For Each subdata As Byte() In divideList
                        tmpSp = New ClassSerialProtocol()
                        With tmpSp
                            .cmd = EnumCmd.下行播放数据
                            .content = subdata
                            ' Sequence numbers start at 0 and follow list order, wrapping after 255.
                            .sn = CByte(tmpSn Mod 256)
                        End With
                        playVoiceList.Add(tmpSp)
                        tmpSn = tmpSn + 1
                    Next
                    RaiseEvent InitOk(Me, playVoiceList)
                Else ''数据长度0，无声音数据
                    ' Zero-length data still reports success, passing an empty list.
                    RaiseEvent InitOk(Me, playVoiceList)
                End If
            Else
                ''空数据包
                playCounter = 0
                isPlaying = False
            End If
        Catch ex As Exception
            ''初始化异常
            RaiseEvent InitError(Me, voiceData, ex.Message, ex.StackTrace)
            ' Any exception during splitting is reported through InitError together with the
            ' original data.
            isPlaying = False

        End Try

    End Sub

End Class


Module publicfuction
    Private jsonHelper As ClassJSONHelper = New ClassJSONHelper()
    ''' <summary>
    ''' Returns the first packet of the deserialized array, or Nothing when the array is empty.
    ''' </summary>
    Public Function GetWSPacket(ByVal result As String) As WSPacket
        Dim messages As WSPacket() = New WSPacket(-1) {}
        messages = jsonHelper.JsonDeserializer(result, messages)
        For Each item As WSPacket In messages
            Return item
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Recursive: each group node receives its subgroup nodes first and then its vehicle nodes as
    ''' children. Both lists must be actual lists, because For Each over Nothing throws.
    ''' </summary>
    Public Function GetBindTree(ByVal giList As List(Of WindowsControlLibrary.ClassGroup)) As List(Of ClassTreeBind)
        Dim rst As New List(Of ClassTreeBind)
        Dim tmpItem As ClassTreeBind
        For Each gi As WindowsControlLibrary.ClassGroup In giList
            tmpItem = New ClassTreeBind
            With tmpItem
                .DisplayName = gi.GroupName
                .Name = gi.GroupName
                .id = gi.groupID
                .ParentID = gi.belongto
                ' currentType 0 marks a group node; GetBindTreeVehicleList gives vehicle nodes 1.
                .currentType = 0
                .children = GetBindTree(gi.SubGroupList)
                .children.AddRange(GetBindTreeVehicleList(gi.SubVehicleList)) ''车辆
            End With
            rst.Add(tmpItem)
        Next
        Return rst
    End Function
    Public Function GetBindTreeVehicleList(ByVal vehicleList As List(Of WindowsControlLibrary.ClassVehicleInfo)) As List(Of ClassTreeBind)
        Dim rst As New List(Of ClassTreeBind)
        Dim tmpItem As ClassTreeBind
        For Each vehicle As WindowsControlLibrary.ClassVehicleInfo In vehicleList
            tmpItem = New ClassTreeBind
            With tmpItem
                .DisplayName = vehicle.VehicleNO
                ' Vehicle nodes show the vehicle number but use TId as Name and Vsn as id.
                .Name = vehicle.TId
                .id = vehicle.Vsn
                .ParentID = vehicle.BelongsTo
                .currentType = 1
            End With
            rst.Add(tmpItem)
        Next
        Return rst
    End Function

End Module
