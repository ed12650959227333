''' <summary>
''' 司机信息(和数据库表相同)
''' </summary>
Public Class ClassDriver
    ''' <summary>
    ''' Backing fields for three hand-written properties. The constructor sets all three, so the
    ''' default DateTime given to endDateValue here does not survive construction.
    ''' </summary>
    Private terminalidValue As String
    Private zhengShuOrgValue As String
    Private endDateValue As DateTime = New DateTime()
    ''' <summary>
    ''' txt行格式: "名字,地址,手机,电话,卡号,从业资格证号,驾驶员卡号,其它,发证机构名称,证书到期时间,车牌号",不包含sn号  2011-6-24修改, 不包含终端号
    ''' </summary>
    Public Function FromTxtLine(vs As String) As Boolean
        ' The line is split on every comma, so a value that contains a comma shifts all later
        ' fields. Fewer than 11 parts returns False with nothing changed, and parts past the
        ' eleventh are ignored. The field order here differs from ToString, so ToString output
        ' cannot be read back by this method.
        Dim vss() As String = vs.Split(","c)
        If (vss.Length < 11) Then
            Return False
        End If
        Try
            With Me
                Dim idx As Integer = 0
                .DriverName = vss(idx) : idx += 1
                .DriverAddress = vss(idx) : idx += 1
                .DriverMobileTelephone = vss(idx) : idx += 1
                .DriverPhone = vss(idx) : idx += 1
                .DriverICCard = vss(idx) : idx += 1
                .DriverZhengShu = vss(idx) : idx += 1
                .DriverCardId = vss(idx) : idx += 1

                .Other = vss(idx) : idx += 1
                .zhengShuOrg = vss(idx) : idx += 1
                ' The text is converted implicitly to DateTime. If it cannot be converted, the
                ' exception is caught and False is returned, but name through zhengShuOrg have
                ' already been overwritten.
                .endDate = vss(idx) : idx += 1
                .VehicleNo = vss(idx) : idx += 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDriver_FromTxtLine")
            Return False
        End Try
    End Function

    Public Property terminalid As String
        Get
            Return terminalidValue
        End Get
        Set(value As String)
            terminalidValue = value
        End Set
    End Property

    Public Property zhengShuOrg As String
        Get
            Return zhengShuOrgValue
        End Get
        Set(value As String)
            zhengShuOrgValue = value
        End Set
    End Property

    Public Property endDate As DateTime
        Get
            Return endDateValue
        End Get
        Set(value As DateTime)
            endDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Numeric keys start at -1 and the card and phone numbers start at "0". endDate starts at the
    ''' local time of construction. DriverPhoto is not set, so it stays Nothing.
    ''' </summary>
    Sub New()
        CenterSN = -1
        DriverID = -1
        DriverAddress = ""
        DriverICCard = "0"
        DriverMobileTelephone = "0"
        DriverName = ""
        DriverPhone = "0"
        DriverZhengShu = "0"
        Other = ""
        VehicleSN = -1
        VehicleNo = String.Empty
        DriverCardId = String.Empty
        endDate = Now()
        zhengShuOrg = ""
        terminalid = ""
    End Sub
    ''' <summary>
    ''' 部标中心发送给车机的CenterSN
    ''' </summary>
    Public Property CenterSN As Integer
    ''' <summary>
    ''' 数据库中分配的唯一主键
    ''' </summary>
    Public Property DriverID As Integer
    ''' <summary>
    ''' 司机姓名
    ''' </summary>
    Public Property DriverName As String
    ''' <summary>
    ''' 住址
    ''' </summary>
    Public Property DriverAddress As String
    ''' <summary>
    ''' 电话,手机
    ''' </summary>
    Public Property DriverMobileTelephone As String
    ''' <summary>
    ''' 电话,住宅
    ''' </summary>
    Public Property DriverPhone As String
    ''' <summary>
    ''' IC卡号
    ''' </summary>
    Public Property DriverICCard As String
    ''' <summary>
    ''' 信息图片
    ''' </summary>
    Public Property DriverPhoto As Byte()
    ''' <summary>
    ''' 资格证号
    ''' </summary>
    Public Property DriverZhengShu As String
    ''' <summary>
    ''' 其它
    ''' </summary>
    Public Property Other As String
    ''' <summary>
    ''' 驾驶证卡号
    ''' </summary>
    Public Property DriverCardId As String
    ''' <summary>
    ''' 车辆的唯一主键
    ''' </summary>
    Public Property VehicleSN As Integer
    ''' <summary>
    ''' 车牌号码
    ''' </summary>
    Public Property VehicleNo As String
    ''' <summary>
    ''' 与 FromString 函数对应
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            ' Writes 14 comma-joined fields in the order FromString reads them. Some text fields
            ' are trimmed, but VehicleNo, DriverCardId and zhengShuOrg are not. DriverPhoto and
            ' terminalid are not written. endDate is written through ConvertDateToUtcMs and read
            ' back through GetDateFromUtcMs.
            Return .CenterSN & "," & Trim(.DriverAddress) & "," & Trim(.DriverICCard) & "," & .DriverID & "," & Trim(.DriverMobileTelephone) & "," & Trim(.DriverName) & "," & Trim(.DriverPhone) & "," & Trim(.DriverZhengShu) & "," & Trim(.Other) & "," & .VehicleSN & "," & .VehicleNo & "," & .DriverCardId & "," & ConvertDateToUtcMs(.endDate) & "," & .zhengShuOrg
        End With
    End Function
    ''' <summary>
    ''' 从字符串中获取驾驶员, 客户端发送给服务器的格式（保留以兼容就版软件）
    ''' </summary>
    ''' <returns>是否成功</returns>
    Public Function FromString(recStr() As String, startIndex As Integer) As Boolean
        If startIndex >= recStr.Length Then Return False
        ' The upper bound recStr.Length - startIndex - 1 sizes the array to hold exactly the tail.
        ' For example, with 16 elements and startIndex 2, nstrs gets 14 elements, copied from
        ' recStr(2) through recStr(15).
        Dim nstrs(recStr.Length - startIndex - 1) As String
        Array.Copy(recStr, startIndex, nstrs, 0, nstrs.Length)
        Return FromString(nstrs)
    End Function
    Public Function FromString(recStr() As String) As Boolean
        Try
            ' Twelve fields are always read below. Any shorter array returns False before any
            ' field is set.
            If (recStr.Length < 12) Then Return False
            Dim idx As Integer = 0
            With Me
                ' CenterSN, DriverID and VehicleSN take strings through implicit Integer
                ' conversion. A non-numeric value throws, and the Catch returns False. Fields
                ' assigned before the bad one keep their new values. For example, a bad DriverID
                ' leaves CenterSN, DriverAddress and DriverICCard already updated.
                .CenterSN = recStr(idx) : idx += 1
                .DriverAddress = recStr(idx) : idx += 1
                .DriverICCard = recStr(idx) : idx += 1
                .DriverID = recStr(idx) : idx += 1
                .DriverMobileTelephone = recStr(idx) : idx += 1
                .DriverName = recStr(idx) : idx += 1
                .DriverPhone = recStr(idx) : idx += 1
                .DriverZhengShu = recStr(idx) : idx += 1
                .Other = recStr(idx) : idx += 1
                .VehicleSN = recStr(idx) : idx += 1
                .VehicleNo = recStr(idx) : idx += 1
                .DriverCardId = recStr(idx) : idx += 1
                ' Input in the older 12-field form leaves endDate and zhengShuOrg as they were. A
                ' 14-field string from ToString fills both.
                If (recStr.Length > idx) Then
                    .endDate = GetDateFromUtcMs(recStr(idx)) : idx += 1
                    .zhengShuOrg = recStr(idx)
                End If
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassDriver_FromString")
            Return False
        End Try
    End Function
End Class
