' Holds one taxi call record: passenger and destination positions, call type and source,
' acknowledgement state, timestamps, and a table of which driver terminals each send of the call
' went to. The constructor sets each string it touches to "" and each timestamp to the
' construction time, and the remaining fields keep their declared or type defaults. Dispatch code
' stores a terminal list with SaveDriverListSendedTo under a UInt16 call index, removes single
' terminals with RemoveSendCallInfoToDriver, and reads the list back with
' GetTidListSendCalInfoToDriver; all three share the one synchronized Hashtable. SetAcked puts
' acknowledgement writes under a private lock. ClassTaxiPricePara is a separate holder of day and
' night fare figures with no logic of its own.
Imports WindowsApplication1

Namespace Voice
<Serializable()> _
Public Class ClassAndroidUdpClientCallMsg
    Public Overrides Function ToString() As String
        With Me
            ' Placeholders 0 to 22 match the 23 arguments by position, so a new field needs both a
            ' placeholder and an argument in the same slot; if a placeholder index is past the
            ' last argument, String.Format throws FormatException. String properties that are
            ' Nothing print as empty text. The undotted ackTid still resolves to this instance's
            ' property. navDistance, yuYueDate, personCount, companyID, ackDate, isAcked and
            ' ackVno are left out of the text.
            Return String.Format("callContent:{0}, callDate:{1}, callID:{2}, callLat:{3}, callLng:{4}, callPhone:{5}, callSrc:{6}, callType:{7}, createDate:{8}, depAddr:{9}, depLat:{10}, depLng:{11}, destAddr:{12}, destLat:{13}, destLng:{14}, oprState:{15}, sn:{16}, success:{17}, xiaoFei:{18},passengerTid:{19}, startTime:{20}, endTime:{21},ackTid:{22}", .callContent, .callDate, .callID, .callLat, .callLng, .callPhone, .callSrc, .callType, .createDate, .depAddr, .depLat, .depLng, .destAddr, .destLat, .destLng, .oprState, .sn, .success, .xiaoFei, .passengerTid, .startTime, .endTime, ackTid)
        End With
    End Function
    ''' <summary>
    ''' Field initializers run before this body, so the Now values set here replace the declared
    ''' ones. In particular, startTime and endTime are declared as Nothing (Date.MinValue) but end
    ''' up as the construction time. Each Now is read separately, so these timestamps can differ by
    ''' a few ticks.
    ''' </summary>
    Sub New()
        With Me
            .callContent = ""
            .callDate = Now
            ' callID starts at -1 rather than 0, so a new instance does not carry a real-looking
            ' ID of 0.
            .callID = -1
            .callLat = 0
            .callLng = 0
            .callPhone = ""
            .callSrc = EnumAccessDeviceType.未知
            .callType = EnumTaxiCallType.及时叫车
            .createDate = Now
            .depAddr = ""
            .depLat = 0
            .depLng = 0
            .destAddr = ""
            .xiaoFei = 0
            .destLng = 0
            .destLat = 0
            ' companyID, passengerTid and ackTid start as "", but ackVno is not set here and stays
            ' Nothing.
            .companyID = ""
            .passengerTid = ""
            .startTime = Now
            .endTime = Now

            .ackTid = ""
        End With
    End Sub

    ''' <summary>
    ''' Decimal, unlike the Double coordinates. It starts at 0, the constructor does not set it, and
    ''' ToString does not print it.
    ''' </summary>
    Private navDistanceValue As Decimal
    Public Property navDistance As Decimal
        Get
            Return navDistanceValue
        End Get
        Set(ByVal value As Decimal)
            navDistanceValue = value
        End Set
    End Property

    ''' <summary>
    ''' 预约时间
    ''' </summary>
    Private yuYueDateValue As DateTime = Now
    ''' <summary>
    ''' The constructor never sets this, so it keeps the time from the field initializer.
    ''' </summary>
    Public Property yuYueDate As DateTime
        Get
            Return yuYueDateValue
        End Get
        Set(ByVal value As DateTime)
            yuYueDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' 乘客数量
    ''' </summary>
    Private personCountValue As Integer
    ''' <summary>
    ''' Starts at 0, and the constructor leaves it unset.
    ''' </summary>
    Public Property personCount As Integer
        Get
            Return personCountValue
        End Get
        Set(ByVal value As Integer)
            personCountValue = value
        End Set
    End Property

    ''' <summary>
    ''' 公司ID
    ''' </summary>
    Private companyIDValue As String
    Public Property companyID As String
        Get
            Return companyIDValue
        End Get
        Set(ByVal value As String)
            companyIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the creation time from its initializer even before any acknowledgement arrives.
    ''' </summary>
    Private ackDateValue As DateTime = Now
    Public Property ackDate As DateTime
        Get
            Return ackDateValue
        End Get
        Set(ByVal value As DateTime)
            ackDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Until SetAcked or the setter runs, this holds whichever EnumTaxiCallAckResult member has the
    ''' value zero.
    ''' </summary>
    Private isAckedValue As EnumTaxiCallAckResult
    Public Property isAcked As EnumTaxiCallAckResult
        Get
            Return isAckedValue
        End Get
        Set(ByVal value As EnumTaxiCallAckResult)
            isAckedValue = value
        End Set
    End Property

    Private ackVnoValue As String
    Public Property ackVno As String
        Get
            Return ackVnoValue
        End Get
        Set(ByVal value As String)
            ackVnoValue = value
        End Set
    End Property

    Private ackTidValue As String
    Public Property ackTid As String
        Get
            Return ackTidValue
        End Get
        Set(ByVal value As String)
            ackTidValue = value
        End Set
    End Property

    ''' <summary>
    ''' 呼叫记录的状态
    ''' </summary>
    Private oprStateValue As EnumDatabaseOprState
    ''' <summary>
    ''' Not set by the constructor, so it starts at the EnumDatabaseOprState member with value zero.
    ''' </summary>
    Public Property oprState As EnumDatabaseOprState
        Get
            Return oprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            oprStateValue = value
        End Set
    End Property

    ''' <summary>
    ''' 派单是否成功
    ''' </summary>
    Private successValue As Boolean
    Public Property success As Boolean
        Get
            Return successValue
        End Get
        Set(ByVal value As Boolean)
            successValue = value
        End Set
    End Property

    ''' <summary>
    ''' 目的地纬度
    ''' </summary>
    Private destLatValue As Double
    Public Property destLat As Double
        Get
            Return destLatValue
        End Get
        Set(ByVal value As Double)
            destLatValue = value
        End Set
    End Property

    ''' <summary>
    ''' 目的地经度
    ''' </summary>
    Private destLngValue As Double
    Public Property destLng As Double
        Get
            Return destLngValue
        End Get
        Set(ByVal value As Double)
            destLngValue = value
        End Set
    End Property

    ''' <summary>
    ''' 该条消息的序列号
    ''' </summary>
    Private snValue As Integer
    ''' <summary>
    ''' Starts at 0, and the constructor does not assign it.
    ''' </summary>
    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property

    ''' <summary>
    ''' 用户所在位置的名称
    ''' </summary>
    Private depAddrValue As String
    Public Property depAddr As String
        Get
            Return depAddrValue
        End Get
        Set(ByVal value As String)
            depAddrValue = value
        End Set
    End Property

    ''' <summary>
    ''' 叫车场所经度
    ''' </summary>
    Private depLngValue As Double
    Public Property depLng As Double
        Get
            Return depLngValue
        End Get
        Set(ByVal value As Double)
            depLngValue = value
        End Set
    End Property

    '''<summary>
    '''叫车场所维度
    '''</summary>
    Private depLatValue As Double
    Public Property depLat As Double
        Get
            Return depLatValue
        End Get
        Set(ByVal value As Double)
            depLatValue = value
        End Set
    End Property

    ''' <summary>
    ''' 目的地
    ''' </summary>
    Private destAddrValue As String
    Public Property destAddr As String
        Get
            Return destAddrValue
        End Get
        Set(ByVal value As String)
            destAddrValue = value
        End Set
    End Property

    ''' <summary>
    ''' 乘客电话
    ''' </summary>
    Private callPhoneValue As String
    Public Property callPhone As String
        Get
            Return callPhoneValue
        End Get
        Set(ByVal value As String)
            callPhoneValue = value
        End Set
    End Property

    ''' <summary>
    ''' 叫车内容
    ''' </summary>
    Private callContentValue As String
    Public Property callContent As String
        Get
            Return callContentValue
        End Get
        Set(ByVal value As String)
            callContentValue = value
        End Set
    End Property

    ''' <summary>
    ''' 叫车类型
    ''' </summary>
    Private callTypeValue As EnumTaxiCallType
    Public Property callType As EnumTaxiCallType
        Get
            Return callTypeValue
        End Get
        Set(ByVal value As EnumTaxiCallType)
            callTypeValue = value
        End Set
    End Property

    ''' <summary>
    ''' 叫车时间
    ''' </summary>
    Private callDateValue As Date = Now
    Public Property callDate As Date
        Get
            Return callDateValue
        End Get
        Set(ByVal value As Date)
            callDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' 呼叫记录创建时间
    ''' </summary>
    Private createDateValue As Date = Now
    Public Property createDate As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' 叫车人位置信息来源表
    ''' </summary>
    Private callSrcValue As EnumAccessDeviceType
    Public Property callSrc As EnumAccessDeviceType
        Get
            Return callSrcValue
        End Get
        Set(ByVal value As EnumAccessDeviceType)
            callSrcValue = value
        End Set
    End Property

    ''' <summary>
    ''' 叫车点的经度(暂时为0)
    ''' </summary>
    Private callLngValue As Double
    Public Property callLng As Double
        Get
            Return callLngValue
        End Get
        Set(ByVal value As Double)
            callLngValue = value
        End Set
    End Property

    ''' <summary>
    ''' 叫车点的纬度
    ''' </summary>
    Private callLatValue As Double
    Public Property callLat As Double
        Get
            Return callLatValue
        End Get
        Set(ByVal value As Double)
            callLatValue = value
        End Set
    End Property

    ''' <summary>
    ''' 驾驶员叫车消费
    ''' </summary>
    Private xiaoFeiValue As Double
    Public Property xiaoFei As Double
        Get
            Return xiaoFeiValue
        End Get
        Set(ByVal value As Double)
            xiaoFeiValue = value
        End Set
    End Property

    ''' <summary>
    ''' 呼叫记录ID
    ''' </summary>
    Private callIDValue As Integer
    Public Property callID As Integer
        Get
            Return callIDValue
        End Get
        Set(ByVal value As Integer)
            callIDValue = value
        End Set
    End Property

    ''' <summary>
    ''' The Synchronized wrapper makes the table's own reads and writes thread-safe, but the Lists
    ''' stored in it are ordinary Lists held by reference. Keys are boxed UInt16 values, and
    ''' Hashtable compares boxed keys by type and value, so a boxed Integer 5 would not find the
    ''' UInt16 5. All three methods take UInt16, which keeps the keys matching.
    ''' </summary>
    Private DriverListSendedToHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Sub SaveDriverListSendedTo(ByVal callIndex As UInt16, ByVal tidList As List(Of String))
        ' Setting through the Hashtable indexer adds the entry or replaces it, so two saves for
        ' the same new index cannot both try to Add it.
        DriverListSendedToHash(callIndex) = tidList
    End Sub
    ''' <summary>
    ''' For an index that was never saved, the indexer returns Nothing, and the check skips it.
    ''' Remove drops only the first matching tid and does nothing if that tid is absent. The list is
    ''' the same object the caller saved, so the caller's list shrinks too, and the write-back
    ''' stores that same reference again.
    ''' </summary>
    Sub RemoveSendCallInfoToDriver(ByVal tid As String, ByVal callIndex As UInt16)
        Dim list As List(Of String) = DriverListSendedToHash(callIndex)
        If list IsNot Nothing Then
            list.Remove(tid)
            DriverListSendedToHash(callIndex) = list
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for an index that was never saved, so callers must check before using the
    ''' result. The list returned is the live stored one, so changes to it appear in later lookups.
    ''' </summary>
    Function GetTidListSendCalInfoToDriver(ByVal callIndex As UInt16) As List(Of String)
        Return DriverListSendedToHash(callIndex)
    End Function
    Private ackLockedObject As New Object
    ''' <summary>
    ''' The lock serializes only writes made through this method against each other. Direct sets of
    ''' isAcked, and all reads of it, bypass ackLockedObject.
    ''' </summary>
    Sub SetAcked(ByVal ack As EnumTaxiCallAckResult)
        SyncLock ackLockedObject
            isAcked = ack
        End SyncLock
    End Sub

    ''' <summary>
    ''' Nothing for a Date is Date.MinValue, but the constructor overwrites it with Now.
    ''' </summary>
    Private endTimeValue As Date = Nothing
    Public Property endTime As Date '行程结束时间
        Get
            Return endTimeValue
        End Get
        Set(ByVal value As Date)
            endTimeValue = value
        End Set
    End Property

    Private startTimeValue As Date = Nothing
    Public Property startTime As Date '行程开始时间
        Get
            Return startTimeValue
        End Get
        Set(ByVal value As Date)
            startTimeValue = value
        End Set
    End Property

    Private passengerTidValue As String
    Public Property passengerTid As String '司机总调应答时推送乘客的TaxiNumber
        Get
            Return passengerTidValue
        End Get
        Set(ByVal value As String)
            passengerTidValue = value
        End Set
    End Property
End Class
End Namespace

''' <summary>
''' A plain container of fare parameters in day and night pairs for the WF, Single, KT and Init
''' prices. It does no calculation, every Decimal starts at 0, and it is declared outside the Voice
''' namespace.
''' </summary>
Public Class ClassTaxiPricePara
    ''' <summary>
    ''' Defaults to the moment the instance is created.
    ''' </summary>
    Private paraBeginDateValue As DateTime = Now
    Public Property paraBeginDate As DateTime
        Get
            Return paraBeginDateValue
        End Get
        Set(ByVal value As DateTime)
            paraBeginDateValue = value
        End Set
    End Property

    Private dayWFPriceValue As Decimal
    Public Property dayWFPrice As Decimal
        Get
            Return dayWFPriceValue
        End Get
        Set(ByVal value As Decimal)
            dayWFPriceValue = value
        End Set
    End Property

    Private nightWFPriceValue As Decimal
    Public Property nightWFPrice As Decimal
        Get
            Return nightWFPriceValue
        End Get
        Set(ByVal value As Decimal)
            nightWFPriceValue = value
        End Set
    End Property

    Private daySinglePriceValue As Decimal
    Public Property daySinglePrice As Decimal
        Get
            Return daySinglePriceValue
        End Get
        Set(ByVal value As Decimal)
            daySinglePriceValue = value
        End Set
    End Property

    Private nightSinglePriceValue As Decimal
    Public Property nightSinglePrice As Decimal
        Get
            Return nightSinglePriceValue
        End Get
        Set(ByVal value As Decimal)
            nightSinglePriceValue = value
        End Set
    End Property

    Private daiKTPriceValue As Decimal
    ''' <summary>
    ''' dayKTPrice is stored in daiKTPriceValue, so renaming that private field leaves callers
    ''' unaffected, but renaming the property would break them.
    ''' </summary>
    Public Property dayKTPrice As Decimal
        Get
            Return daiKTPriceValue
        End Get
        Set(ByVal value As Decimal)
            daiKTPriceValue = value
        End Set
    End Property

    Private nightKTPriceValue As Decimal
    Public Property nightKTPrice As Decimal
        Get
            Return nightKTPriceValue
        End Get
        Set(ByVal value As Decimal)
            nightKTPriceValue = value
        End Set
    End Property

    Private dayInitPriceValue As Decimal
    ''' <summary>
    ''' datInitPrice is backed by dayInitPriceValue and is the day counterpart of nightInitPrice.
    ''' </summary>
    Public Property datInitPrice As Decimal
        Get
            Return dayInitPriceValue
        End Get
        Set(ByVal value As Decimal)
            dayInitPriceValue = value
        End Set
    End Property

    Private nightInitPriceValue As Decimal
    Public Property nightInitPrice As Decimal
        Get
            Return nightInitPriceValue
        End Get
        Set(ByVal value As Decimal)
            nightInitPriceValue = value
        End Set
    End Property

End Class
