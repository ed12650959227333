' Holds one detail line of a shipment record and converts it to and from a flat comma-joined text
' form, alongside two plain holders for a list of failed sign records. ToString writes the fields
' in a fixed order, and FromStr reads that same order back from an already split string array,
' starting at a given index, so the two methods must always be changed together. Setting
' Line_Status_Code also updates currentState, while FromStr sets currentState directly from its
' stored number. Dates travel as the numbers produced by ConvertDateToUtcMs and are restored with
' GetDateFromUtcMs.
Imports WindowsControlLibrary.HelperSqlServer
Imports Newtonsoft
Namespace ZenriRen

    ''' <summary>
    ''' 子箱信息类
    ''' </summary>
    ''' <remarks></remarks> 
    Public Class ClassFiveDetailData
        ''' <summary>
        ''' ITEM描述（headerid:cunline),item_desc,
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property ITEM_DESCRIPTION As String
        ''' <summary>
        ''' 物料编号
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property ITEM_NUMBER As String
        ''' <summary> 
        ''' 接收地
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property rcv_loc As String
        ''' <summary> 
        ''' 发运地
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property send_loc As String
        ''' <summary>
        ''' 重量
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property WEIGHT As String
        ''' <summary>
        ''' 体积
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property VOLUME As String
        ''' <summary>
        ''' 备注
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property LINE_REMARK As String
        ''' <summary>
        ''' 物料所属物流体系描述
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property ITEM_INV_CATE_DESC As String
        ''' <summary>
        ''' 物料所属物流体系代码
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property ITEM_INV_CATEGORY As String

        ''' <summary>
        ''' Backing field for Line_Status_Code; the constructor does not set it, so it stays Nothing
        ''' until assigned, and ToString then writes an empty field in its place.
        ''' </summary>
        Private Line_Status_CodeValue As String
        ''' <summary>
        ''' 环节状态:CANCELLED(ERP取消)\WAITING(等待签收)\PARTIALLY_SIGNED(ERP部分签收)\SIGNED(签收)
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property Line_Status_Code As String 'CANCELLED(ERP取消)\WAITING(等待签收)\PARTIALLY_SIGNED(ERP部分签收)\SIGNED(签收)
            Get
                Return Line_Status_CodeValue
            End Get
            Set(value As String)
                Line_Status_CodeValue = value
                ' The raw value is stored before this block, so it is kept even when no state
                ' mapping happens or the mapping fails.
                Try
                    ' Trim returns an empty string for Nothing, so a null, empty or all-blank
                    ' status leaves currentState unchanged; only non-blank text is mapped.
                    If Trim(value).Length > 0 Then
                        ' Matching is case-insensitive through ToUpper, so "signed" sets 签收, while
                        ' any other non-blank text, such as "CLOSED", falls to 未知.
                        Select Case value.ToUpper
                            Case "CANCELLED"
                                currentState = EnumFiveDataState.ERP取消
                            Case "WAITING"
                                currentState = EnumFiveDataState.未签收状态
                            Case "PARTIALLY_SIGNED"
                                currentState = EnumFiveDataState.ERP部分签收
                            Case "SIGNED"
                                currentState = EnumFiveDataState.签收
                            Case Else
                                currentState = EnumFiveDataState.未知
                        End Select
                    End If
                Catch ex As Exception
                    ' Errors are logged at Critical level rather than rethrown, so a caller
                    ' setting the property never sees an exception.
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "Line_Status_Code")
                End Try
            End Set
        End Property
        ''' <summary>
        ''' 用仓储货位编码代码
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property Rcv_Sec_Inv As String '用仓储货位编码代码
        ''' <summary>
        ''' 用仓储名称
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property Rcv_Inv_Loc_Name As String '用仓储名称
        ''' <summary>
        ''' 验证结果
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property Validate_Result As EnumFiveDataValidateResult '验证结果
        ''' <summary>
        ''' 状态
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property currentState As EnumFiveDataState '环节状态
        ''' <summary>
        ''' 签收人
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property signMan As String     '签收人
        ''' <summary>
        ''' 卸车人
        ''' </summary>
        ''' <remarks></remarks> 
        Public Property unLoadMan As String     '卸车人

        Public Property signImei As String    '签收人设备串号
        ''' <summary>
        ''' The Nothing initializer gives Date's minimum value, but the constructor replaces it with
        ''' Now, so a new instance never keeps it; the same holds for unLoadDate.
        ''' </summary>
        Public Property signDate As Date = Nothing      '签收时间
        Public Property unLoadImei As String  '卸车人设备串号
        Public Property unLoadDate As Date = Nothing   '卸车时间
        Public Property category_description As String     '物流体系（如：车厢，协议集装箱，固定集装箱...）
        Public Property category_code As String        '类型代号
        Public Property category_id As Double          'LMS_CATEGORY表的ID值
        Public Property sn As Integer

        ''' <summary>
        ''' This initializer runs before the constructor, which sets createDate to Now again.
        ''' </summary>
        Public Property createDate As Date = Now       '创建时间
        Public Property machine_model As String        '机型
        Public Property blade_model As String          '型号
        Public Property Serial_Number As String        '串号
        Public Property Batch_Number As String         '批次号
        Public Property Cancel_Quantity As Single      '取消数量
        Public Property Receive_Amount As Single       '签收数量
        Public Property Load_Amount As Single          '发运数量
        Public Property Require_Quantity As Single     '下单数量
        Public Property Unit_Of_Measure As String      '单位
        Public Property item_desc As String            '物料描述
        Public Property item_num As String             '物料号
        Public Property category_Type As Integer       '物流体系类型
        Public Property Line_Number As String          '行号
        Public Property Header_Id As String            'PO、子箱号
        Public Property Line_Id As Integer             '接口表主键

        ''' <summary>
        ''' Gives every string an empty value and uses -1 for category_id, Line_Id and sn as the
        ''' value of a record not yet loaded. Validate_Result starts at 未知错误, and currentState keeps
        ''' its enum default because it is not set here.
        ''' </summary>
        Public Sub New()
            category_code = ""
            category_description = ""
            category_id = -1
            With Me
                .Batch_Number = ""
                .blade_model = ""
                .Cancel_Quantity = 0
                .category_Type = 0
                .createDate = Now
                .Header_Id = ""
                .item_desc = ""
                .item_num = ""
                .Line_Id = -1
                .Line_Number = ""
                .Load_Amount = 0
                .machine_model = ""
                .Receive_Amount = 0
                .Require_Quantity = 0
                .Serial_Number = ""
                .sn = -1
                .Unit_Of_Measure = ""
                ' unLoadDate and signDate start at the current time, so a fresh record serializes
                ' that time rather than an empty date.
                .unLoadDate = Now
                .unLoadImei = ""
                .signDate = Now
                .signImei = ""
                .unLoadMan = ""
                .signMan = ""
                .Validate_Result = EnumFiveDataValidateResult.未知错误
                .Rcv_Inv_Loc_Name = ""
                .Rcv_Sec_Inv = ""
                .ITEM_INV_CATEGORY = ""
                .ITEM_INV_CATE_DESC = ""
                .LINE_REMARK = ""
                .VOLUME = ""
                .WEIGHT = ""
                .send_loc = ""
                .rcv_loc = ""
                .ITEM_NUMBER = ""
                .ITEM_DESCRIPTION = ""
            End With
        End Sub

        ''' <summary>
        ''' Joins 41 fields with commas and no escaping, so FromStr can only recover them by
        ''' position, and a comma inside any text value would shift every later field. Enums are
        ''' written as byte values, the Line_Status_Code text follows the numeric state, and
        ''' LINE_REMARK is written twice, at the 18th and 35th positions, with the same value.
        ''' </summary>
        Public Overrides Function ToString() As String
            With Me
                ' CByte stores the enum as its number; a value above 255 would throw an overflow
                ' here.
                Dim currentState = CByte(.currentState)
                Return ConvertDateToUtcMs(.createDate) & "," _
                    & .Batch_Number & "," _
                & .blade_model & "," _
                & .Cancel_Quantity & "," _
                & .Header_Id & "," _
                & .item_desc & "," _
                & .item_num & "," _
                & .category_Type & "," _
                & .Line_Id & "," _
                          & .Line_Number & "," _
                    & .Load_Amount & "," _
                    & .machine_model & "," _
                    & .Receive_Amount & "," _
                    & .Require_Quantity & "," _
                    & .Serial_Number & "," _
                    & .sn & "," _
                    & .Unit_Of_Measure & "," _
                & .LINE_REMARK & "," _
                & .category_code & "," _
                & .category_description & "," _
                & .category_id & "," _
                    & ConvertDateToUtcMs(.unLoadDate) & "," _
                    & .unLoadImei & "," _
                    & .unLoadMan & "," _
                    & ConvertDateToUtcMs(.signDate) & "," _
                    & .signImei & "," _
                    & .signMan & "," _
                    & currentState & "," _
                & .Line_Status_Code & "," _
                & .ITEM_INV_CATE_DESC & "," _
                & .ITEM_INV_CATEGORY & "," _
                & CByte(.Validate_Result) & "," _
                & .Rcv_Inv_Loc_Name & "," _
                & .Rcv_Sec_Inv & "," _
                & .LINE_REMARK & "," _
                & .VOLUME & "," _
                & .WEIGHT & "," _
                & .rcv_loc & "," _
                & .send_loc & "," _
                & .ITEM_NUMBER & "," _
                & .ITEM_DESCRIPTION
            End With
        End Function
        ''' <summary>
        ''' Fills this instance from recArr beginning at index i and returns True on success.
        ''' Because i is passed ByVal, the caller's index does not move, and the caller cannot learn
        ''' how many entries were consumed. A conversion error or a read past the end is caught,
        ''' logged and gives False, and the fields read before the error stay assigned.
        ''' </summary>
        Public Function FromStr(ByVal recArr() As String, ByVal i As Integer) As Boolean
            Try
                ' Only arrays shorter than 16 entries are rejected here; an array that passes but
                ' holds fewer than i + 31 entries throws an index error in the reads below, and
                ' the Catch turns that error into False.
                If recArr.Length < 16 Then
                    Return False
                End If
                With Me
                    ' CLng fails on non-numeric text, which ends the parse with False.
                    .createDate = GetDateFromUtcMs(CLng(recArr(i))) : i += 1
                    .Batch_Number = recArr(i) : i += 1
                    .blade_model = recArr(i) : i += 1
                    .Cancel_Quantity = CSng(recArr(i)) : i += 1
                    .Header_Id = recArr(i) : i += 1
                    .item_desc = recArr(i) : i += 1
                    .item_num = recArr(i) : i += 1

                    .category_Type = CInt(recArr(i)) : i += 1
                    .Line_Id = CInt(recArr(i)) : i += 1
                    .Line_Number = recArr(i) : i += 1
                    .Load_Amount = CSng(recArr(i)) : i += 1
                    .machine_model = recArr(i) : i += 1
                    .Receive_Amount = CSng(recArr(i)) : i += 1
                    .Require_Quantity = CSng(recArr(i)) : i += 1
                    .Serial_Number = recArr(i) : i += 1
                    .sn = CInt(recArr(i)) : i += 1
                    .Unit_Of_Measure = recArr(i) : i += 1

                    ' First copy of LINE_REMARK; the second copy in the extended block overwrites
                    ' it when that block is present.
                    .LINE_REMARK = recArr(i) : i += 1
                    .category_code = recArr(i) : i += 1
                    .category_description = recArr(i) : i += 1
                    .category_id = CDbl(recArr(i)) : i += 1

                    .unLoadDate = GetDateFromUtcMs(CLng(recArr(i))) : i += 1
                    .unLoadImei = recArr(i) : i += 1
                    .unLoadMan = recArr(i) : i += 1
                    .signDate = GetDateFromUtcMs(CLng(recArr(i))) : i += 1
                    .signImei = recArr(i) : i += 1
                    .signMan = recArr(i) : i += 1
                    ' State comes only from this number, so the Line_Status_Code setter and its
                    ' text mapping do not run during parsing.
                    .currentState = CType(CByte(recArr(i)), EnumFiveDataState) : i += 1

                    ' Skips the Line_Status_Code text that ToString writes, so Line_Status_Code
                    ' keeps whatever value it had before parsing.
                    i += 1
                    .ITEM_INV_CATE_DESC = recArr(i) : i += 1
                    .ITEM_INV_CATEGORY = recArr(i) : i += 1
                    '如果还有后续字段才处理如下内容，否则不处理，保证兼容老的数据
                    If recArr.Length > i Then
                        ' Like the state above, the validation result is restored from its byte
                        ' value; text that is not a number from 0 to 255 throws.
                        .Validate_Result = CType(CByte(recArr(i)), EnumFiveDataValidateResult) : i += 1
                        .Rcv_Inv_Loc_Name = recArr(i) : i += 1
                        .Rcv_Sec_Inv = recArr(i) : i += 1
                        ' Second copy of LINE_REMARK, which replaces the value read at the 18th
                        ' position.
                        .LINE_REMARK = recArr(i) : i += 1
                        .VOLUME = recArr(i) : i += 1
                        .WEIGHT = recArr(i) : i += 1
                        .rcv_loc = recArr(i) : i += 1
                        .send_loc = recArr(i) : i += 1
                        .ITEM_NUMBER = recArr(i) : i += 1
                        .ITEM_DESCRIPTION = recArr(i) : i += 1
                        i += 1
                    End If
                End With
                ' Reached only after every read and conversion succeeds.
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDetailData_FromStr")
            End Try

            ' Reached only through the Catch, after the exception has been logged.
            Return False
        End Function
    End Class
    ''' <summary>
    ''' Plain holder for one failed sign record; SIGNIN_DATE and PROCESS_DATE start as Date's
    ''' minimum value through their Nothing initializers.
    ''' </summary>
    Public Class ClassFiveDataAldaNexSignedFailed

        Public Property LMS_LOAD_TRX_ID As Integer

        Public Property LINE_ID As Integer

        Public Property HEADER_ID As Integer

        Public Property DOC_NUMBER As String

        Public Property LINE_NUMBER As String

        Public Property ITEM_NUM As String

        Public Property ITEM_DESC As String

        Public Property SIGNIN_USER_NAME As String

        Public Property SIGNIN_DATE As DateTime = Nothing

        Public Property PROCESS_STATUS As String

        Public Property PROCESS_DATE As DateTime = Nothing

        Public Property PROCESS_MESSAGE As String

        Public Property RCV_NAME As String

    End Class
    ''' <summary>
    ''' Wraps a success flag with the list of failed sign records; sign_exception starts as an empty
    ''' list, so Count can be read without a null check unless something assigns Nothing to it.
    ''' </summary>
    Public Class ClassFiveDataAldaNexSignedFailedResult
        Public Property success As Boolean

        Public Property sign_exception As New List(Of ClassFiveDataAldaNexSignedFailed)

    End Class
End Namespace
