Namespace GBPlatform
'''<summary>
''' 信息服务点播菜单设置
'''</summary>
'''<remarks>此命令允许上级信息服务（ 如道路客运联网上级服务器、统一呼叫服务器等） 通过平台中转向车载终端发送信息点播菜单数据。</remarks>
Public Class ClassInfomationDDSet
    Private setTypeValue As InformationDDSetType '信息项设置类型：0－删除终端全部信息项，1－更新菜单，2－追加菜单，3－修改菜单
    Private informationListCountValue As Byte '信息项总数  BYTE（1）
    Private informationListValue As New List(Of ClassInfomationDDSubItem) '信息项列表 信息项总数：N×信息项数据

    ''' <summary>
    ''' 信息项设置类型：0－删除终端全部信息项，1－更新菜单，2－追加菜单，3－修改菜单
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Enum InformationDDSetType As Byte
        删除终端全部信息项 = &H0
        更新菜单 = &H1
        追加菜单 = &H2
        修改菜单 = &H3
    End Enum
    ''' <summary>
    ''' Builds the body as one set-type byte, one item-count byte, then each item's ToBytes output
    ''' in list order. The buffer starts at two bytes and grows by each item's length. For example,
    ''' one item whose name encodes to 4 bytes gives 2 + (1 + 2 + 4) = 9 bytes.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim info() As Byte = New Byte((1) + (1) - 1) {}
            Dim st As Integer = 0
            With Me
                info(st) = CType(.SetType, Byte)
                st += 1
                ' The count comes from the live list, not from InformationListCount. With more
                ' than 255 items, CByte throws OverflowException, which is logged, and the method
                ' returns Nothing.
                info(st) = CByte(.informationList.Count)
                st += 1

                For Each item As ClassInfomationDDSubItem In .informationList
                    Dim body() As Byte = item.ToBytes
                    Array.Resize(info, info.Length + body.Length)
                    Array.Copy(body, 0, info, st, body.Length)
                    st = st + body.Length
                Next
            End With
            Return info
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassInfomationDDSet_ToBytes()")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Parses the layout that ToBytes writes. After the two header bytes, it keeps reading items
    ''' until the body is used up. Each ClassInfomationDDSubItem.FromBytes call moves i forward
    ''' through its ByRef parameter, and the stored count byte does not limit the loop. Parsed items
    ''' are appended to informationList as it stands, and a two-byte body yields no items and True.
    ''' </summary>
    Public Function CmdGetInformationDDMenuSet(ByVal body() As Byte) As Boolean
        Try
            Dim i As Integer = 0
            With Me
                .SetType = CType(body(i), InformationDDSetType)
                i += 1
                .informationListCountValue = body(i)
                i += 1
                While i < body.Length
                    Dim tmpItem As New ClassInfomationDDSubItem
                    Dim success As Boolean = tmpItem.FromBytes(body, i)
                    If success Then
                        .informationList.Add(tmpItem)
                    Else
                        ' A failing item ends the parse with False, and the items added before it
                        ' stay in the list.
                        Return False
                    End If
                End While
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCmdInformationDDMenuSet")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 向点播信息集合中添加项
    ''' </summary>
    ''' <param name="sETType">信息项设置类型：0－删除终端全部信息项，1－更新菜单，2－追加菜单，3－修改菜单</param>
    ''' <param name="infoType">信息类型，待定</param>
    ''' <param name="infoName">信息名称N/Length</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal sETType As ClassInfomationDDSet.InformationDDSetType, ByVal infoType As Byte, ByVal infoName As String)
        Try
            With Me
                .SetType = sETType
                Dim tmpItem As New ClassInfomationDDSubItem
                With tmpItem
                    .InformaitonType = infoType
                    .InformationName = infoName
                End With
                .informationList.Add(tmpItem)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassInfomationDDSet_Add")
        End Try
    End Sub
    Public Property SetType() As InformationDDSetType
        Get
            Return Me.setTypeValue
        End Get
        Set(ByVal value As InformationDDSetType)
            Me.setTypeValue = value
        End Set
    End Property
    ''' <summary>
    ''' This value is set only by CmdGetInformationDDMenuSet; ToBytes writes informationList.Count
    ''' instead.
    ''' </summary>
    Public ReadOnly Property InformationListCount() As Byte
        Get
            Return Me.informationListCountValue
        End Get
    End Property
    Public Property informationList() As List(Of ClassInfomationDDSubItem)
        Get
            Return Me.informationListValue
        End Get
        Set(ByVal value As List(Of ClassInfomationDDSubItem))
            Me.informationListValue = value
        End Set
    End Property
End Class
Public Class ClassInfomationDDSubItem
    Private infomationTypeValue As Byte
    Private informationNameLengthValue As UShort
    Private informationNameValue As String
    ''' <summary>
    ''' The layout is one type byte, a two-byte name length, then the name bytes. The buffer is
    ''' sized from InformationNameLength, which the InformationName setter computes from the same
    ''' ConvertStringToArray encoding copied below. A name that encodes to 6 bytes therefore gives 9
    ''' bytes.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Try
            Dim fieldBytes() As Byte = {}

            Dim info() As Byte = New Byte((1) + (2) + (InformationNameLength - 1) + 1 - 1) {}
            Dim st As Integer = 0
            With Me
                info(st) = .InformaitonType
                st += 1
                fieldBytes = ConvertShortToArray(.InformationNameLength)
                ' Only the first two bytes of ConvertShortToArray's result are copied, in whatever
                ' byte order that helper produces.
                Array.Copy(fieldBytes, 0, info, st, 2)
                st = st + 2

                fieldBytes = ConvertStringToArray(.InformationName)
                Array.Copy(fieldBytes, 0, info, st, fieldBytes.Length)
                st = st + fieldBytes.Length
            End With


            Return info
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassInfomationDDSubItem_ToBytes")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads one item starting at i and leaves i just past it, so callers can loop over consecutive
    ''' items. Example: with i = 2 and a length word of 4, the type is at 2, the length at 3–4 and
    ''' the name at 5–8, and i ends at 9.
    ''' </summary>
    Public Function FromBytes(ByVal body() As Byte, ByRef i As Integer) As Boolean
        Try
            With Me
                .InformaitonType = body(i)
                i += 1
                Dim len As UShort = GetWordFromByte(body, i)
                i += 2
                Dim b() As Byte = New Byte((len) - 1 + 1 - 1) {}

                ' If the length exceeds the bytes left, Array.Copy throws; this is logged and
                ' False is returned, with i already moved past the type and length.
                Array.Copy(body, i, b, 0, len)
                .InformationName = GetStringFromByteArray(b)

                i = i + b.Length
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassInfomationDDSubItem_FromBytes")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 信息类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    '''<remarks>信息类型，待定 BYTE（1）</remarks>
    Public Property InformaitonType() As Byte
        Get
            Return Me.infomationTypeValue
        End Get
        Set(ByVal value As Byte)
            Me.infomationTypeValue = value
        End Set
    End Property
    Public ReadOnly Property InformationNameLength() As UShort
        Get
            Return Me.informationNameLengthValue
        End Get
    End Property
    ''' <summary>
    ''' 信息名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>信息名称N/Length</remarks>
    Public Property InformationName() As String
        Get
            Return Me.informationNameValue
        End Get
        Set(ByVal value As String)
            ' The length is recalculated from the encoded string whenever the name is set, which
            ' keeps ToBytes consistent. A parsed name is re-encoded rather than keeping the length
            ' read from the bytes.
            Me.informationNameLengthValue = CType(ConvertStringToArray(value).Length, UShort)
            Me.informationNameValue = value
        End Set
    End Property
End Class
End Namespace
