''' <summary>
''' Reassembles one photo from numbered packets and carries the terminal, position, speed, timing
''' and retry values kept alongside it. BathPhotoPack puts ClassPhoto packets into a synchronized
''' Hashtable keyed by packet number. GetPhotoNumList reads those keys in ascending order, and
''' CheckRequireList turns them into the numbers missing between 0 and the highest received.
''' GetEntirePhotoData joins packets 0 to the highest into one byte array, passes over missing
''' packets and empties the table on every exit. Checking that CheckRequireList returns an empty
''' list before assembling is what keeps a gap out of the result.
''' </summary>
Public Class ClassCamera
    Implements IDisposable
    Protected Friend disposed As Boolean = False
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Runs its release block once: the packet table is emptied and dropped, and value-typed
    ''' properties given Nothing fall to 0 or Date.MinValue. With photoListValue Nothing,
    ''' BathPhotoPack and ClearPhotoList then do nothing and the readers return Nothing or -1.
    ''' Errors are logged, not thrown.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        Try
            If Not Me.disposed Then

                If disposing Then
                    ClearPhotoList()
                    photoListValue = Nothing
                    Terminalid = Nothing
                    Tag = Nothing
                    Speed = Nothing
                    retryCountValue = Nothing
                    ResendPosition = Nothing
                    PhotoNum = Nothing
                    Lng = Nothing
                    Lat = Nothing
                    LastRecTime = Nothing
                    CreateTime = Nothing
                End If
            End If
            ' Set even on Dispose(False), after which a later Dispose(True) skips the release
            ' block.
            Me.disposed = True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPhoto_DISPOSE")
        Finally

        End Try
    End Sub
    Private isRecEndFlagValue As Boolean
    ''' <summary>
    ''' 是否解析完毕
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsRecEndFlag() As Boolean
        Get
            Return isRecEndFlagValue
        End Get
        Set(ByVal value As Boolean)
            isRecEndFlagValue = value
        End Set
    End Property

    Private resendPositionValue As Int32
    ''' <summary>
    ''' 正在重发的位置
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ResendPosition() As Int32
        Get
            Return resendPositionValue
        End Get
        Set(ByVal value As Int32)
            resendPositionValue = value
        End Set
    End Property

    Private retryCountValue As Int32
    ''' <summary>
    ''' 重试数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RetryCount() As Int32
        Get
            Return retryCountValue
        End Get
        Set(ByVal value As Int32)
            retryCountValue = value
        End Set
    End Property

    Private isRaisedValue As Boolean
    ''' <summary>
    ''' 是否已经提出
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsRaised() As Boolean
        Get
            Return isRaisedValue
        End Get
        Set(ByVal value As Boolean)
            isRaisedValue = value
        End Set
    End Property

    Private terminalIDValue As String
    ''' <summary>
    ''' TERMINAL ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Terminalid() As String
        Get
            Return terminalIDValue
        End Get
        Set(ByVal value As String)
            terminalIDValue = value
        End Set
    End Property

    Private tagValue As Object
    ''' <summary>
    ''' TAG
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Tag() As Object
        Get
            Return tagValue
        End Get
        Set(ByVal value As Object)
            tagValue = value
        End Set
    End Property

    Private cameraNoValue As Int32
    ''' <summary>
    ''' 相机编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CameraNo() As Int32
        Get
            Return cameraNoValue
        End Get
        Set(ByVal value As Int32)
            cameraNoValue = value
        End Set
    End Property

    Private photoNumValue As Int32
    ''' <summary>
    ''' 照片编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PhotoNum() As Int32
        Get
            Return photoNumValue
        End Get
        Set(ByVal value As Int32)
            photoNumValue = value
        End Set
    End Property

    ''' <summary>
    ''' The synchronized wrapper serializes single reads and writes but does not cover enumeration,
    ''' so GetPhotoNumList locks SyncRoot while walking the keys. Keys are boxed Int32 values; a
    ''' lookup with another numeric type, such as a Byte, finds nothing.
    ''' </summary>
    Private photoListValue As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' 批量打包照片
    ''' </summary>
    ''' <param name="photoNum"></param>
    ''' <param name="photo"></param>
    ''' <remarks></remarks>
    Public Sub BathPhotoPack(ByVal photoNum As Int32, ByVal photo As ClassPhoto)

        ' A second packet with the same number replaces the first. A missing key reads as Nothing,
        ' and the indexer adds or replaces, so a duplicate key never throws.
        If photoListValue IsNot Nothing Then
            Dim p As ClassPhoto = CType(photoListValue(photoNum), ClassPhoto)
            If p Is Nothing Then
                photoListValue(photoNum) = photo
            Else
                photoListValue(photoNum) = photo
            End If
        End If

    End Sub

    Private createTimeValue As Date = Nothing
    ''' <summary>
    ''' 创建时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CreateTime() As Date
        Get
            Return createTimeValue
        End Get
        Set(ByVal value As Date)
            createTimeValue = value
        End Set
    End Property

    Private lastRecTimeValue As Date = Nothing
    ''' <summary>
    ''' 最后接受时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastRecTime() As Date
        Get
            Return lastRecTimeValue
        End Get
        Set(ByVal value As Date)
            lastRecTimeValue = value
        End Set
    End Property

    Private speedValue As Int32
    ''' <summary>
    ''' SPEED
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Speed() As Int32
        Get
            Return speedValue
        End Get
        Set(ByVal value As Int32)
            speedValue = value
        End Set
    End Property

    Private latValue As Single
    ''' <summary>
    ''' LAT
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Lat() As Single
        Get
            Return latValue
        End Get
        Set(ByVal value As Single)
            latValue = value
        End Set
    End Property

    Private lngValue As Single
    ''' <summary>
    ''' LNG
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Lng() As Single
        Get
            Return lngValue
        End Get
        Set(ByVal value As Single)
            lngValue = value
        End Set
    End Property

    ''' <summary>
    ''' 获取改照片的二进制
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEntirePhotoData() As Array
        ' Returns Nothing when the table is empty (GetMaxPhotoNum gives -1, so the loop never
        ' runs), when the last packet yields no bytes, or after a logged error. Packets absent
        ' below the highest number are passed over, and the result then simply lacks their bytes.
        Try
            Dim photoNum As Int32 = GetMaxPhotoNum()
            Dim bytes() As Byte = New Byte(0) {}
            Array.Resize(bytes, 0)
            For i = 0 To photoNum
                Dim h() As Byte = GetPhotoByPhotoNum(i)
                If i = photoNum Then
                    If h IsNot Nothing Then
                        ' Example: FF at index 10 and D9 at 11 give 10, end_index 11, and 12 bytes
                        ' copied (0 to 11), so both marker bytes are kept and anything after them
                        ' in the last packet is dropped. With no pair, -1 becomes 0 and one byte
                        ' is copied.
                        Dim end_index As Int32 = GetEndFlagIndex(h)
                        end_index += 1
                        Dim curlen As Int32 = bytes.Length
                        Array.Resize(bytes, end_index + 1 + bytes.Length)
                        Array.Copy(h, 0, bytes, curlen, end_index + 1)
                        ClearPhotoList()
                        Return bytes

                    End If
                Else
                    ' Nothing here means the number is absent or its payload is not a Byte array;
                    ' that slot adds no bytes.
                    If h IsNot Nothing Then
                        Dim curlen As Int32 = bytes.Length
                        Array.Resize(bytes, h.Length + bytes.Length)
                        Array.Copy(h, 0, bytes, curlen, h.Length)
                    End If
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEntirePhotoData")
        End Try
        ClearPhotoList()
        Return Nothing
    End Function

    ''' <summary>
    ''' 清楚所有的照片列表
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearPhotoList()
        ' A Nothing table, as after Dispose, is skipped, and errors are logged so that Dispose and
        ' GetEntirePhotoData carry on.
        Try
            If photoListValue IsNot Nothing Then
                photoListValue.Clear()
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClearPhotoList")
        End Try

    End Sub

    ''' <summary>
    ''' 根据照片编号获取照片数据
    ''' </summary>
    ''' <param name="pn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPhotoByPhotoNum(ByVal pn As Int32) As Byte()
        ' A missing number gives Nothing from the Hashtable indexer; a payload of another array
        ' type fails the cast, is logged, and also gives Nothing. The array returned is the stored
        ' one, so writing to it changes the packet.
        Try
            If photoListValue IsNot Nothing Then
                Dim p As ClassPhoto = CType(photoListValue(pn), ClassPhoto)
                If p IsNot Nothing Then
                    Return CType(p.PhotoData, Byte())
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPhotoByPhotoNum")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取结束符号的索引
    ''' </summary>
    ''' <param name="photoData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEndFlagIndex(ByVal photoData As Array) As Int32
        ' Returns the index of the FF in the first FF D9 pair, or -1. Stopping at Length - 1 keeps
        ' photoData(i + 1) in range, so arrays of 0 or 1 bytes give -1; Nothing throws on Length,
        ' is logged, and gives -1.
        Try
            Dim i As Int32 = 0

            While i < (photoData.Length - 1)
                If photoData(i) = &HFF And photoData(i + 1) = &HD9 Then
                    Return i
                End If
                i += 1
            End While

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEndFlagIndex")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The list is sorted ascending, so its last item is the highest packet number; -1 stands for
    ''' no packets.
    ''' </summary>
    Public Function GetMaxPhotoNum() As Int32
        Dim l As List(Of Int32) = GetPhotoNumList()
        If l Is Nothing Then
            Return -1
        Else
            Return l.Item(l.Count - 1)
        End If
    End Function

    ''' <summary>
    ''' 按照编号排序的照片编号列表
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPhotoNumList() As List(Of Int32)
        ' Holding SyncRoot blocks writers during the walk, since a Hashtable enumerator throws if
        ' the table changes under it. Returns Nothing, not an empty list, when there are no
        ' packets, after Dispose, or after a logged error. Example: keys 3, 0, 1 give [0, 1, 3].
        Try
            Dim l As New List(Of Int32)
            If photoListValue IsNot Nothing Then
                SyncLock photoListValue.SyncRoot
                    For Each k As Int32 In photoListValue.Keys
                        l.Add(k)
                    Next
                    If l.Count <> 0 Then
                        l.Sort(Function(ByVal a As Int32, ByVal b As Int32) a.CompareTo(b))
                        Return l
                    Else
                        Return Nothing
                    End If
                End SyncLock
            End If
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPhotoNumList" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

    Public Function CheckRequireList() As List(Of Int32)
        ' An empty result means every number from 0 to the highest received is present; it cannot
        ' show packets above the highest that have not arrived yet.
        Try
            Dim l As List(Of Int32) = Me.GetPhotoNumList()
            If l Is Nothing Then
                Return Nothing
            End If
            Return RequireResendList(l)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CheckRequireList")
        End Try
        Return Nothing
    End Function

    Public Function RequireResendList(ByVal recList As List(Of Int32)) As List(Of Int32)
        ' Example: [0, 1, 3, 5] gives max 5, and checking 0 to 5 yields [2, 4]. An empty input
        ' yields [0], since GetMax returns 0. A Nothing list throws inside GetMax, is logged, and
        ' gives Nothing.
        Try
            Dim resendList As New List(Of Int32)
            Dim m As Int32 = GetMax(recList)
            For i = 0 To m
                If Not recList.Contains(i) Then
                    resendList.Add(i)
                End If
            Next
            Return resendList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "RequireResend")
        End Try
        Return Nothing
    End Function
    Public Function GetMax(ByVal recList As List(Of Int32)) As Int32
        ' Starting at 0 means an empty list gives 0 and negative numbers never win; the order of
        ' the list does not matter. There is no Try here, so a Nothing list throws to the caller.
        Dim max As Int32 = 0
        For Each k As Int32 In recList
            If k > max Then
                max = k
            End If
        Next
        Return max
    End Function

End Class
