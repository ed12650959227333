' Holds one shipment header record (sender, receiver, carrier, driver, dates and states) with its
' list of detail lines, and converts it to and from a flat comma-joined text line. ToString writes
' 71 values in a fixed order and FromStr reads them back in the same order from an already split
' array, so the two must always change together. A line may stop after its first 44 values and
' still load, leaving the rest at constructor defaults. The UNLOAD_DESC setter keeps
' RECEIVING_TYPE in step, which is why that type is never written to the line. The query methods
' summarise the detail list and map the text status code to a state.
Imports WindowsControlLibrary.Mapx

Namespace ZenriRen
Public Class ClassFiveData
    ''' <summary>
    ''' Returns True as soon as any detail line has one of the four categories 发电机, 机舱, 叶轮 or 叶片; an
    ''' empty list gives False.
    ''' </summary>
    Public Function IsDaBuJian() As Boolean
        For Each fData As ClassFiveDetailData In Me.FiveDetailDataList
            If fData.category_Type = EnumZenriRenCategoryType.发电机 Or _
                fData.category_Type = EnumZenriRenCategoryType.机舱 Or _
                fData.category_Type = EnumZenriRenCategoryType.叶轮 Or _
                fData.category_Type = EnumZenriRenCategoryType.叶片 Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Property pm_phone As String
    Public Property Dispatch_Site_Name As String
    Public Property unload_id As String '校审单ID'
    Public Property pctz_created_by As String '铺垫通知的发起者'
    Public Property oprMan As String
    Public Property send_linkman As String
    Public Property send_linkphone As String
    Public Property rcv_linkphone As String
    Public Property po_order_num As String '采购通知单号'
    Public Property buyer As String '采购员'
    Public Property charge_forward_name As String '物流货运代理'
    Public Property PCTZ_NUM As String '铺垫通知单号'
    Public Property FHTZ_NUM As String '发货通知单号'
    Public Property UNLOAD_TYPE As String '卸货方式'
    ''' <summary>
    ''' Normally set by the UNLOAD_DESC setter rather than read from the text line; a value assigned
    ''' here directly is replaced the next time UNLOAD_DESC is set to a member name or to empty
    ''' text.
    ''' </summary>
    Public Property RECEIVING_TYPE As Mapx.EnumMapxZoneType
    Private UNLOAD_DESCValue As String
    Public Property UNLOAD_DESC As String '卸货描述'
        Get
            Return UNLOAD_DESCValue
        End Get
        Set(ByVal value As String)
            ' Padding is removed before storing and before the enum lookup, so " X " is stored and
            ' looked up as "X".
            value = Trim(value)
            UNLOAD_DESCValue = value
            If value IsNot Nothing Then
                If value.Length > 0 Then
                    ' IsDefined with a string matches member names exactly, case included, so only
                    ' a member name changes RECEIVING_TYPE; a number or other text leaves
                    ' RECEIVING_TYPE as it was, while UNLOAD_DESC still stores that text.
                    If [Enum].IsDefined(GetType(Mapx.EnumMapxZoneType), value) Then
                        RECEIVING_TYPE = CInt([Enum].Parse(GetType(Mapx.EnumMapxZoneType), value))
                    End If
                Else
                    ' Empty text after trimming resets the type to 项目机位, which is how the
                    ' constructor's empty UNLOAD_DESC gives every new object that type.
                    RECEIVING_TYPE = Mapx.EnumMapxZoneType.项目机位
                End If
            End If
        End Set
    End Property
    Public Property FHTZ_CREATE_BY As String '发货通知的发起者'
    Public Property FHTZ_SUBMIT_DATE As Date          '发货通知的提交时间'
    Public Property load_user As String '装车负责人'
    Public Property PCTZ_SUBMIT_DATE As Date          '铺垫通知的提交时间'
    Public Property syncType As EnumFiveDataState '同步方式'
    Public Property Lms_Rcv_Name As String '合同上主控仓库名称'
    Public Property Lms_Rcv_Code As String '合同上主控仓库'
    Public Property Dispatch_Site_Code As String '调度点代码'
    Public Property Rcv_Site_Code As String '接货仓代码'
    Public Property Rcv_Code As String '接货方代码'
    Public Property Send_Site_Code As String '发货仓库代码'
    Public Property Send_Code As String '发货方代码'
    Public Property dispatcher_Type As EnumZenriRenDispatcher_type
    ''' <summary>
    ''' Linear search that returns the first detail line with this Line_Id, so a duplicate ID always
    ''' resolves to the earlier line; gives Nothing when the list is Nothing or has no match.
    ''' </summary>
    Public Function GetFiveDetailDataByLineID(ByVal lineID As Integer) As ClassFiveDetailData
        If Not Me.FiveDetailDataList Is Nothing Then
            For Each fData As ClassFiveDetailData In FiveDetailDataList
                If fData.Line_Id = lineID Then
                    Return fData
                End If
            Next
        End If
        Return Nothing
    End Function

    Public Property RECEIPT_USER As String '仓管员'
    Public Property RCV_LINKMAN_OA_LOGIN As String '收货联系人OA账号
    Public Property PROJECT_OA_LOGIN As String '项目经理OA账号
    Public Property SIGNIN_USER_NAME As String '签收联系人
    Public Property Header_Remark As String
    Public Property Pm_Employee_Number As String
    ''' <summary>
    ''' Gives every text field an empty string, every date the current time, sn -1, currentState 未出发
    ''' and syncType 未知, so a line read by FromStr with only the 44 base values keeps these for the
    ''' remaining fields.
    ''' </summary>
    Public Sub New()
        dispatch_site = ""
        dispatcher_longin_name = ""
        dispatcher_user_name = ""
        With Me
            .Rcv_LinkMan = ""
            .Pm_Employee_Number = ""
            .Arrive_Date = Now
            .beginDate = Now
            .beginImei = ""
            .Business_Mod = ""
            .Car_Card_Number = ""
            .Carrier_Name = ""
            .Carrier_Number = ""
            .ContractInfo = ""
            .ContractNo = ""
            .currentState = EnumFiveDataState.未出发
            .Doc_Number = ""
            .Driver_Name = ""
            .Driver_Phone = ""
            .endDate = Now
            .endImei = ""
            .Gps_Num = ""
            .Header_Id = ""
            .Ld_Status_Code = ""
            .Load_Date = Now
            .Payer = ""
            .Rcv_Address = ""
            .Rcv_ContactInfo = ""
            .Rcv_Info = ""
            .Rcv_Name = ""
            .Rcv_Site_Name = ""
            .Receipt_Date = Now
            .Receive_Type = ""
            .Req_Inway_Day = 0
            .Req_Pick_Time = Now
            .Send_Address = ""
            .Send_Name = ""
            .Send_Site_Name = ""
            .Send_Type = ""
            .SendContactInfo = ""
            .sn = -1
            .Sub_Business_Mod = ""
            .updateDate = Now
            .memo = ""
            .arriveAckImei = ""
            .arriveAckDate = Now
            .Header_Remark = ""
            .RCV_LINKMAN_OA_LOGIN = ""
            .PROJECT_OA_LOGIN = ""
            .SIGNIN_USER_NAME = ""
            .RECEIPT_USER = ""
            .Dispatch_Site_Name = ""
            .Dispatch_Site_Code = ""
            .Rcv_Code = ""
            .Rcv_Site_Code = ""
            .Send_Code = ""
            .Send_Site_Code = ""
            .Lms_Rcv_Code = ""
            .Lms_Rcv_Name = ""
            .syncType = EnumFiveDataState.未知
            .send_linkman = ""
            .send_linkphone = ""
            .rcv_linkphone = ""
            .po_order_num = ""
            .buyer = ""
            .charge_forward_name = ""
            .PCTZ_NUM = ""
            .FHTZ_NUM = ""
            .UNLOAD_TYPE = ""
            .UNLOAD_DESC = ""
            .FHTZ_CREATE_BY = ""
            .FHTZ_SUBMIT_DATE = Now
            .load_user = ""
            .PCTZ_SUBMIT_DATE = Now
            .unload_id = ""
            .pctz_created_by = ""
            .pm_phone = ""

        End With
    End Sub
#Region " Public Properties "
    Public Property arriveAckDate As Date = Now
    Public Property arriveAckImei As String
    Public Property memo As String
    Public Property dispatch_site As String  '调度点'
    Public Property dispatcher_longin_name As String '调度员短账号'
    Public Property dispatcher_user_name As String '调度员姓名'
    Public Property Gps_Num As String
    Public Property sn As Integer
    Public Property endImei As String
    Public Property beginImei As String
    Public Property updateDate As Date = Now
    Public Property currentState As EnumFiveDataState
    Public Property endDate As Date = Now
    Public Property beginDate As Date = Now
    Public Property Arrive_Date As Date = Now
    Public Property Header_Id As String
    Public Property Doc_Number As String
    Public Property Business_Mod As String
    Public Property Sub_Business_Mod As String
    Public Property Ld_Status_Code As String
    ''' <summary>
    ''' Compares case-insensitively after trimming, so " partially_signed" gives ERP部分签收; any code
    ''' not listed, including empty text, gives 未知.
    ''' </summary>
    Public Function GetSignStatusFromStatus() As EnumFiveDataState
        Dim fiveDataState As EnumFiveDataState
        ' The trimmed code is written back, so calling this also changes the Ld_Status_Code value
        ' that ToString later writes.
        Me.Ld_Status_Code = Trim(Me.Ld_Status_Code)
        Select Case Me.Ld_Status_Code.ToUpper
            Case "CANCELLED"
                fiveDataState = EnumFiveDataState.ERP取消
            Case "WAITING"
                fiveDataState = EnumFiveDataState.未签收状态
            Case "PARTIALLY_SIGNED"
                fiveDataState = EnumFiveDataState.ERP部分签收
            Case "SIGNED"
                fiveDataState = EnumFiveDataState.签收
            Case Else
                fiveDataState = EnumFiveDataState.未知
        End Select
        Return fiveDataState
    End Function
    Public Property Carrier_Number As String
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy: the clone shares the same FiveDetailDataList object,
    ''' so adding or changing detail lines through either one is seen through both.
    ''' </summary>
    Public Function Clone() As ClassFiveData
        Return MemberwiseClone()
    End Function
    Public Property Carrier_Name As String
    Public Property Load_Date As Date = Now
    Public Property Receipt_Date As Date = Now
    Public Property Send_Type As String
    Public Property Send_Name As String
    Public Property Send_Site_Name As String
    Public Property Send_Address As String
    Public Property Receive_Type As String
    Public Property Rcv_Name As String
    Public Property Rcv_Site_Name As String
    Public Property Rcv_Address As String
    Public Property Req_Pick_Time As Date = Now
    Public Property Req_Inway_Day As Integer
    Public Property Driver_Name As String
    Public Property Driver_Phone As String
    Public Property Car_Card_Number As String
    ''' <summary>
    ''' XML serialization skips the detail list and ToString does not write it either, so detail
    ''' lines have to be saved and restored apart from the header.
    ''' </summary>
    <Xml.Serialization.XmlIgnore> _
    Public Property FiveDetailDataList As New List(Of ClassFiveDetailData)
    Public Property ContractNo As String
    Public Property ContractInfo As String
    Public Property Payer As String
    Public Property SendContactInfo As String
    Public Property Rcv_ContactInfo As String
    Public Property Rcv_Info As String
    Public Property Rcv_LinkMan As String
    ''' <summary>
    ''' True only when the list has at least one line and every line is 签收; an empty list gives
    ''' False, while a list set to Nothing skips both checks and gives True.
    ''' </summary>
    Public Function IsAllSigned() As Boolean
        If Not Me.FiveDetailDataList Is Nothing Then
            If Me.FiveDetailDataList.Count = 0 Then
                Return False
            Else
                For Each fData As ClassFiveDetailData In Me.FiveDetailDataList
                    If fData.currentState <> EnumFiveDataState.签收 Then
                        Return False
                    End If
                Next
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' A line still in 未出发, 到货 or 在途 means not all unloaded; every other state, 签收 included, counts
    ''' as done. As in IsAllSigned, an empty list gives False and a Nothing list gives True.
    ''' </summary>
    Public Function IsAllUnload() As Boolean
        If Not Me.FiveDetailDataList Is Nothing Then
            If Me.FiveDetailDataList.Count = 0 Then
                Return False
            Else
                For Each fData As ClassFiveDetailData In Me.FiveDetailDataList
                    If fData.currentState = EnumFiveDataState.未出发 Or _
                        fData.currentState = EnumFiveDataState.到货 Or _
                        fData.currentState = EnumFiveDataState.在途 _
                    Then
                        Return False
                    End If
                Next
            End If
        End If
        Return True
    End Function
#End Region
    ''' <summary>
    ''' Joins 71 values with commas in exactly the order FromStr reads them. Values are not escaped,
    ''' so a comma inside any text field adds an element once the line is split and shifts every
    ''' later field. Dates pass through ConvertDateToUtcMs so FromStr can restore them with
    ''' GetDateFromUtcMs. memo, arriveAckImei, arriveAckDate, RECEIVING_TYPE and the detail list are
    ''' not written.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim stateNumber As Integer
        With Me
            ' The state is written as its number, because FromStr reads it back with CType to
            ' Byte.
            stateNumber = [Enum].Parse(GetType(EnumFiveDataState), currentState)
            Return _
            ConvertDateToUtcMs(.beginDate) & "," & _
            .beginImei & "," & _
            .Business_Mod & "," & _
            .Car_Card_Number & "," & _
            .Carrier_Name & "," & _
            .Carrier_Number & "," & _
            stateNumber & "," & _
            .Doc_Number & "," & _
            .Driver_Name & "," & _
            .Driver_Phone & "," & _
            ConvertDateToUtcMs(.endDate) & "," & _
            .endImei & "," & _
            .Header_Id & "," & _
            .Ld_Status_Code & "," & _
            ConvertDateToUtcMs(.Load_Date) & "," & _
            .Rcv_Address & "," & _
            .Rcv_Name & "," & _
            .Rcv_Site_Name & "," & _
            ConvertDateToUtcMs(.Receipt_Date) & "," & _
            .Receive_Type & "," & _
            .Req_Inway_Day & "," & _
            ConvertDateToUtcMs(.Req_Pick_Time) & "," & _
            .Send_Address & "," & _
            .Send_Name & "," & _
            .Send_Site_Name & "," & _
            .Send_Type & "," & _
            .sn & "," & _
            .Sub_Business_Mod & "," & _
            ConvertDateToUtcMs(.updateDate) & "," & _
            ConvertDateToUtcMs(.Arrive_Date) & "," & _
            .Gps_Num & "," & _
            .ContractNo & "," & _
            .ContractInfo & "," & _
            .Payer & "," & _
            .SendContactInfo & "," & _
            .Rcv_ContactInfo & "," & _
            .Rcv_Info & "," & _
            .dispatch_site & "," & _
            .dispatcher_longin_name & "," & _
            .dispatcher_user_name & "," & _
            .Header_Remark & "," & _
            .RCV_LINKMAN_OA_LOGIN & "," & _
            .PROJECT_OA_LOGIN & "," & _
            .SIGNIN_USER_NAME & "," & _
            .Dispatch_Site_Code & "," & _
            .Rcv_Code & "," & _
            .Rcv_Site_Code & "," & _
            .Send_Code & "," & _
            .Send_Site_Code & "," & _
            .Lms_Rcv_Code & "," & _
            .Lms_Rcv_Name & "," & _
                .syncType & "," & _
                .send_linkman & "," & _
                .send_linkphone & "," & _
                .rcv_linkphone & "," & _
                .po_order_num & "," & _
                .buyer & "," & _
                .charge_forward_name & "," & _
                .PCTZ_NUM & "," & _
                .FHTZ_NUM & "," & _
                .UNLOAD_TYPE & "," & _
                .UNLOAD_DESC & "," & _
                .FHTZ_CREATE_BY & "," & _
                ConvertDateToUtcMs(.FHTZ_SUBMIT_DATE) & "," & _
                .load_user & "," & _
                ConvertDateToUtcMs(.PCTZ_SUBMIT_DATE) & "," & _
                .unload_id & "," & _
                .pctz_created_by & "," & _
                Dispatch_Site_Name & "," & _
                .Rcv_LinkMan & "," & _
                pm_phone
        End With
    End Function
    ''' <summary>
    ''' Fills this object from recArr starting at index i and returns True on success; i is passed
    ''' ByVal, so the caller's index does not move. Any failure, such as an index past the end or
    ''' non-numeric text for a numeric field, is logged and gives False, but fields assigned before
    ''' the failure keep their new values.
    ''' </summary>
    Public Function FromStr(ByVal recArr As String(), ByVal i As Integer) As Boolean
        Try
            ' Only arrays under 17 elements are rejected here, yet the base block needs 44 values
            ' from i onward; a 30-element array with i = 0 passes this check and then fails at
            ' index 30 inside the Try.
            If recArr.Length < 17 Then
                Return False
            End If
            With Me
                .beginDate = GetDateFromUtcMs(recArr(i))
                i = i + 1
                .beginImei = recArr(i)
                i = i + 1
                .Business_Mod = recArr(i)
                i = i + 1
                ' Car_Card_Number and Gps_Num are trimmed; other text fields are kept exactly as
                ' given.
                .Car_Card_Number = Trim(recArr(i))
                i = i + 1
                .Carrier_Name = recArr(i)
                i = i + 1
                .Carrier_Number = recArr(i)
                i = i + 1
                ' The state must be a number from 0 to 255, as ToString writes it; a member name
                ' such as 签收 fails the conversion and the whole call returns False.
                .currentState = CType(recArr(i), Byte)
                i = i + 1
                .Doc_Number = recArr(i)
                i = i + 1
                .Driver_Name = recArr(i)
                i = i + 1
                .Driver_Phone = recArr(i)
                i = i + 1
                .endDate = GetDateFromUtcMs(recArr(i))
                i = i + 1
                .endImei = recArr(i)
                i = i + 1
                .Header_Id = recArr(i)
                i = i + 1
                .Ld_Status_Code = recArr(i)
                i = i + 1
                .Load_Date = GetDateFromUtcMs(recArr(i))
                i = i + 1
                .Rcv_Address = recArr(i)
                i = i + 1
                .Rcv_Name = recArr(i)
                i = i + 1
                .Rcv_Site_Name = recArr(i)
                i = i + 1
                .Receipt_Date = GetDateFromUtcMs(recArr(i))
                i = i + 1
                .Receive_Type = recArr(i)
                i = i + 1
                ' Converted implicitly from text, so non-numeric text throws and ends the call
                ' with False.
                .Req_Inway_Day = recArr(i)
                i = i + 1
                .Req_Pick_Time = GetDateFromUtcMs(recArr(i))
                i = i + 1
                .Send_Address = recArr(i)
                i = i + 1
                .Send_Name = recArr(i)
                i = i + 1
                .Send_Site_Name = recArr(i)
                i = i + 1
                .Send_Type = recArr(i)
                i = i + 1
                ' Same implicit conversion as Req_Inway_Day; text such as "-1" from a default
                ' record reads back correctly.
                .sn = recArr(i)
                i = i + 1
                .Sub_Business_Mod = recArr(i)
                i = i + 1
                .updateDate = GetDateFromUtcMs(recArr(i))
                i = i + 1
                .Arrive_Date = GetDateFromUtcMs(recArr(i))
                i = i + 1
                .Gps_Num = Trim(recArr(i))
                i = i + 1
                .ContractNo = recArr(i)
                i = i + 1
                .ContractInfo = recArr(i)
                i = i + 1
                .Payer = recArr(i)
                i = i + 1
                .SendContactInfo = recArr(i)
                i = i + 1
                .Rcv_ContactInfo = recArr(i)
                i = i + 1
                .Rcv_Info = recArr(i)
                i = i + 1
                .dispatch_site = recArr(i)
                i = i + 1
                .dispatcher_longin_name = recArr(i)
                i = i + 1
                .dispatcher_user_name = recArr(i)
                i = i + 1
                .Header_Remark = recArr(i)
                i = i + 1
                .RCV_LINKMAN_OA_LOGIN = recArr(i)
                i = i + 1
                .PROJECT_OA_LOGIN = recArr(i)
                i = i + 1
                .SIGNIN_USER_NAME = recArr(i)
                i = i + 1
                ' The extended block is read only when something remains after SIGNIN_USER_NAME.
                ' With i = 0, a 44-element array skips it and keeps constructor defaults, a
                ' 71-element array fills everything, and any length in between runs out of
                ' elements and returns False.
                If recArr.Length > i Then
                    .Dispatch_Site_Code = recArr(i)
                    i = i + 1
                    .Rcv_Code = recArr(i)
                    i = i + 1
                    .Rcv_Site_Code = recArr(i)
                    i = i + 1
                    .Send_Code = recArr(i)
                    i = i + 1
                    .Send_Site_Code = recArr(i)
                    i = i + 1
                    .Lms_Rcv_Code = recArr(i)
                    i = i + 1
                    .Lms_Rcv_Name = recArr(i)
                    i = i + 1
                    ' Read as a Byte like currentState, so it must be a number from 0 to 255.
                    .syncType = CType(recArr(i), Byte)
                    i = i + 1
                    .send_linkman = recArr(i)
                    i = i + 1
                    .send_linkphone = recArr(i)
                    i = i + 1
                    .rcv_linkphone = recArr(i)
                    i = i + 1
                    .po_order_num = recArr(i)
                    i = i + 1
                    .buyer = recArr(i)
                    i = i + 1
                    .charge_forward_name = recArr(i)
                    i = i + 1
                    .PCTZ_NUM = recArr(i)
                    i = i + 1
                    .FHTZ_NUM = recArr(i)
                    i = i + 1
                    .UNLOAD_TYPE = recArr(i)
                    i = i + 1
                    ' Goes through the UNLOAD_DESC setter, so RECEIVING_TYPE is rebuilt here from
                    ' the text instead of being read from the line.
                    .UNLOAD_DESC = recArr(i)
                    i = i + 1
                    .FHTZ_CREATE_BY = recArr(i)
                    i = i + 1
                    .FHTZ_SUBMIT_DATE = GetDateFromUtcMs(recArr(i))
                    i = i + 1
                    .load_user = recArr(i)
                    i = i + 1
                    .PCTZ_SUBMIT_DATE = GetDateFromUtcMs(recArr(i))
                    i = i + 1
                    .unload_id = recArr(i)
                    i = i + 1
                    .pctz_created_by = recArr(i)
                    i = i + 1
                    .Dispatch_Site_Name = recArr(i)
                    i = i + 1
                    .Rcv_LinkMan = recArr(i)
                    i = i + 1
                    .pm_phone = recArr(i)
                End If
            End With
            Return True
        Catch ex As Exception
            ' Failures are logged with the Critical level under the "ClassFiveData_FromStr" source
            ' name, then fall through to return False.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveData_FromStr")
        End Try
        Return False
    End Function

End Class
End Namespace
