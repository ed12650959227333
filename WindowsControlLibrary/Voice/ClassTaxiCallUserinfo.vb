' Defines a mutable record of a taxi-call user inside the Voice namespace, which
' ClassTaxiCallVoiceChannel imports. Each field is exposed by a plain get/set property with no
' validation. The constructor gives every field except userID a starting value: empty strings,
' zero coordinates, fixed enum defaults, and Now for the date fields. Those date fields are
' Strings, so assigning Now converts the current time to text in the culture in effect. ToString
' prints every field except tag.
Namespace Voice
    Public Class ClassTaxiCallUserinfo
        ''' <summary>
        ''' The constructor later replaces this New ClassTaxiCompanyInfo with Nothing. Field
        ''' initializers run before the constructor body, so a fresh instance has tag = Nothing.
        ''' </summary>
        Private tagValue As ClassTaxiCompanyInfo = New ClassTaxiCompanyInfo()
        Private submitDateValue As String
        Private reviewSuggestionsValue As String
        Private reviewManValue As String
        Private reviewDateValue As String
        Private reviewStatusValue As EnumReviewStatus

        Private yuYueZhengDirValue As String
        Private heYingDirValue As String
        Private xingShiZhengDirValue As String
        Private jiaShiZhengDirValue As String
        Private zhiGeZhengValue As String

        Private cardIdValue As String
        Private companyIDValue As String
        ''' <summary>
        ''' Now is a Date, so storing it in a String field relies on implicit conversion and yields
        ''' culture-formatted text. The constructor then overwrites it with a second Now.
        ''' </summary>
        Private createDateValue As String = Now


        Private vnoValue As String
        Private userTypeValue As EnumTaxiUserType

        Private phoneValue As String
        Private openIDValue As String
        Private userNameValue As String
        Private sexValue As EnumSex

        Private famiAddrValue As String
        Private compAddrValue As String

        Private famiLngValue As Double
        Private famiLatValue As Double
        Private compLngValue As Double
        Private compLatValue As Double
        Private memoValue As String

        ''' <summary>
        ''' userID is the only field the constructor does not assign, so it starts at 0.
        ''' </summary>
        Private userIDValue As Integer

        Private regLngValue As Double
        Private regLatValue As Double
        Private regAddrValue As String
        Private regSrcValue As EnumAccessDeviceType
        ''' <summary>
        ''' ToString does not print this ClassTaxiCompanyInfo object.
        ''' </summary>
        Public Property tag() As ClassTaxiCompanyInfo
            Get
                Return Me.tagValue
            End Get
            Set(value As ClassTaxiCompanyInfo)
                Me.tagValue = value
            End Set
        End Property
        ''' <summary>
        ''' submitDate is text filled from Now, so comparing or sorting by date means parsing it
        ''' back with the same culture.
        ''' </summary>
        Public Property submitDate() As String
            Get
                Return Me.submitDateValue
            End Get
            Set(value As String)
                Me.submitDateValue = value
            End Set
        End Property
        Public Property reviewSuggestions() As String
            Get
                Return Me.reviewSuggestionsValue
            End Get
            Set(value As String)
                Me.reviewSuggestionsValue = value
            End Set
        End Property
        Public Property reviewMan() As String
            Get
                Return Me.reviewManValue
            End Get
            Set(value As String)
                Me.reviewManValue = value
            End Set
        End Property
        ''' <summary>
        ''' reviewDate is also filled from Now, so a fresh record carries a review date even while
        ''' reviewStatus is 未审核.
        ''' </summary>
        Public Property reviewDate() As String
            Get
                Return Me.reviewDateValue
            End Get
            Set(value As String)
                Me.reviewDateValue = value
            End Set
        End Property
        ''' <summary>
        ''' A new record starts at 未审核.
        ''' </summary>
        Public Property reviewStatus() As EnumReviewStatus
            Get
                Return Me.reviewStatusValue
            End Get
            Set(value As EnumReviewStatus)
                Me.reviewStatusValue = value
            End Set
        End Property
        ''' <summary>
        ''' yuYueZhengDir, heYingDir, xingShiZhengDir, jiaShiZhengDir and zhiGeZheng all start as
        ''' empty strings, and no format is checked on any of them.
        ''' </summary>
        Public Property yuYueZhengDir() As String
            Get
                Return Me.yuYueZhengDirValue
            End Get
            Set(value As String)
                Me.yuYueZhengDirValue = value
            End Set
        End Property
        Public Property heYingDir() As String
            Get
                Return Me.heYingDirValue
            End Get
            Set(value As String)
                Me.heYingDirValue = value
            End Set
        End Property
        Public Property xingShiZhengDir() As String
            Get
                Return Me.xingShiZhengDirValue
            End Get
            Set(value As String)
                Me.xingShiZhengDirValue = value
            End Set
        End Property
        Public Property jiaShiZhengDir() As String
            Get
                Return Me.jiaShiZhengDirValue
            End Get
            Set(value As String)
                Me.jiaShiZhengDirValue = value
            End Set
        End Property
        Public Property zhiGeZheng() As String
            Get
                Return Me.zhiGeZhengValue
            End Get
            Set(value As String)
                Me.zhiGeZhengValue = value
            End Set
        End Property
        Public Property cardID() As String
            Get
                Return Me.cardIdValue
            End Get
            Set(value As String)
                Me.cardIdValue = value
            End Set
        End Property
        ''' <summary>
        ''' companyID is stored as text and starts empty.
        ''' </summary>
        Public Property companyID() As String
            Get
                Return Me.companyIDValue
            End Get
            Set(value As String)
                Me.companyIDValue = value
            End Set
        End Property
        Sub New()
            With Me
                .compAddr = ""
                ' Nothing assigned to a Double gives 0.0, so every coordinate pair starts at (0,
                ' 0). compLng is assigned twice, and both assignments give 0.
                .compLat = Nothing
                .compLng = Nothing
                .compLng = Nothing
                ' The time is converted to a string here, as with reviewDate and submitDate below.
                .createDate = Now
                .famiAddr = ""
                .famiLat = Nothing
                .famiLng = Nothing
                .memo = ""
                .openID = ""
                .phone = ""
                .regAddr = ""
                .regLat = Nothing
                .regLng = Nothing
                .regSrc = EnumAccessDeviceType.未知
                ' New users default to 男 and 普通用户.
                .sex = EnumSex.男
                .userName = ""
                .vno = ""
                .userType = EnumTaxiUserType.普通用户
                .companyID = ""
                .cardID = ""
                .heYingDir = ""
                .jiaShiZhengDir = ""
                .xingShiZhengDir = ""
                .yuYueZhengDir = ""
                .zhiGeZheng = ""
                .reviewDate = Now
                .reviewMan = ""
                .reviewStatus = EnumReviewStatus.未审核
                .reviewSuggestions = ""
                .submitDate = Now
                .tag = Nothing
            End With
        End Sub
        Public Overrides Function ToString() As String
            With Me
                ' The arguments are positional, so the value at each index from 0 to 30 must match
                ' its label. Adding a field needs both a new placeholder and a new argument.
                ' Doubles and date strings print in the current culture's format.
                Return String.Format("cardID:{0},compAddr:{1},companyID:{2},compLat:{3},compLng:{4},createDate:{5},famiAddr:{6},famiLat:{7},famiLng:{8},heYingDir:{9},jiaShiZhengDir:{10},memo:{11},openID:{12},phone:{13},regAddr:{14},regLat:{15},regLng:{16},regSrc:{17},reviewDate:{18},reviewMan:{19},reviewStatus:{20},reviewSuggestions:{21},sex:{22},submitDate:{23},userID:{24},userName:{25},userType:{26},vno:{27},xingShiZhengDir:{28},yuYueZhengDir:{29},zhiGeZheng:{30}",
                .cardID, .compAddr, .companyID, .compLat, .compLng, .createDate, .famiAddr, .famiLat, .famiLng, .heYingDir, .jiaShiZhengDir, .memo, .openID, .phone, .regAddr, .regLat, .regLng, .regSrc, .reviewDate, .reviewMan, .reviewStatus, .reviewSuggestions, .sex, .submitDate, .userID, .userName, .userType, .vno, .xingShiZhengDir, .yuYueZhengDir, .zhiGeZheng)
            End With
        End Function
        Public Property vno() As String
            Get
                Return Me.vnoValue
            End Get
            Set(value As String)
                Me.vnoValue = value
            End Set
        End Property
        Public Property userType() As EnumTaxiUserType
            Get
                Return Me.userTypeValue
            End Get
            Set(value As EnumTaxiUserType)
                Me.userTypeValue = value
            End Set
        End Property
        ''' <summary>
        ''' Holds the creation time as text. It is set twice during construction, by the field
        ''' initializer and the constructor.
        ''' </summary>
        Public Property createDate() As String
            Get
                Return Me.createDateValue
            End Get
            Set(value As String)
                Me.createDateValue = value
            End Set
        End Property
        Public Property phone() As String
            Get
                Return Me.phoneValue
            End Get
            Set(value As String)
                Me.phoneValue = value
            End Set
        End Property
        Public Property openID() As String
            Get
                Return Me.openIDValue
            End Get
            Set(value As String)
                Me.openIDValue = value
            End Set
        End Property
        Public Property userName() As String
            Get
                Return Me.userNameValue
            End Get
            Set(value As String)
                Me.userNameValue = value
            End Set
        End Property
        Public Property sex() As EnumSex
            Get
                Return Me.sexValue
            End Get
            Set(value As EnumSex)
                Me.sexValue = value
            End Set
        End Property
        Public Property famiAddr() As String
            Get
                Return Me.famiAddrValue
            End Get
            Set(value As String)
                Me.famiAddrValue = value
            End Set
        End Property
        Public Property compAddr() As String
            Get
                Return Me.compAddrValue
            End Get
            Set(value As String)
                Me.compAddrValue = value
            End Set
        End Property
        ''' <summary>
        ''' The three longitude and latitude pairs are separate Doubles with no range check. A pair
        ''' of (0, 0) is also the value right after construction, so it cannot be told apart from an
        ''' unset location.
        ''' </summary>
        Public Property famiLng() As Double
            Get
                Return Me.famiLngValue
            End Get
            Set(value As Double)
                Me.famiLngValue = value
            End Set
        End Property
        Public Property famiLat() As Double
            Get
                Return Me.famiLatValue
            End Get
            Set(value As Double)
                Me.famiLatValue = value
            End Set
        End Property
        Public Property compLng() As Double
            Get
                Return Me.compLngValue
            End Get
            Set(value As Double)
                Me.compLngValue = value
            End Set
        End Property
        Public Property compLat() As Double
            Get
                Return Me.compLatValue
            End Get
            Set(value As Double)
                Me.compLatValue = value
            End Set
        End Property
        Public Property memo() As String
            Get
                Return Me.memoValue
            End Get
            Set(value As String)
                Me.memoValue = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike the String user ID passed to ClassTaxiCallVoiceChannel, this ID is an Integer,
        ''' and it stays 0 until a caller sets it.
        ''' </summary>
        Public Property userID() As Integer
            Get
                Return Me.userIDValue
            End Get
            Set(value As Integer)
                Me.userIDValue = value
            End Set
        End Property
        Public Property regLng() As Double
            Get
                Return Me.regLngValue
            End Get
            Set(value As Double)
                Me.regLngValue = value
            End Set
        End Property
        Public Property regLat() As Double
            Get
                Return Me.regLatValue
            End Get
            Set(value As Double)
                Me.regLatValue = value
            End Set
        End Property
        Public Property regAddr() As String
            Get
                Return Me.regAddrValue
            End Get
            Set(value As String)
                Me.regAddrValue = value
            End Set
        End Property
        ''' <summary>
        ''' Starts at 未知. This is the same enum type as CallSrc on ClassTaxiCallVoiceChannel.
        ''' </summary>
        Public Property regSrc() As EnumAccessDeviceType
            Get
                Return Me.regSrcValue
            End Get
            Set(value As EnumAccessDeviceType)
                Me.regSrcValue = value
            End Set
        End Property
    End Class

End Namespace
