''' <summary>
''' Holds one account's details and permission flags, and converts them to and from two compact
''' forms. The first is a 64-bit mask in which each of 42 Boolean flags owns one bit. The second is
''' a comma-separated line of 35 fields. RightExt has no storage of its own: reading it packs the
''' flags through ConvertRightsToUint64, and writing it overwrites all 42 flags through
''' GetRightsFromUint64. ToString writes 20 flags one by one and then RightExt, so FromStr reads
''' them in that order and the mask decides the final values. Dispose resets the properties once,
''' and disposedValue makes repeat calls skip the reset.
''' </summary>
Public Class ClassUserInfo
    Implements IDisposable

    ' 检测冗余的调用
    Private disposedValue As Boolean
    ''' <summary>
    ''' Every permission flag keeps its default False whatever the argument is; only the three
    ''' dates, set to the current local time, and tag are initialised, so UserName and the other
    ''' strings stay Nothing.
    ''' </summary>
    Public Sub New(noRights As Boolean)
        With Me
            .CreateDate = Now
            .EndDate = Now
            .UpdateDate = Now
            .tag = ""
        End With
    End Sub
    ''' <summary>
    ''' Grants seven report and photo permissions and leaves the rest False; these are the flags
    ''' GetRightsFromUint64 reads from bits 18 to 24, so the mask 2^25 - 2^18 = 33292288 covers
    ''' exactly this set.
    ''' </summary>
    Public Sub New()
        With Me
            .ExtendReport = True
            .MultiReport = True
            .NormalReport = True
            .OilReport = True
            .TerminalDistanceReport = True
            .AutoTakePhoto = True
            .ManualTakePhoto = True
            .CreateDate = Now
            .EndDate = Now
            .UpdateDate = Now
            .tag = ""
        End With
    End Sub
    ''' <summary>
    ''' Written as the 35th and last field by ToString and read by FromStr only when the array still
    ''' has an element after WeiXin; otherwise it keeps its previous value, and Dispose does not
    ''' reset it.
    ''' </summary>
    Public Property OrgCode As Integer
    ''' <summary>
    ''' Computed on every access: the getter rebuilds the mask from the 42 flag properties, and the
    ''' setter overwrites all 42 of them, so assigning RightExt discards any flag set earlier and
    ''' bits 42 to 63 are dropped. For example, assigning 5 (binary 101) passes 1 for AddUser and
    ''' DeleteUser and 0 for the other 40 flags to ConvertByteToBoolean.
    ''' </summary>
    Public Property RightExt As UInt64
        Get
            Return ConvertRightsToUint64()
        End Get
        Set(value As UInt64)
            GetRightsFromUint64(value)
        End Set
    End Property
    Public Property WeiXin As String
    Public Property LocalLevel As Integer
    Public Property EndDate As Date
    Public Property UpdateDate As Date
    Public Property CreateDate As Date
    Public Property EnableState As Boolean
    Public Property Address As String
    Public Property Phone As String
    Public Property ContactUser As String
    Public Property QiYun As Boolean

    ''' <summary>
    ''' These flags, and those from DisableCarUse down to NormalReport and QiYun, have no field of
    ''' their own in ToString; they travel only inside RightExt, at bits 20 to 41.
    ''' </summary>
    Public Property imeiSendMsgQuery As Boolean
    Public Property transmitStoreManage As Boolean
    Public Property driverManage As Boolean
    Public Property codeTableManage As Boolean
    Public Property weatherManage As Boolean
    Public Property sendWeatherSms As Boolean
    Public Property tradeReviewRight As Boolean
    Public Property regReviewRight As Boolean
    Public Property taxiFeeSet As Boolean
    Public Property dailyReport As Boolean
    Public Property DisableCarUse As Boolean
    Public Property ptLineRegionSet As Boolean
    Public Property SealAlert As Boolean '封存报警权限
    Public Property ContractReportManage As Boolean
    Public Property FiveDataManage As Boolean
    Public Property VehicleInfoManage As Boolean
    Public Property TerminalDistanceReport As Boolean
    Public Property ExtendReport As Boolean
    Public Property MultiReport As Boolean
    Public Property OilReport As Boolean
    Public Property NormalReport As Boolean
    Public Property AutoTakePhoto As Boolean
    Public Property ManualTakePhoto As Boolean
    Public Property BatchAlert As Boolean
    Public Property BatchGpsLiXian As Boolean
    Public Property SetDistanceTip As Boolean
    Public Property SetOilOM As Boolean
    Public Property ModifyVehicle As Boolean
    Public Property ModifyEndServerDate As Boolean
    Public Property ModifyEndVehicleServerDate As Boolean
    Public Property ModifyIP As Boolean
    Public Property ModifyId As Boolean
    Public Property AllowListen As Boolean
    Public Property AllowCut As Boolean
    Public Property SetInterval As Boolean
    Public Property DelVehicle As Boolean
    Public Property ArrVehicle As Boolean
    Public Property AddVehicle As Boolean
    Public Property DeleteUser As Boolean
    Public Property ModifyUser As Boolean
    Public Property AddUser As Boolean
    Public Property BelongsTo As Integer
    Public Property UserPwd As String
    Public Property UserName As String
    Public Property CenterSN As Integer
    ''' <summary>
    ''' Not written by ToString, not read by FromStr and not reset by Dispose; both constructors set
    ''' it to an empty string.
    ''' </summary>
    Public Property tag As String

    ''' <summary>
    ''' Walks i from 0 to 41 and hands each flag the bit of rights at position i, so the order of
    ''' the assignments below is the bit layout, and inserting a flag in the middle shifts every
    ''' later one. Bits 42 to 63 are not read, and the function returns True on every path.
    ''' </summary>
    Public Function GetRightsFromUint64(ByVal rights As UInt64) As Boolean
        Dim mybyte As Byte
        Dim i As Integer = 0
        ' Shifting right by i and masking with 1 isolates one bit, so CByte always receives 0 or
        ' 1. Example: rights = 6 (binary 110) gives 0 here for AddUser, then 1 for ModifyUser at i
        ' = 1 and 1 for DeleteUser at i = 2.
        mybyte = CByte(((rights >> i) And 1))
        AddUser = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ModifyUser = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        DeleteUser = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        AddVehicle = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ArrVehicle = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        DelVehicle = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        SetInterval = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        AllowCut = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        AllowListen = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ModifyId = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ModifyIP = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ModifyEndVehicleServerDate = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ModifyEndServerDate = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ModifyVehicle = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        SetOilOM = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        SetDistanceTip = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        BatchGpsLiXian = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        BatchAlert = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ManualTakePhoto = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        AutoTakePhoto = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        NormalReport = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        OilReport = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        MultiReport = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ExtendReport = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        TerminalDistanceReport = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        VehicleInfoManage = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        FiveDataManage = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ContractReportManage = ConvertByteToBoolean(mybyte)

        ' The layout continues with ptLineRegionSet at bit 28, SealAlert at 29, DisableCarUse at
        ' 30, dailyReport at 31 and QiYun at 32; bit 32 and above need the 64-bit parameter.
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ptLineRegionSet = ConvertByteToBoolean(mybyte)

        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        SealAlert = ConvertByteToBoolean(mybyte)

        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        DisableCarUse = ConvertByteToBoolean(mybyte)

        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        dailyReport = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        QiYun = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        imeiSendMsgQuery = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        transmitStoreManage = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        driverManage = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        codeTableManage = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        weatherManage = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        sendWeatherSms = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        taxiFeeSet = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        regReviewRight = ConvertByteToBoolean(mybyte)
        i = i + 1
        mybyte = CByte(((rights >> i) And 1))
        ' tradeReviewRight is the last flag, at bit 41.
        tradeReviewRight = ConvertByteToBoolean(mybyte)
        Return True
    End Function

    ''' <summary>
    ''' Sums a power of two for each flag, with ConvertBooleanToByte supplying the multiplier. The
    ''' result mirrors GetRightsFromUint64 only while each EnumUserRightsList member used here has
    ''' the value of the bit that method reads for the same flag: 0 for AddUser's member, 41 for
    ''' tradeReviewRight's. If two members shared a value, their additions would carry into the next
    ''' bit instead of merging.
    ''' </summary>
    Public Function ConvertRightsToUint64() As UInt64
        Dim rightValue As UInt64 = 0
        ' The ^ operator works in Double, so each term is a Double that becomes a UInt64 again on
        ' assignment; Double holds integers exactly up to 2^53, so positions 0 to 41 convert
        ' without rounding.
        rightValue = rightValue + ConvertBooleanToByte(AddUser) * 2 ^ (GetRightIndex(EnumUserRightsList.创建子帐户))
        rightValue = rightValue + ConvertBooleanToByte(ModifyUser) * 2 ^ (GetRightIndex(EnumUserRightsList.修改子帐户))
        rightValue = rightValue + ConvertBooleanToByte(DeleteUser) * 2 ^ (GetRightIndex(EnumUserRightsList.删除子帐户))
        rightValue = rightValue + ConvertBooleanToByte(AddVehicle) * 2 ^ (GetRightIndex(EnumUserRightsList.添加设备))
        rightValue = rightValue + ConvertBooleanToByte(ArrVehicle) * 2 ^ (GetRightIndex(EnumUserRightsList.分配设备))
        rightValue = rightValue + ConvertBooleanToByte(DelVehicle) * 2 ^ (GetRightIndex(EnumUserRightsList.删除设备))
        rightValue = rightValue + ConvertBooleanToByte(SetInterval) * 2 ^ (GetRightIndex(EnumUserRightsList.短间隔定位))
        rightValue = rightValue + ConvertBooleanToByte(AllowCut) * 2 ^ (GetRightIndex(EnumUserRightsList.断油断电))
        rightValue = rightValue + ConvertBooleanToByte(AllowListen) * 2 ^ (GetRightIndex(EnumUserRightsList.监听))
        rightValue = rightValue + ConvertBooleanToByte(ModifyId) * 2 ^ (GetRightIndex(EnumUserRightsList.修改ID))
        rightValue = rightValue + ConvertBooleanToByte(ModifyIP) * 2 ^ (GetRightIndex(EnumUserRightsList.修改IP))
        rightValue = rightValue + ConvertBooleanToByte(ModifyEndVehicleServerDate) * 2 ^ (GetRightIndex(EnumUserRightsList.修改设备到期时间))
        rightValue = rightValue + ConvertBooleanToByte(ModifyEndServerDate) * 2 ^ (GetRightIndex(EnumUserRightsList.修改帐号到期时间))
        rightValue = rightValue + ConvertBooleanToByte(ModifyVehicle) * 2 ^ (GetRightIndex(EnumUserRightsList.修改设备))
        rightValue = rightValue + ConvertBooleanToByte(SetOilOM) * 2 ^ (GetRightIndex(EnumUserRightsList.设置采样值))
        rightValue = rightValue + ConvertBooleanToByte(SetDistanceTip) * 2 ^ (GetRightIndex(EnumUserRightsList.设置里程提醒))
        rightValue = rightValue + ConvertBooleanToByte(BatchGpsLiXian) * 2 ^ (GetRightIndex(EnumUserRightsList.处理GPS离线))
        rightValue = rightValue + ConvertBooleanToByte(BatchAlert) * 2 ^ (GetRightIndex(EnumUserRightsList.处理报警信息))
        rightValue = rightValue + ConvertBooleanToByte(ManualTakePhoto) * 2 ^ (GetRightIndex(EnumUserRightsList.手动拍照))
        rightValue = rightValue + ConvertBooleanToByte(AutoTakePhoto) * 2 ^ (GetRightIndex(EnumUserRightsList.自动拍照))
        rightValue = rightValue + ConvertBooleanToByte(NormalReport) * 2 ^ (GetRightIndex(EnumUserRightsList.通用统计))
        rightValue = rightValue + ConvertBooleanToByte(OilReport) * 2 ^ (GetRightIndex(EnumUserRightsList.精确统计))
        rightValue = rightValue + ConvertBooleanToByte(MultiReport) * 2 ^ (GetRightIndex(EnumUserRightsList.综合统计))
        rightValue = rightValue + ConvertBooleanToByte(ExtendReport) * 2 ^ (GetRightIndex(EnumUserRightsList.扩展统计))
        rightValue = rightValue + ConvertBooleanToByte(TerminalDistanceReport) * 2 ^ (GetRightIndex(EnumUserRightsList.设备里程统计))
        rightValue = rightValue + ConvertBooleanToByte(VehicleInfoManage) * 2 ^ (GetRightIndex(EnumUserRightsList.车辆资料管理))
        rightValue = rightValue + ConvertBooleanToByte(FiveDataManage) * 2 ^ (GetRightIndex(EnumUserRightsList.五联单管理))
        rightValue = rightValue + ConvertBooleanToByte(ContractReportManage) * 2 ^ (GetRightIndex(EnumUserRightsList.合同报表管理))
        rightValue = rightValue + ConvertBooleanToByte(ptLineRegionSet) * 2 ^ (GetRightIndex(EnumUserRightsList.点线面管理权限))
        rightValue = rightValue + ConvertBooleanToByte(SealAlert) * 2 ^ (GetRightIndex(EnumUserRightsList.封存权限))
        rightValue = rightValue + ConvertBooleanToByte(DisableCarUse) * 2 ^ (GetRightIndex(EnumUserRightsList.黑车管理权限))
        rightValue = rightValue + ConvertBooleanToByte(dailyReport) * 2 ^ (GetRightIndex(EnumUserRightsList.日报权限))
        rightValue = rightValue + ConvertBooleanToByte(QiYun) * 2 ^ (GetRightIndex(EnumUserRightsList.启运权限))
        rightValue = rightValue + ConvertBooleanToByte(imeiSendMsgQuery) * 2 ^ (GetRightIndex(EnumUserRightsList.IMEI信息查询权限))
        rightValue = rightValue + ConvertBooleanToByte(transmitStoreManage) * 2 ^ (GetRightIndex(EnumUserRightsList.中转库管理权限))
        rightValue = rightValue + ConvertBooleanToByte(driverManage) * 2 ^ (GetRightIndex(EnumUserRightsList.司机管理权限))
        rightValue = rightValue + ConvertBooleanToByte(codeTableManage) * 2 ^ (GetRightIndex(EnumUserRightsList.码表管理权限))
        rightValue = rightValue + ConvertBooleanToByte(weatherManage) * 2 ^ (GetRightIndex(EnumUserRightsList.天气管理权限))
        rightValue = rightValue + ConvertBooleanToByte(sendWeatherSms) * 2 ^ (GetRightIndex(EnumUserRightsList.天气预警短信发送权限))
        rightValue = rightValue + ConvertBooleanToByte(taxiFeeSet) * 2 ^ (GetRightIndex(EnumUserRightsList.出租车调价权限))
        rightValue = rightValue + ConvertBooleanToByte(regReviewRight) * 2 ^ (GetRightIndex(EnumUserRightsList.注册审核权限))
        rightValue = rightValue + ConvertBooleanToByte(tradeReviewRight) * 2 ^ (GetRightIndex(EnumUserRightsList.交易审核权限))
        Return rightValue
    End Function
    ''' <summary>
    ''' Turns r into its number, formats that number as text and parses the text back into the enum,
    ''' so for any value that fits in UInt32 the net result is the numeric value of r. Enum.Parse
    ''' accepts a numeric string even when no member has that value.
    ''' </summary>
    Public Function GetRightIndex(ByVal r As EnumUserRightsList) As UInt64
        Return CULng(System.Enum.Parse(GetType(EnumUserRightsList), CStr(CUInt(r))))
    End Function

    ''' <summary>
    ''' Writes 35 comma-separated fields. FromStr reads them positionally, so adding, removing or
    ''' reordering a field here requires the same change there. Values are not quoted; a comma
    ''' inside UserName, UserPwd, ContactUser, Phone, Address or WeiXin is written as the full-width
    ''' "，", so it cannot move a later field, and it reads back as "，".
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Stays empty if building the line throws, so callers receive an empty string rather than
        ' an exception.
        Dim sendStr As String = String.Empty
        Try
            With Me
                ' Booleans concatenate as "True" or "False", which CBool in FromStr reads back.
                ' Dates take the current culture's format, and CDate reads them under the culture
                ' in effect there. RightExt already carries the same 20 flags written one by one
                ' before it, in bits 0 to 19.
                sendStr = Replace(.UserName, ",", "，") & "," & Replace(.UserPwd, ",", "，") & "," & .CenterSN & "," & .BelongsTo & "," & .AddUser & _
                "," & .ModifyUser & "," & .DeleteUser & "," & .AddVehicle & _
                "," & .ArrVehicle & "," & .DelVehicle & "," & .SetInterval & _
                "," & .AllowCut & "," & .AllowListen & "," & .ModifyId & "," & .ModifyIP & _
                "," & .ModifyEndVehicleServerDate & "," & _
                .ModifyEndServerDate & "," & .ModifyVehicle & _
                "," & .SetOilOM & "," & Replace(.ContactUser, ",", "，") & "," & _
                Replace(.Phone, ",", "，") & "," & Replace(.Address, ",", "，") & "," & .EnableState & "," & .CreateDate & "," & _
                .UpdateDate & "," & .EndDate & "," & _
                .LocalLevel & "," & .SetDistanceTip & "," & .BatchGpsLiXian & "," & _
                .BatchAlert & _
                "," & .ManualTakePhoto & "," & .AutoTakePhoto & "," & .RightExt & "," & Replace(.WeiXin, ",", "，") & "," & .OrgCode
            End With
        Catch ex As Exception
            ' Logs the failure under the name GetUserInfoSendStr and falls through to return the
            ' empty string.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserInfoSendStr")
        End Try
        Return sendStr
    End Function

    ''' <summary>
    ''' Fills this instance from mystr in ToString's order, starting at index i. Because i is ByVal,
    ''' the caller's index is not advanced. Returns True on success and False after logging an
    ''' exception; properties assigned before the failing element keep their new values.
    ''' </summary>
    Public Function FromStr(ByVal mystr() As String, ByVal i As Integer) As Boolean
        Try
            With Me
                .UserName = mystr(i)
                i = i + 1
                .UserPwd = mystr(i)
                i = i + 1
                ' CInt, CBool and CDate throw on text they cannot convert, such as "abc" here; the
                ' Catch then logs the error and the function returns False.
                .CenterSN = CInt(mystr(i))
                i = i + 1
                .BelongsTo = CInt(mystr(i))
                i = i + 1
                .AddUser = CBool(mystr(i))
                i = i + 1
                .ModifyUser = CBool(mystr(i))
                i = i + 1
                .DeleteUser = CBool(mystr(i))
                i = i + 1
                .AddVehicle = CBool(mystr(i))
                i = i + 1
                .ArrVehicle = CBool(mystr(i))
                i = i + 1
                .DelVehicle = CBool(mystr(i))
                i = i + 1
                .SetInterval = CBool(mystr(i))
                i = i + 1
                .AllowCut = CBool(mystr(i))
                i = i + 1
                .AllowListen = CBool(mystr(i))
                i = i + 1
                .ModifyId = CBool(mystr(i))
                i = i + 1
                .ModifyIP = CBool(mystr(i))
                i = i + 1
                .ModifyEndVehicleServerDate = CBool(mystr(i))
                i = i + 1
                .ModifyEndServerDate = CBool(mystr(i))
                i = i + 1
                .ModifyVehicle = CBool(mystr(i))
                i = i + 1
                .SetOilOM = CBool(mystr(i))
                i = i + 1
                ' Text fields are taken as they are, so a full-width comma written by ToString
                ' stays full-width.
                .ContactUser = mystr(i)
                i = i + 1
                .Phone = mystr(i)
                i = i + 1
                .Address = mystr(i)
                i = i + 1
                .EnableState = CBool(mystr(i))
                i = i + 1
                .CreateDate = CDate(mystr(i))
                i = i + 1
                .UpdateDate = CDate(mystr(i))
                i = i + 1
                .EndDate = CDate(mystr(i))
                i = i + 1
                .LocalLevel = CInt(mystr(i))
                i = i + 1
                .SetDistanceTip = CBool(mystr(i))
                i = i + 1
                .BatchGpsLiXian = CBool(mystr(i))
                i = i + 1
                .BatchAlert = CBool(mystr(i))
                i = i + 1
                .ManualTakePhoto = CBool(mystr(i))
                i = i + 1
                .AutoTakePhoto = CBool(mystr(i))
                ' The tail is optional, so shorter lines still load. After AutoTakePhoto, i is the
                ' start index plus 31, and this block needs more elements after it. Starting at 0
                ' with 35 elements, RightExt comes from index 32 and WeiXin from 33; with only 32
                ' elements both are skipped and the flags read above stand.
                If mystr.Length > i + 1 Then
                    i = i + 1
                    ' Assigning RightExt rewrites all 42 flags: the mask overrides the 20
                    ' individual flags read above and also sets the other 22, which have no field
                    ' of their own in the line.
                    .RightExt = CULng(mystr(i))
                    i = i + 1
                    .WeiXin = mystr(i)
                End If
                ' If the previous block was skipped, i is still the start plus 31 and this test
                ' fails too, so OrgCode is read only after RightExt and WeiXin; in the 35-element
                ' example it comes from index 34.
                If mystr.Length > i + 1 Then
                    i = i + 1
                    .OrgCode = CInt(mystr(i))
                End If
            End With
            Return True
        Catch ex As Exception
            ' Logged under the name GetUserInfoFromStr; an index past the end of mystr also lands
            ' here.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserInfoFromStr")
        End Try
        Return False
    End Function

#Region " IDisposable Support "
    ' Visual Basic 添加此代码是为了正确实现可处置模式。

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The reset runs only on the first call; later calls skip it because disposedValue is
        ' already True.
        If Not Me.disposedValue Then
            If disposing Then
                With Me
                    ' Nothing stands for each type's default: strings become Nothing, Booleans
                    ' False, Integers 0 and dates the minimum Date value.
                    .Address = Nothing
                    .AddUser = Nothing
                    .AddVehicle = Nothing
                    .AllowCut = Nothing
                    .AllowListen = Nothing
                    .ArrVehicle = Nothing
                    .BatchAlert = Nothing
                    .BatchGpsLiXian = False
                    .BelongsTo = Nothing
                    .CenterSN = Nothing
                    .ContactUser = Nothing
                    .CreateDate = Nothing
                    .DeleteUser = Nothing
                    .DelVehicle = Nothing
                    .EnableState = Nothing
                    .EndDate = Nothing
                    .LocalLevel = Nothing
                    .ModifyEndServerDate = Nothing
                    .ModifyEndVehicleServerDate = Nothing
                    .ModifyId = Nothing
                    .ModifyIP = Nothing
                    .ModifyUser = Nothing
                    .ModifyVehicle = Nothing
                    .Phone = Nothing
                    .ManualTakePhoto = Nothing
                    .AutoTakePhoto = Nothing
                    .SetDistanceTip = Nothing
                    .SetInterval = Nothing
                    .SetOilOM = Nothing
                    .UpdateDate = Nothing
                    .UserName = Nothing
                    .UserPwd = Nothing
                    ' Assigning Nothing passes 0 to GetRightsFromUint64, which clears every flag,
                    ' including the 22 not listed above; OrgCode and tag are not reset here.
                    .RightExt = Nothing
                    .WeiXin = Nothing
                End With
            End If
        End If
        ' Set even when disposing is False, so the instance counts as disposed after either path.
        Me.disposedValue = True
    End Sub

    ' Visual Basic 添加此代码是为了正确实现可处置模式。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' 不要更改此代码。请将清理代码放入上面的 Dispose(ByVal disposing As Boolean) 中。
        Dispose(True)
        ' Tells the garbage collector not to call a finalizer for this object once Dispose has
        ' run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
