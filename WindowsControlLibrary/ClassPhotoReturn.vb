''' <summary>
''' Decodes one photo packet received from a terminal into properties and re-encodes them, with a
''' caller-supplied address and the vno text, into a second byte layout. GetUnCodePhotoClass reads a
''' zero-padded 15-byte terminal id, camera and photo numbers, packet number, data length, the data,
''' longitude, latitude, speed and a binary date, in that order. For packet 0 it first lets
''' ReplaceHead rewrite the byte where the data begins. GetEscapData writes the properties out with
''' length prefixes, so it depends on a prior decode or on the properties being set directly.
''' </summary>
Public Class ClassPhotoReturn
    Private vnoValue As String
    Public Property vno() As String
        Get
            Return vnoValue
        End Get
        Set(ByVal value As String)
            vnoValue = value
        End Set
    End Property

    Private systemTimeValue As Date
    ''' <summary>
    ''' SYSTEM TIME
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SystemTime() As Date
        Get
            Return systemTimeValue
        End Get
        Set(ByVal value As Date)
            systemTimeValue = value
        End Set
    End Property

    Private packDataValue As Array
    ''' <summary>
    ''' 分包数据
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PackData() As Array
        Get
            Return packDataValue
        End Get
        Set(ByVal value As Array)
            packDataValue = value
        End Set
    End Property

    Private packNoValue As UInt16
    ''' <summary>
    ''' 包的编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PackNo() As UInt16
        Get
            Return packNoValue
        End Get
        Set(ByVal value As UInt16)
            packNoValue = value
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

    Private cameraNoValue As Byte
    ''' <summary>
    ''' 相机编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CameraNo() As Byte
        Get
            Return cameraNoValue
        End Get
        Set(ByVal value As Byte)
            cameraNoValue = value
        End Set
    End Property

    Private photoNumValue As Byte
    ''' <summary>
    ''' 照片编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PhotoNum() As Byte
        Get
            Return photoNumValue
        End Get
        Set(ByVal value As Byte)
            photoNumValue = value
        End Set
    End Property

    Private speedValue As UInt16
    ''' <summary>
    ''' SPEED
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Speed() As UInt16
        Get
            Return speedValue
        End Get
        Set(ByVal value As UInt16)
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
    ''' True once every field through SystemTime is read; False for fewer than 15 bytes, too few
    ''' bytes for the data plus 18 trailing bytes, or a logged error. Multi-byte values use
    ''' BitConverter, so they follow the machine's byte order. Properties set before a failure keep
    ''' their new values.
    ''' </summary>
    Public Function GetUnCodePhotoClass(ByVal recBytes() As Byte) As Boolean
        Dim nowIndex As Int32 = 0

        Try
            Dim tmp(14) As Byte
            If recBytes.Length < 15 Then
                Return False
            End If
            Array.Copy(recBytes, 0, tmp, 0, tmp.Length)
            ' The id is cut at its first zero byte; with no zero, all 15 bytes are kept.
            ' Encoding.Default depends on the system, so the same bytes may decode differently
            ' elsewhere.
            Dim b() As Byte = CType(GetArrayWithOutZero(tmp), Byte())
            If b Is Nothing Then Return False
            Me.Terminalid = System.Text.Encoding.Default.GetString(b)
            nowIndex += tmp.Length

            Me.CameraNo = recBytes(nowIndex)
            nowIndex += 1


            Me.PhotoNum = recBytes(nowIndex)
            nowIndex += 1

            ' Header offsets: id 0-14, camera 15, photo 16, packet number 17-18, data length
            ' 19-20; data starts at 21.
            Me.PackNo = BitConverter.ToUInt16(recBytes, nowIndex)
            nowIndex += 2

            Dim datalen As UInt16 = BitConverter.ToUInt16(recBytes, nowIndex)
            nowIndex += 2

            ' For packet 0 only, ReplaceHead may return an array one byte longer whose data start
            ' is rewritten.
            If Me.PackNo = 0 Then
                recBytes = ReplaceHead(recBytes, nowIndex)
            End If

            ' Needs room for the data plus longitude, latitude, speed and time (4+4+2+8). Example:
            ' datalen 100 needs at least 21+100+18 = 139 bytes.
            If recBytes.Length < datalen + nowIndex + 4 + 4 + 2 + 8 Then
                Return False
            End If
            Array.Resize(tmp, datalen)
            Array.Copy(recBytes, nowIndex, tmp, 0, datalen)
            Me.PackData = tmp
            nowIndex += datalen

            Me.Lng = BitConverter.ToSingle(recBytes, nowIndex)
            nowIndex += 4

            Me.Lat = BitConverter.ToSingle(recBytes, nowIndex)
            nowIndex += 4

            Me.Speed = BitConverter.ToUInt16(recBytes, nowIndex)
            nowIndex += 2

            ' The 8 bytes are read as a Date.ToBinary value, which carries the ticks and the Kind.
            Me.SystemTime = Date.FromBinary(BitConverter.ToInt64(recBytes, nowIndex))
            nowIndex += 2

            datalen = recBytes(nowIndex)
            nowIndex += 1

            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnCodePhotoClass" & BitConverter.ToString(recBytes))
        End Try

        Return False

    End Function

    ''' <summary>
    ''' 获取告警数据
    ''' </summary>
    ''' <param name="addr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEscapData(ByVal addr As String) As Byte()
        ' Output order: 1-byte id length and UTF-8 id; longitude and latitude times 100000 (116.39
        ' becomes about 11639000); speed; system time as UTC milliseconds; camera, photo and
        ' packet numbers as one byte each; 2-byte data length and data; 2-byte length and UTF-8
        ' addr; 1-byte length and UTF-8 vno. Returns Nothing after logging when Terminalid, addr,
        ' vno or PackData is Nothing, or when a value does not fit its field.
        Try
            With Me
                Dim index As Int32 = 0
                Dim bb() As Byte
                ' Begins with one slot for the id length; each later field grows the array by its
                ' size before copying in at index.
                Dim totalArray() As Byte = New Byte(0) {}
                Dim tb() As Byte = System.Text.Encoding.UTF8.GetBytes(.Terminalid)
                ' With VB's default overflow checks, an id over 255 UTF-8 bytes throws here, so
                ' the call returns Nothing.
                totalArray(index) = tb.Length
                index += 1
                Array.Resize(totalArray, totalArray.Length + tb.Length)
                Array.Copy(tb, 0, totalArray, index, tb.Length)
                index += tb.Length

                Array.Resize(totalArray, totalArray.Length + 4)
                bb = ConvertInt32ToArray(.Lng * 100000.0)
                Array.Copy(bb, 0, totalArray, index, bb.Length)
                index += bb.Length

                Array.Resize(totalArray, totalArray.Length + 4)
                bb = ConvertInt32ToArray(.Lat * 100000.0)
                Array.Copy(bb, 0, totalArray, index, bb.Length)
                index += bb.Length


                Array.Resize(totalArray, totalArray.Length + 4)
                bb = ConvertInt32ToArray(.Speed)
                Array.Copy(bb, 0, totalArray, index, bb.Length)
                index += bb.Length


                Array.Resize(totalArray, totalArray.Length + 8)
                bb = ConvertLongToArray(ConvertDateToUtcMs(.SystemTime))
                Array.Copy(bb, 0, totalArray, index, bb.Length)
                index += bb.Length

                Array.Resize(totalArray, totalArray.Length + 1)
                totalArray(index) = .CameraNo
                index += 1

                Array.Resize(totalArray, totalArray.Length + 1)
                totalArray(index) = .PhotoNum
                index += 1

                Array.Resize(totalArray, totalArray.Length + 1)
                ' PackNo takes one byte here; a number above 255 overflows and the call returns
                ' Nothing.
                totalArray(index) = .PackNo
                index += 1

                Array.Resize(totalArray, totalArray.Length + 2)
                Dim curLen As UInt16 = .PackData.Length
                bb = ConvertShortToArray(curLen)
                Array.Copy(bb, 0, totalArray, index, bb.Length)
                index += bb.Length

                Array.Resize(totalArray, totalArray.Length + .PackData.Length)
                Array.Copy(.PackData, 0, totalArray, index, .PackData.Length)
                index += .PackData.Length

                Dim utf8Bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(addr)
                Array.Resize(totalArray, totalArray.Length + 2 + utf8Bytes.Length)
                bb = ConvertShortToArray(utf8Bytes.Length)
                Array.Copy(bb, 0, totalArray, index, bb.Length)
                index += bb.Length
                Array.Copy(utf8Bytes, 0, totalArray, index, utf8Bytes.Length)
                index += utf8Bytes.Length


                ' GetUnCodePhotoClass never sets vno, so it must be assigned before this call or
                ' GetBytes throws.
                utf8Bytes = System.Text.Encoding.UTF8.GetBytes(.vno)
                Array.Resize(totalArray, totalArray.Length + 1 + utf8Bytes.Length)
                totalArray(index) = utf8Bytes.Length
                index += 1
                Array.Copy(utf8Bytes, 0, totalArray, index, utf8Bytes.Length)

                Return totalArray
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEscapPhotoData")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' If b(i) is 3B and neither b(i) is FF nor b(i + 1) is D8, returns a copy one byte longer with
    ''' that 3B replaced by FF D8 and the rest shifted right; otherwise returns b. Example: 3B 00 11
    ''' becomes FF D8 00 11. The tail count tmp.Length - i - 2 equals b.Length - i - 1, exactly the
    ''' bytes after i.
    ''' </summary>
    Private Function ReplaceHead(ByVal b() As Byte, ByVal i As Int32) As Array
        If Not b(i) = &HFF And Not b(i + 1) = &HD8 Then
            If b(i) = &H3B Then
                Dim tmp(b.Length) As Byte
                Array.Copy(b, 0, tmp, 0, i)
                tmp(i) = &HFF
                tmp(i + 1) = &HD8
                Array.Copy(b, i + 1, tmp, i + 2, tmp.Length - i - 2)
                Return tmp
            End If
        End If

        Return b
    End Function


    ''' <summary>
    ''' Gives the index of the first zero byte, or -1 when there is none.
    ''' </summary>
    Private Function GetZeroIndex(ByVal tmp() As Byte) As Int32
        Dim i As Int32 = 0

        Try
            While i < tmp.Length
                If tmp(i) = 0 Then
                    Return i
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetZeroIndex")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Array.Resize gives the ByVal parameter a new, shorter array and leaves the caller's array as
    ''' it was. Example: 05 07 00 00 gives 05 07; a leading zero gives an empty array.
    ''' </summary>
    Private Function GetArrayWithOutZero(ByVal tmp() As Byte) As Array
        Try

            Dim index As Int32 = GetZeroIndex(tmp)
            If index = -1 Then Return tmp
            Array.Resize(tmp, index)
            Return tmp

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetStringWithOutZero")
        End Try

        Return Nothing
    End Function

End Class
