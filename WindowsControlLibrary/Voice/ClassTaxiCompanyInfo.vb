Namespace Voice
''' <summary>
''' Company profile that round-trips through a 15-field comma-separated line via ToString and
''' FromStr.
''' </summary>
Public Class ClassTaxiCompanyInfo

#Region "属性"
    Public Property isEnableLoadOffAccept As Boolean                '是否激活先载后付        
    Public Property isLoadOnReverse As Boolean                     '是否启用回车提交     
    Public Property companyName As String
    Public Property shortName As String
    Public Property companyID As String
    Public Property servicePhone As String
    Public Property servicePhone2 As String
    Public Property addr As String
    Public Property contactMan As String
    Public Property contactManPhone As String
    Public Property fei As Double
    Public Property isSendSms As Boolean
    Public Property beginDate As Date = Now

    Public Property beginDateStr() As String
        Get
            ' Uses the current culture's date format, and CDate parses with it too, so the text
            ' round-trips only under the same culture.
            Return beginDate.ToString
        End Get
        Set(ByVal value As String)
            beginDate = CDate(value)
        End Set
    End Property
    Public Property endDate As Date = Now
    Public Property endDateStr() As String
        Get
            Return endDate
        End Get
        Set(ByVal value As String)
            endDate = CDate(value)
        End Set
    End Property
    Public Property createDate As Date = Now
    Public Property createDateStr() As String
        Get
            Return createDate
        End Get
        Set(ByVal value As String)
            createDate = CDate(value)
        End Set
    End Property
    Public Property updateDate As Date = Now
    Public Property updateDateStr() As String
        Get
            Return updateDate
        End Get
        Set(ByVal value As String)
            updateDate = CDate(value)
        End Set
    End Property
    Public Property isEnable As Boolean
    Public Property taxiCallMode As EnumTaxiCompanyCallMode          '呼叫方式，手机号or分机号
    Public Property payMode As EnumTaxiPayMode                       '付款方式
    Public Property microMsgLink As String                         '微信二维码链接
    Public Property aliPayLink As String                             '支付宝二维码链接
#End Region

    Public Sub New()
        With Me
            .addr = ""
            .beginDate = Now
            .companyID = ""
            .companyName = ""
            .contactMan = ""
            .contactManPhone = ""
            .createDate = Now
            .endDate = Now
            .fei = -1
            .isEnable = False
            .isSendSms = False
            .servicePhone = ""
            .shortName = ""
            .updateDate = Now
            .microMsgLink = ""
            .aliPayLink = ""
            .payMode = EnumTaxiPayMode.现金交易
        End With
    End Sub

    ''' <summary>
    ''' 输出字符串
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function ToString() As String
        With Me
            ' This field order is the layout FromStr reads back, so change both together.
            ' isEnableLoadOffAccept, isLoadOnReverse, taxiCallMode, payMode, microMsgLink and
            ' aliPayLink are not written, so FromStr leaves them unchanged. A Nothing
            ' servicePhone2 joins as an empty string, so the line still has 15 fields. A comma in a
            ' text field is written as "，", so it cannot split the line, and it reads back as "，".
            ToString = Replace(.addr, ",", "，") & "," &
                ConvertDateToUtcMs(.beginDate) & "," &
                Replace(.companyID, ",", "，") & "," &
                Replace(.companyName, ",", "，") & "," &
                Replace(.contactMan, ",", "，") & "," &
                Replace(.contactManPhone, ",", "，") & "," &
                ConvertDateToUtcMs(.createDate) & "," &
                ConvertDateToUtcMs(.endDate) & "," &
                .fei.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," &
                ConvertBooleanToByte(.isEnable) & "," &
                Replace(.servicePhone, ",", "，") & "," &
                Replace(.servicePhone2, ",", "，") & "," &
                Replace(.shortName, ",", "，") & "," &
                ConvertDateToUtcMs(.updateDate) & "," &
                ConvertBooleanToByte(.isSendSms)
        End With
        Return ToString
    End Function
    ''' <summary>
    ''' 将字符串转换为实体
    ''' </summary>
    ''' <param name="recStr"></param>
    Public Function FromStr(ByVal recStr As String) As Boolean
        ' ToString writes commas inside text fields as "，", so only the separators between the
        ' fields split the line. An empty string gives one element and fails the length check, and a Nothing
        ' string throws.
        Dim tmpArr As String() = recStr.Split(",")
        Return FromStr(tmpArr)
    End Function
    ''' <summary>
    '''  将字符串转换为实体
    ''' </summary>
    Public Function FromStr(ByVal recArr() As String) As Boolean
        If recArr Is Nothing Then
            Return False
        End If
        ' With fewer than 15 parts the object is left untouched, and any parts beyond 15 are
        ' ignored.
        If recArr.Length < 15 Then
            Return False
        End If

        Dim startI As Integer = 0
        ' Nothing is caught here, so if a conversion throws, the fields before it are already
        ' overwritten.
        With Me
            .addr = recArr(startI)
            startI += 1
            .beginDate = GetDateFromUtcMs(recArr(startI))
            startI += 1
            .companyID = recArr(startI)
            startI += 1
            .companyName = recArr(startI)
            startI += 1
            .contactMan = recArr(startI)
            startI += 1
            .contactManPhone = recArr(startI)
            startI += 1
            .createDate = GetDateFromUtcMs(recArr(startI))
            startI += 1
            .endDate = GetDateFromUtcMs(recArr(startI))
            startI += 1
            ' This is a String-to-Double conversion under the invariant culture, and
            ' non-numeric text throws FormatException.
            .fei = Double.Parse(recArr(startI), System.Globalization.CultureInfo.InvariantCulture)
            startI += 1
            .isEnable = ConvertByteToBoolean(recArr(startI))
            startI += 1
            .servicePhone = recArr(startI)
            startI += 1
            .servicePhone2 = recArr(startI)
            startI += 1
            .shortName = recArr(startI)
            startI += 1
            .updateDate = GetDateFromUtcMs(recArr(startI))
            startI += 1
            .isSendSms = ConvertByteToBoolean(recArr(startI))
            startI += 1
        End With
        Return True
    End Function
End Class
End Namespace
