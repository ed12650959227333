''' <summary>
''' 车辆资料（Vehicle 表一行）。Owner 字段在库中保存为 "车主*保险*车型*颜色*备注"，
''' 读出时由各 Manager 拆开，写回时由 GetExtOwner 拼回。
''' </summary>
Public Class ClassVehicleInfo
    Implements IDisposable

    ''' <summary>
    ''' 车辆序号 VehicleSN
    ''' </summary>
    Property Vsn As Integer
    ''' <summary>
    ''' 终端号 TerminalID
    ''' </summary>
    Property TId As String
    ''' <summary>
    ''' 产品型号 ProductModel
    ''' </summary>
    Property GongSi As String
    Property SimNo As String
    Property VehicleNO As String
    Property VehicleType As String
    ''' <summary>
    ''' 车架号 VehicleModel
    ''' </summary>
    Property CheJiaoHao As String
    ''' <summary>
    ''' After FromStr, Owner holds only the first '*' segment of the stored column, so it is the
    ''' plain owner name; GetExtOwner joins the other segments back onto it before writing.
    ''' </summary>
    Property Owner As String
    ''' <summary>
    ''' Stored as the text "True" or "False" by CStr in GetExtOwner and read back with CBool in
    ''' FromStr.
    ''' </summary>
    Property BaoXian As Boolean
    Property CarModel As String
    Property CarColor As String
    Property MemoInfo As String
    Property OwnerAddress As String
    Property OwnerMobileTelephone As String
    Property OwnerPhone1 As String
    ''' <summary>
    ''' 车主身份证 OwnerPhone2
    ''' </summary>
    Property OwnerId As String
    ''' <summary>
    ''' 发动机号 OwnerPhone3
    ''' </summary>
    Property FaDongJiHao As String
    Property QueryPwd As String
    Property RegisterTime As Date
    Property endSerVerTime As Date
    Property SerVerCharge As Decimal
    Property emptyCostOil As Decimal
    Property halfCostOil As Decimal
    Property fullCostOil As Decimal
    Property VehicleEnableState As Boolean
    Property groupName As String
    Property GroupID As Integer
    Property BelongsTo As Integer
    ''' <summary>
    ''' OprState is neither compared by Equal nor filled by FromStr, so it keeps whatever the caller
    ''' set.
    ''' </summary>
    Property OprState As EnumDatabaseOprState

    ''' <summary>
    ''' 驾驶员（车主）
    ''' </summary>
    Public ReadOnly Property FirstUserName As String
        Get
            Return Owner
        End Get
    End Property

    ''' <summary>
    ''' 驾驶员电话（车主手机）
    ''' </summary>
    Public ReadOnly Property FirstUserPhone As String
        Get
            Return OwnerMobileTelephone
        End Get
    End Property

    ''' <summary>
    ''' 拼出写入库中 Owner 字段的扩展串：车主*保险*车型*颜色*备注
    ''' </summary>
    Public Function GetExtOwner() As String
        ' None of the five values may contain '*', or FromStr would split them at the wrong
        ' places. Nothing segments join as empty text, so Owner "A", BaoXian True, CarModel "M",
        ' CarColor "C" and MemoInfo Nothing give "A*True*M*C*".
        Return String.Join("*", New String() {Owner, CStr(BaoXian), CarModel, CarColor, MemoInfo})
    End Function

    Public Function GetExtOwner(ByVal myOwner As String, ByVal myBaoXian As Boolean, ByVal myCarModel As GBPlatform.EnumGBVehicleType, _
                                ByVal myCarColor As EnumCarColor, ByVal myMemoInfo As String) As String
        ' The enum values are written as their names, not their numbers, so CarModel and CarColor
        ' read back by FromStr hold those names. A value with no defined name gives Nothing, which
        ' joins as an empty segment.
        Return String.Join("*", New String() {myOwner, CStr(myBaoXian), System.Enum.GetName(GetType(GBPlatform.EnumGBVehicleType), myCarModel), _
                                              System.Enum.GetName(GetType(EnumCarColor), myCarColor), myMemoInfo})
    End Function

    ''' <summary>
    ''' 拼出写入库中 OwnerPhone1 字段的扩展串：性别*省域ID*市县域ID*其余各项，以 * 分隔
    ''' </summary>
    Public Function GetExtOwnerPhone1(ByVal sex As EnumSex, ByVal syID As String, ByVal xyID As String, ByVal ext1 As String, _
                                      ByVal ext2 As String, ByVal ext3 As String, ByVal ext4 As String) As String
        ' The sex value is written as its number; a value outside 0 to 255 makes CByte throw.
        Return String.Join("*", New String() {CStr(CByte(sex)), syID, xyID, ext1, ext2, ext3, ext4})
    End Function

    ''' <summary>
    ''' 与 vi 的各项资料都相同时返回 True
    ''' </summary>
    Public Function Equal(ByVal vi As ClassVehicleInfo) As Boolean
        If vi Is Nothing Then Return False
        ' OprState is the only property left out. VB string equality treats Nothing and "" as
        ' equal, so an unset string matches an empty one.
        Return Vsn = vi.Vsn AndAlso TId = vi.TId AndAlso GongSi = vi.GongSi AndAlso SimNo = vi.SimNo _
            AndAlso VehicleNO = vi.VehicleNO AndAlso VehicleType = vi.VehicleType AndAlso CheJiaoHao = vi.CheJiaoHao _
            AndAlso Owner = vi.Owner AndAlso BaoXian = vi.BaoXian AndAlso CarModel = vi.CarModel AndAlso CarColor = vi.CarColor _
            AndAlso MemoInfo = vi.MemoInfo AndAlso OwnerAddress = vi.OwnerAddress AndAlso OwnerMobileTelephone = vi.OwnerMobileTelephone _
            AndAlso OwnerPhone1 = vi.OwnerPhone1 AndAlso OwnerId = vi.OwnerId AndAlso FaDongJiHao = vi.FaDongJiHao _
            AndAlso QueryPwd = vi.QueryPwd AndAlso RegisterTime = vi.RegisterTime AndAlso endSerVerTime = vi.endSerVerTime _
            AndAlso SerVerCharge = vi.SerVerCharge AndAlso emptyCostOil = vi.emptyCostOil AndAlso halfCostOil = vi.halfCostOil _
            AndAlso fullCostOil = vi.fullCostOil AndAlso VehicleEnableState = vi.VehicleEnableState _
            AndAlso groupName = vi.groupName AndAlso GroupID = vi.GroupID AndAlso BelongsTo = vi.BelongsTo
    End Function

    ''' <summary>
    ''' 需要的字段数：Vsn 至 VehicleEnableState
    ''' </summary>
    Const MinLenth = 21

    ''' <summary>
    ''' 从 startIndex 起按 Vehicle 表的列序读取：Vsn,TId,GongSi,SimNo,VehicleNO,VehicleType,CheJiaoHao,Owner(扩展串),
    ''' OwnerAddress,OwnerMobileTelephone,OwnerPhone1,OwnerId,FaDongJiHao,QueryPwd,RegisterTime,endSerVerTime,
    ''' SerVerCharge,emptyCostOil,halfCostOil,fullCostOil,VehicleEnableState；其后可跟 groupName,GroupID,BelongsTo。
    ''' </summary>
    Public Function FromStr(ByVal myrecstr() As String, ByVal startIndex As Integer) As Boolean
        Try
            ' The record needs 21 fields from startIndex. For example, a 25-element array read
            ' from index 4 passes, and from index 5 it returns False before anything is changed.
            If myrecstr.Length - startIndex < MinLenth Then Return False
            Dim i = startIndex
            With Me
                ' Each field is converted implicitly from text. A field that does not convert
                ' throws, and the catch returns False with the fields read before it already
                ' overwritten.
                .Vsn = myrecstr(i) : i += 1
                .TId = Trim(myrecstr(i)) : i += 1
                .GongSi = myrecstr(i) : i += 1
                .SimNo = myrecstr(i) : i += 1
                .VehicleNO = myrecstr(i) : i += 1
                .VehicleType = myrecstr(i) : i += 1
                .CheJiaoHao = myrecstr(i) : i += 1
                ' The segment count picks what is set: one segment sets only Owner, two also set
                ' BaoXian, four or more set CarModel and CarColor together, and five set MemoInfo.
                ' Segments that are missing leave those properties unchanged.
                Dim ext() As String = myrecstr(i).Split("*"c) : i += 1
                .Owner = ext(0)
                If ext.Length > 1 Then .BaoXian = CBool(ext(1))
                If ext.Length > 3 Then
                    .CarModel = ext(2)
                    .CarColor = ext(3)
                End If
                If ext.Length > 4 Then .MemoInfo = ext(4)
                .OwnerAddress = myrecstr(i) : i += 1
                .OwnerMobileTelephone = myrecstr(i) : i += 1
                .OwnerPhone1 = myrecstr(i) : i += 1
                .OwnerId = myrecstr(i) : i += 1
                .FaDongJiHao = myrecstr(i) : i += 1
                .QueryPwd = myrecstr(i) : i += 1
                ' Both dates are parsed from text under the current culture, so they must be
                ' written under the same one.
                .RegisterTime = myrecstr(i) : i += 1
                .endSerVerTime = myrecstr(i) : i += 1
                .SerVerCharge = myrecstr(i) : i += 1
                .emptyCostOil = myrecstr(i) : i += 1
                .halfCostOil = myrecstr(i) : i += 1
                .fullCostOil = myrecstr(i) : i += 1
                .VehicleEnableState = myrecstr(i) : i += 1
                ' The group fields are read only when at least three values remain after the 21
                ' required fields; otherwise they keep their earlier values.
                If myrecstr.Length - i >= 3 Then
                    .groupName = myrecstr(i) : i += 1
                    .GroupID = myrecstr(i) : i += 1
                    .BelongsTo = myrecstr(i) : i += 1
                End If
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVehicleInfo.FromStr")
        End Try
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The class holds no resources, so Dispose only suppresses finalization.
        GC.SuppressFinalize(Me)
    End Sub
End Class
