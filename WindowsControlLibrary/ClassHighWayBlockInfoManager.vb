Imports System.Net
Imports System.Text.RegularExpressions
Imports System.IO
Imports Newtonsoft.Json
Imports System.Data.SqlClient

''' <summary>
''' The list request raises recHighWayTotalInfo. Detail requests then run one block at a time, each
''' response starting the next. After the last block, the details are merged, raised and stored.
''' </summary>
Public Class ClassHighWayBlockInfoManager
    ''' <summary>
    ''' 路况接口的地址，可改到别的服务（例如本机的替身）
    ''' </summary>
    Public Shared Property BaseUrl As String = "http://glcx.moc.gov.cn"
    Private databaseStr As String = ""
    Private Event recHighWayTotalInfo(ByVal o As Object, ByVal hwList As List(Of ClassHighWayBlockInfo), ByVal jsonStr As String)
    Public Event recHighWayTotalDetailInfo(ByVal o As Object, ByVal hwList As List(Of ClassHighWayBlockDetailInfo), ByVal jsonStr As String)
    Private totalHighwayInfo As String = String.Empty
    Private totalHighwayInfoCOunt As Integer = 0
    Public Sub New(ByVal dbStr As String)
        Me.databaseStr = dbStr
    End Sub
    ''' <summary>
    ''' 批量获取全部路段的概要信息
    ''' </summary>
    ''' <remarks></remarks>
    Private hwList As New List(Of ClassHighWayBlockInfo)
    ''' <summary>
    ''' Clears the shared buffer, counter and list. A new run must not start before the previous
    ''' chain ends, or both chains use the same state.
    ''' </summary>
    Public Sub BatchGetHighWayInfo()
        Try
            Me.totalHighwayInfo = ""
            Me.totalHighwayInfoCOunt = 0
            Me.hwList = New List(Of ClassHighWayBlockInfo)
            Dim request As HttpWebRequest = HttpWebRequest.Create(String.Format(BaseUrl & "/chinahighway/newMsg.do?callback=newBlockHandler"))
            With request
                ' The request travels as a one-element array in AsyncState so the callback can
                ' read it back.
                .BeginGetResponse(New AsyncCallback(AddressOf BatchGetHighWayInfo), {request})
            End With

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayInfo")
        End Try
    End Sub
    Private Sub BatchGetHighWayInfo(ByVal ir As IAsyncResult)
        Try
            Dim request As HttpWebRequest = ir.AsyncState(0)
            ' With detection on, the encoding comes from a byte order mark, else UTF-8.
            Using sr = New StreamReader(request.EndGetResponse(ir).GetResponseStream(), True)
                Dim str As String = sr.ReadToEnd()
                ' The reply is JSONP, and the lazy pattern takes each "[{...}]" span. For example,
                ' newBlockHandler([{"block_id":"1"}]) yields [{"block_id":"1"}]. The match stops
                ' at the first "}]".
                Dim pattern As String = "(\[\{.*?\}\])"
                Dim r As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Dim mc As MatchCollection = r.Matches(str)
                For Each m As Match In mc
                    If m.Success Then
                        str = m.Value
                        Dim hwList As List(Of ClassHighWayBlockInfo)
                        Try
                            hwList = JsonConvert.DeserializeObject(Of List(Of ClassHighWayBlockInfo))(str)
                            ' Raised once per matched array, with the IAsyncResult as sender.
                            RaiseEvent recHighWayTotalInfo(ir, hwList, str)
                        Catch ex As Exception
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayInfo1")
                        End Try
                    End If
                Next
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayInfo")
        End Try
    End Sub
    ''' <summary>
    ''' Opens its own connection, which is closed on return. Returns Nothing on any failure.
    ''' </summary>
    Public Function GetLastInfo(ByVal dbStr As String) As List(Of ClassHighWayBlockDetailInfo)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetLastInfo(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_Getlastinfo")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The caller's connection must already be open. Text that does not parse as the detail list
    ''' returns Nothing.
    ''' </summary>
    Public Function GetLastInfo(ByVal sqlConn As SqlConnection) As List(Of ClassHighWayBlockDetailInfo)
        Try
            Dim sqlStr As String = String.Format("select top 1 highwayInfo from highwayinfo order by createdate desc")
            Dim lastInfoStr As String = SqlGetExecuteScalar(sqlConn, sqlStr)
            Return JsonConvert.DeserializeObject(Of List(Of ClassHighWayBlockDetailInfo))(lastInfoStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_Getlastinfo")
            Return Nothing
        End Try
    End Function
    Public Function Insert(ByVal dbStr As String, ByVal jsStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, jsStr)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_insert")
        End Try
        ' Returns -1 on failure, otherwise the affected row count.
        Return -1
    End Function
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal jsStr As String) As Integer
        Try
            Dim sqlStr As String = "INSERT INTO HighWayInfo " & _
                                    "(highwayInfo " & _
                                    " )" & _
                                    "VALUES (" & _
                                    "@highwayInfo" & _
                                    ")"
            ' Logs the full JSON text on every insert.
            My.Application.Log.WriteEntry(String.Format("插入highWayInfo:{0}", jsStr))
            Using sqlCmd As New SqlCommand(sqlStr, sqlConn)
                sqlCmd.Parameters.AddWithValue("@highwayInfo", Trim(jsStr))
                Return sqlCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_insert")
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Appends the new blocks and requests the block at the counter. The counter always points at
    ''' the next block to request, for example 0, then 1 after this call.
    ''' </summary>
    Private Sub ClassHighWayBlockInfoManager_recHighWayTotalInfo(ByVal o As Object, ByVal hwList As System.Collections.Generic.List(Of ClassHighWayBlockInfo), ByVal jsonStr As String) Handles MyClass.recHighWayTotalInfo
        Try
            Me.hwList.AddRange(hwList)
            ' With an empty list no detail request is made, so that run raises no detail event and
            ' inserts nothing.
            If Me.hwList.Count > 0 Then
                Me.totalHighwayInfoCOunt += 1
                BatchGetHighWayDetailInfo(Me.hwList.Item(Me.totalHighwayInfoCOunt - 1).block_id)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassHighWayBlockInfoManager_recHighWayTotalInfo")
        End Try
    End Sub
    ''' <summary>
    ''' Public, but it shares the counter and buffer with the running chain.
    ''' </summary>
    Public Sub BatchGetHighWayDetailInfo(ByVal block_id As String)
        Try
            ' Only the first page of up to five entries per block is requested.
            Dim request As HttpWebRequest = HttpWebRequest.Create(String.Format(BaseUrl & "/chinahighway/idLinker.do?onePageCount=5&currentPage=1&id={0}", block_id))
            With request
                .BeginGetResponse(New AsyncCallback(AddressOf BatchGetHighWayDetailInfo), {request})
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayDetailInfo")
        End Try
    End Sub
    Private Sub BatchGetHighWayDetailInfo(ByVal ir As IAsyncResult)
        Try
            Dim request As HttpWebRequest = ir.AsyncState(0)
            Using sr = New StreamReader(request.EndGetResponse(ir).GetResponseStream(), True)
                Dim str As String = sr.ReadToEnd()
                Dim pattern As String = "(\[\{.*?\}\])"
                Dim r As New Regex(pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Dim mc As MatchCollection = r.Matches(str)
                For Each m As Match In mc
                    If m.Success Then
                        Try
                            str = m.Value
                            ' Only arrays containing both keys are kept.
                            If str.Length > 2 And str.Contains("block_reason") And str.Contains("road_code") Then
                                Me.totalHighwayInfo &= str
                            End If
                        Catch ex As Exception
                            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayDetailInfo1")
                        End Try
                    End If
                Next
                ' Every reply, kept or empty, leads on once. With three blocks, the list event
                ' requests 0 and the counter becomes 1. Replies for 0 and 1 request 1 and 2, and
                ' the counter reaches 3. The reply for 2 finds 3 = Count and finishes.
                If Me.totalHighwayInfoCOunt < Me.hwList.Count Then
                    Me.totalHighwayInfoCOunt += 1
                    BatchGetHighWayDetailInfo(Me.hwList.Item(Me.totalHighwayInfoCOunt - 1).block_id)
                Else
                    ' Joins the concatenated arrays into one. For example, [{a}][{b}] becomes
                    ' [{a},{b}], and no kept array gives []. A "][" inside a string value is
                    ' replaced too.
                    Me.totalHighwayInfo = If(Me.totalHighwayInfo = "", "[]", Me.totalHighwayInfo.Replace("][", ","))
                    Dim hwDetail As List(Of ClassHighWayBlockDetailInfo)
                    hwDetail = JsonConvert.DeserializeObject(Of List(Of ClassHighWayBlockDetailInfo))(Me.totalHighwayInfo)
                    ' The sender is the block summary list, not this object.
                    RaiseEvent recHighWayTotalDetailInfo(Me.hwList, hwDetail, Me.totalHighwayInfo)
                    ' Uses the connection string from the constructor. The result is ignored, and
                    ' failures are only logged.
                    Me.Insert(Me.databaseStr, Me.totalHighwayInfo)
                    ' Resets the counter and buffer only after the event and insert.
                    Me.totalHighwayInfoCOunt = 0
                    Me.totalHighwayInfo = ""
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchGetHighWayDetailInfo")
        End Try
    End Sub
End Class
''' <summary>
''' Detail record deserialized from a detail response. Property names follow the JSON keys.
''' </summary>
Public Class ClassHighWayBlockDetailInfo
    Inherits ClassHighWayBlockInfo
    Private idValue As String
    ''' <summary>
    ''' 路段描述
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property description As String               '路段描述 
    ''' <summary>
    ''' 所属路段
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property section_uuid As String             '所属路段
    ''' <summary>
    ''' 断道原因
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property block_reason As String             '断道原因
    Property road_code As String                '道路名称编号
    Property road_name As String                '道路名称
    '起始桩号
    Property start_stake As String              '起始桩号
    '终止桩号
    Property end_stake As String                '终止桩号
    ''' <summary>
    ''' 中心坐标
    ''' 。约4000个汉字
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property coords As String                   '中心坐标，
    ''' <summary>
    ''' 起点坐标
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property start_coord As String              '起点坐标
    ''' <summary>
    ''' 终点坐标
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property end_coord As String                '终点坐标
    ''' <summary>
    ''' 断道路段数目
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property block_way As Integer               '断道路段数目
    ''' <summary>
    ''' 断道路段类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property block_way_type As Integer          '断道路段类型
    ''' <summary>
    ''' 断道类型
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property block_type As String               '断道类型
    ''' <summary>
    ''' 发布单位
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property unit_name As String                '发布单位
    ''' <summary>
    ''' 发布单位所在省份编码
    ''' </summary>
    ''' <value></value>
    ''' <returns>
    ''' ：
    '''    ‘JL’  : ‘吉林省’,
    '''    ‘QIN’ : ‘青海省’,
    '''    ‘SHX’ : ‘陕西省’,
    '''    ‘JS’  : ‘江苏省’,
    '''    ‘NX’  : ‘宁夏回族自治区’,
    '''    ‘SC’  : ‘四川省’,
    '''    ‘CQ’  : ‘重庆市’,
    '''    ‘HE’  : ‘河北省’,
    '''    ‘GX’  : ‘广西壮族自治区’,
    '''    ‘GZ’  : ‘贵州省’,
    '''    ‘HB’  : ‘湖北省’,
    '''    ‘XJ’  : ‘新疆维吾尔自治区’,
    '''    ‘NMG’ : ‘内蒙古自治区’,
    '''    ‘HLJ’ : ‘黑龙江省’,
    '''    ‘SAX’ : ‘山西省’,
    '''    ‘HUN’ : ‘湖南省’,
    '''    ‘HAN’ : ‘海南省’,
    '''    ‘SDG’ : ‘山东省’,
    '''    ‘JX'  : '江西省',
    '''    ‘GS'  : '甘肃省',
    '''    ‘XZ'  : '西藏自治区',
    '''    ‘FUJ' : ‘福建省’,
    '''    ‘YUN’ : ‘云南省’,
    '''    ‘GD'  : ‘广东省’,
    '''    ‘LNG’ : ‘辽宁省’,
    '''    ‘ZRJ’ : ‘浙江省’,
    '''    ‘ANH’ : ‘安徽省’
    ''' </returns>
    ''' <remarks></remarks>
    Property province_id As String              '发布单位所在省份编码
    ''' <summary>
    ''' 临近地区 用逗号分隔
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property nei_disd_list As String            '临近地区

    ''' <summary>
    ''' 照片url 最大数目不超过5张
    ''' :
    ''' {
    ''' "normal": "源图片",缩略图
    ''' "origin": "原图片"
    ''' }
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property photo_path_list As String          '照片url 最大数目不超过5张
    ''' <summary>
    ''' 断道时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property load_time As String                '断道时间
    ''' <summary>
    ''' 预估恢复时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property estimate_time As String            '预估恢复时间
    ''' <summary>
    ''' 实际恢复时间
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property resume_time As String              '实际恢复时间
    ''' <summary>
    ''' 恢复完成的标示
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property recover_mark As Integer            '恢复完成的标示
    ''' <summary>
    ''' 编号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property id As String                       '编号
        Set(ByVal value As String)
            Me.idValue = value
            ' Copies id into block_id, so details carry the same key as the summary list.
            Me.block_id = Me.idValue
        End Set
        Get
            Return Me.idValue
        End Get
    End Property

End Class
Public Class ClassHighWayBlockInfo
    Private center_coordValue As String
    Private start_timeValue As String

    Property str As String                      '冶点名+文字描述冶路区条件道路+原因 用 于搜索过滤
    ''' <summary>
    ''' 中心坐标
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property center_coord As String             '中心坐标 
        Set(ByVal value As String)
            Me.center_coordValue = value
            ' The value is "lng lat" separated by one space. For example, "116.39 39.91" gives lng
            ' 116.39 and lat 39.91. Any other number of parts leaves lat and lng unchanged.
            If value.Length > 0 Then
                Dim strCoords() As String = value.Split(New Char() {" "c})
                If strCoords.Length = 2 Then
                    Me.lng = strCoords(0)
                    Me.lat = strCoords(1)
                End If
            End If
        End Set
        Get
            Return Me.center_coordValue
        End Get
    End Property

    ''' <summary>
    ''' 开始时间
    ''' 'yyyy-MM-DD hh:mm:ss
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property start_time As String               '开始时间 ’yyyy-MM-DD hh:mm:ss
        Get
            Return Me.start_timeValue
        End Get
        Set(value As String)
            Me.start_timeValue = value
            ' DateTime.Parse uses the current culture. An unparsable or null value throws, which
            ' fails deserialization of the whole list.
            Me.StartTimeDate = DateTime.Parse(value)

        End Set
    End Property
    Property lat As Double
    Property lng As Double
    ''' <summary>
    ''' Stays DateTime.MinValue until start_time is set.
    ''' </summary>
    Property StartTimeDate As DateTime = CDate(Nothing)
    Property block_id As String
End Class
