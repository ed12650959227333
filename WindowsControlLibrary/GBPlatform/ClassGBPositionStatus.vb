' Converts between a 32-bit packed vehicle status word and a set of properties that each hold one
' flag. The first GetPositionStatus overload reads the word bit by bit, least significant first,
' and the parameterless overload rebuilds the word from the properties using the same positions.
' Single flags sit in bits 0–7 and 10–21. A two-bit load field occupies bits 8–9, and the talk
' flag sits alone in bit 31. Changing the order of assignments in either method shifts every later
' field, so the two methods must always be edited together. ToString and ToStringTrace render the
' same flags as text, but in a different order from the bit layout.
Namespace GBPlatform
Public Class ClassGBPositionStatus
#Region "公用事件和函数"
    ''' <summary>
    ''' Each field takes the bit at counter c, which advances by one after each read, so the order
    ''' of the assignments is the wire layout. Only bits 0–21 and 31 are read; bits 22–30 are
    ''' ignored. Returns True once every field is set. If an exception is thrown, it is logged and
    ''' the method returns False, and any fields assigned before the failure keep their new values.
    ''' </summary>
    Public Function GetPositionStatus(ByVal pssFlag As Long) As Boolean
        Try
            Dim c As Integer = 0
            With Me
                ' In VB the shift binds tighter than And, so each line yields 0 or 1 from bit c,
                ' which is then converted implicitly to the property's enum type. For example,
                ' pssFlag = 1 sets ACC状态 to 1 and every other read field to 0.
                .ACC状态 = pssFlag >> c And CByte(1)  '0：ACC关；1：ACC开 
                c += 1
                .定位状态 = pssFlag >> c And CByte(1)  '0：已定位；1：未定位 
                c += 1
                .纬向 = pssFlag >> c And CByte(1) '0：北纬；1：南纬 
                c += 1
                .经向 = pssFlag >> c And CByte(1) '0：东经；1：西经 
                c += 1
                .运营状态 = pssFlag >> c And CByte(1) '0：运营状态；1：停运状态 
                c += 1
                .经纬度加密状态 = pssFlag >> c And CByte(1) '0：经纬度未经加密；1：经纬度已经加密 
                c += 1
                .JingDi = pssFlag >> c And CByte(1)
                c += 1
                .JingDeng = pssFlag >> c And CByte(1)
                c += 1

                ' Bits 8 and 9 together form one two-bit load field, and the low bit is read
                ' first.
                Dim lowBit As Integer = pssFlag >> c And CByte(1)
                c += 1
                Dim highBit As Integer = pssFlag >> c And CByte(1)
                c += 1

                ' The two bits never overlap, so Xor acts as addition here and gives a value from
                ' 0 to 3. For example, pssFlag = &H301 has bits 0, 8 and 9 set, so 1*2 Xor 1 = 3
                ' selects 停转. A value of 2 matches no case and leaves LoadOnStatus at whatever it
                ' held before.
                Select Case (highBit * 2 Xor lowBit)
                    Case 0 '“00”：空车  
                        .LoadOnStatus = EnumLoadOnState.反转
                    Case 1 '“01”：半载  
                        .LoadOnStatus = EnumLoadOnState.正转
                    Case 3 '“11”：满载 
                        .LoadOnStatus = EnumLoadOnState.停转
                End Select
                ' c is now 10, so the oil, circuit and lock flags and the five door flags occupy
                ' bits 10–17, and the four satellite-system flags occupy bits 18–21.
                .油路状态 = pssFlag >> c And CByte(1) '0：车辆油路正常；1：车辆油路断开 
                c += 1
                .电路状态 = pssFlag >> c And CByte(1) '0：车辆电路正常；1：车辆电路断开 
                c += 1
                .车门锁状态 = pssFlag >> c And CByte(1) '车门状态标识,0表示车门解锁; 1表示车门加锁
                c += 1
                .前门状态 = pssFlag >> c And CByte(1) '0：车门加锁；1：车门解锁 
                c += 1
                .中门状态 = pssFlag >> c And CByte(1) '0：车门加锁；1：车门解锁 
                c += 1
                .后门状态 = pssFlag >> c And CByte(1) '0：车门加锁；1：车门解锁 
                c += 1
                .驾驶室门状态 = pssFlag >> c And CByte(1) '0：车门加锁；1：车门解锁 
                c += 1
                .自定义门状态 = pssFlag >> c And CByte(1) '0：车门加锁；1：车门解锁 
                c += 1
                .GpsStatus = pssFlag >> c And CByte(1)
                c += 1
                .BdGpsStatus = pssFlag >> c And CByte(1)
                c += 1
                .GLONASSStatus = pssFlag >> c And CByte(1)
                c += 1
                .GalileoStatus = pssFlag >> c And CByte(1)
                c += 1

                ' Jumps over bits 22–30, because the talk flag sits in the top bit, 31.
                c = 31
                .对讲状态 = pssFlag >> c And CByte(1)
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPositionStatus")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds the word with the decoder's bit positions by adding flag * 2 ^ c for each field.
    ''' The ^ operator yields a Double that is converted back to Long on each addition. The Long
    ''' accumulator holds bit 31 (2147483648) without overflow until the final conversion to
    ''' UInteger. If an exception occurs it is logged, and the bits accumulated so far are still
    ''' returned, because the Return sits after the Try block.
    ''' </summary>
    Public Function GetPositionStatus() As UInteger
        Dim c As Integer
        Dim GetPosition As Long = 0
        Try
            c = 0
            With Me
                ' Each property is expected to hold 0 or 1. A larger value would spill into
                ' neighbouring bits instead of staying in its own bit.
                GetPosition += (.ACC状态) * 2 ^ c '0：ACC关；1：ACC开 
                c += 1
                GetPosition += (.定位状态) * 2 ^ c '0：已定位；1：未定位 
                c += 1
                GetPosition += (.纬向) * 2 ^ c '0：北纬；1：南纬 
                c += 1
                GetPosition += (.经向) * 2 ^ c '0：东经；1：西经 
                c += 1
                GetPosition += (.运营状态) * 2 ^ c '0：运营状态；1：停运状态 
                c += 1
                GetPosition += (.经纬度加密状态) * 2 ^ c '0：经纬度未经加密；1：经纬度已经加密 
                c += 1
                GetPosition += (.JingDi) * 2 ^ c
                c += 1
                GetPosition += (.JingDeng) * 2 ^ c
                c += 1
                ' The load state covers two bits. 反转, 未知 and 否 leave both bits at 0, so 未知 and 否
                ' decode back as 反转. 正转 sets only bit 8 (value 1), and 停转 sets bits 8 and 9 (value
                ' 3), mirroring the decoder's cases.
                Select Case .LoadOnStatus
                    Case EnumLoadOnState.反转, EnumLoadOnState.未知, EnumLoadOnState.否
                        ' Adds nothing but still advances c past both load bits, so later fields
                        ' keep their positions.
                        c += 2
                    Case EnumLoadOnState.正转
                        GetPosition += (1) * 2 ^ c
                        c += 1
                        GetPosition += (0) * 2 ^ c
                        c += 1
                    Case EnumLoadOnState.停转
                        GetPosition += (1) * 2 ^ c
                        c += 1
                        GetPosition += (1) * 2 ^ c
                        c += 1
                End Select
                GetPosition += (.油路状态) * 2 ^ c '0：车辆油路正常；1：车辆油路断开 
                c += 1
                GetPosition += (.电路状态) * 2 ^ c '0：车辆电路正常；1：车辆电路断开 
                c += 1
                GetPosition += (.车门锁状态) * 2 ^ c '0：车门加锁；1：车门解锁
                c += 1
                GetPosition += (.前门状态) * 2 ^ c '0：车门加锁；1：车门解锁
                c += 1
                GetPosition += (.中门状态) * 2 ^ c '0：车门加锁；1：车门解锁
                c += 1
                GetPosition += (.后门状态) * 2 ^ c '0：车门加锁；1：车门解锁
                c += 1
                GetPosition += (.驾驶室门状态) * 2 ^ c '0：车门加锁；1：车门解锁
                c += 1
                GetPosition += (.自定义门状态) * 2 ^ c '0：车门加锁；1：车门解锁
                c += 1
                GetPosition += (.GpsStatus) * 2 ^ c
                c += 1
                GetPosition += (.BdGpsStatus) * 2 ^ c
                c += 1
                GetPosition += (.GLONASSStatus) * 2 ^ c
                c += 1
                GetPosition += (.GalileoStatus) * 2 ^ c
                c += 1

                ' Same jump as in the decoder: bits 22–30 stay 0 and the talk flag contributes
                ' 2^31.
                c = 31
                GetPosition += (.对讲状态) * 2 ^ c
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPositionStatus1")
        End Try
        ' With 0/1 field values the largest possible sum is below 2^32, so it fits the UInteger
        ' range.
        Return CType(GetPosition, UInteger)
    End Function
#End Region

#Region "公用属性"
    ''' <summary>
    ''' Every property in this region is a plain wrapper over its own private backing field with no
    ''' validation. Apart from LoadOnStatus, their numeric values are expected to be 0 or 1,
    ''' matching the single bits the encoder writes.
    ''' </summary>
    Private 对讲状态Value As EnumGBVoiceOpenStatus

    ''' <summary>
    ''' 对讲状态 
    ''' </summary>
    Public Property 对讲状态() As EnumGBVoiceOpenStatus
        Get
            Return 对讲状态Value
        End Get
        Set(ByVal value As EnumGBVoiceOpenStatus)
            对讲状态Value = value
        End Set
    End Property

    Private ACC状态Value As EnumGBACCStatus

    ''' <summary>
    ''' ACC状态 0：ACC关；1：ACC开
    ''' </summary>
    Public Property ACC状态() As EnumGBACCStatus
        Get
            Return ACC状态Value
        End Get
        Set(ByVal value As EnumGBACCStatus)
            ACC状态Value = value
        End Set
    End Property

    Private 定位状态Value As EnumGBPosStatus

    ''' <summary>
    ''' 定位状态 0：已定位；1：未定位 
    ''' </summary>
    Public Property 定位状态() As EnumGBPosStatus
        Get
            Return 定位状态Value
        End Get
        Set(ByVal value As EnumGBPosStatus)
            定位状态Value = value
        End Set
    End Property

    Private 纬向Value As EnumGBWeiduStatus

    ''' <summary>
    ''' 纬向 0：北纬；1：南纬 
    ''' </summary>
    Public Property 纬向() As EnumGBWeiduStatus
        Get
            Return 纬向Value
        End Get
        Set(ByVal value As EnumGBWeiduStatus)
            纬向Value = value
        End Set
    End Property

    Private 经向Value As EnumGBJingDuStatus

    ''' <summary>
    ''' 经向 0：东经；1：西经 
    ''' </summary>
    Public Property 经向() As EnumGBJingDuStatus
        Get
            Return 经向Value
        End Get
        Set(ByVal value As EnumGBJingDuStatus)
            经向Value = value
        End Set
    End Property

    Private 运营状态Value As EnumGBYunYingStatus

    ''' <summary>
    ''' 运营状态 0：运营状态；1：停运状态 
    ''' </summary>
    Public Property 运营状态() As EnumGBYunYingStatus
        Get
            Return 运营状态Value
        End Get
        Set(ByVal value As EnumGBYunYingStatus)
            运营状态Value = value
        End Set
    End Property

    Private 经纬度加密状态Value As EnumGBJingWeiEncryptStatus

    ''' <summary>
    ''' 经纬度加密状态 0：经纬度未经加密；1：经纬度已经加密 
    ''' </summary>
    Public Property 经纬度加密状态() As EnumGBJingWeiEncryptStatus
        Get
            Return 经纬度加密状态Value
        End Get
        Set(ByVal value As EnumGBJingWeiEncryptStatus)
            经纬度加密状态Value = value
        End Set
    End Property

    Private 油路状态Value As EnumGBYouLuStatus

    ''' <summary>
    ''' 油路状态 0：车辆油路正常；1：车辆油路断开 
    ''' </summary>
    Public Property 油路状态() As EnumGBYouLuStatus
        Get
            Return 油路状态Value
        End Get
        Set(ByVal value As EnumGBYouLuStatus)
            油路状态Value = value
        End Set
    End Property

    Private 电路状态Value As EnumGBDianLuStatus

    ''' <summary>
    ''' 电路状态 0：车辆电路正常；1：车辆电路断开 
    ''' </summary>
    Public Property 电路状态() As EnumGBDianLuStatus
        Get
            Return 电路状态Value
        End Get
        Set(ByVal value As EnumGBDianLuStatus)
            电路状态Value = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is named 车门状态Value but stores the 车门锁状态 property, which is bit 12 of the
    ''' status word.
    ''' </summary>
    Private 车门状态Value As EnumGBDoorLockStatus

    ''' <summary>
    ''' 车门状态 0：车门加锁；1：车门解锁
    ''' </summary>
    Public Property 车门锁状态() As EnumGBDoorLockStatus
        Get
            Return 车门状态Value
        End Get
        Set(ByVal value As EnumGBDoorLockStatus)
            车门状态Value = value
        End Set
    End Property

    ''' <summary>
    ''' The door flags and satellite flags reuse the EnumGBACCStatus type; only their 0/1 numeric
    ''' value matters to the encoder and decoder.
    ''' </summary>
    Private 前门状态Value As EnumGBACCStatus

    ''' <summary>
    ''' 前门状态 0：车门加锁；1：车门解锁 
    ''' </summary>
    Public Property 前门状态() As EnumGBACCStatus
        Get
            Return 前门状态Value
        End Get
        Set(ByVal value As EnumGBACCStatus)
            前门状态Value = value
        End Set
    End Property

    Private 中门状态Value As EnumGBACCStatus

    ''' <summary>
    ''' 中门状态 0：车门加锁；1：车门解锁 
    ''' </summary>
    Public Property 中门状态() As EnumGBACCStatus
        Get
            Return 中门状态Value
        End Get
        Set(ByVal value As EnumGBACCStatus)
            中门状态Value = value
        End Set
    End Property

    Private 后门状态Value As EnumGBACCStatus

    ''' <summary>
    ''' 后门状态 0：车门加锁；1：车门解锁 
    ''' </summary>
    Public Property 后门状态() As EnumGBACCStatus
        Get
            Return 后门状态Value
        End Get
        Set(ByVal value As EnumGBACCStatus)
            后门状态Value = value
        End Set
    End Property

    Private 驾驶室门状态Value As EnumGBACCStatus

    ''' <summary>
    ''' 驾驶室门状态 0：车门加锁；1：车门解锁 
    ''' </summary>
    Public Property 驾驶室门状态() As EnumGBACCStatus
        Get
            Return 驾驶室门状态Value
        End Get
        Set(ByVal value As EnumGBACCStatus)
            驾驶室门状态Value = value
        End Set
    End Property

    Private 自定义门状态Value As EnumGBACCStatus

    ''' <summary>
    ''' 自定义门状态 0：车门加锁；1：车门解锁 
    ''' </summary>
    Public Property 自定义门状态() As EnumGBACCStatus
        Get
            Return 自定义门状态Value
        End Get
        Set(ByVal value As EnumGBACCStatus)
            自定义门状态Value = value
        End Set
    End Property

    Private gpsStatusValue As EnumGBACCStatus

    ''' <summary>
    '''  GPS定位
    ''' </summary>
    Public Property GpsStatus() As EnumGBACCStatus
        Get
            Return Me.gpsStatusValue
        End Get
        Set(ByVal value As EnumGBACCStatus)
            Me.gpsStatusValue = value
        End Set
    End Property

    Private bdGpsStatusValue As EnumGBACCStatus

    ''' <summary>
    '''  北斗定位
    ''' </summary>
    Public Property BdGpsStatus() As EnumGBACCStatus
        Get
            Return Me.bdGpsStatusValue
        End Get
        Set(ByVal value As EnumGBACCStatus)
            Me.bdGpsStatusValue = value
        End Set
    End Property

    Private GLONASSStatusValue As EnumGBACCStatus

    ''' <summary>
    '''  GLONASS定位
    ''' </summary>
    Public Property GLONASSStatus() As EnumGBACCStatus
        Get
            Return Me.GLONASSStatusValue
        End Get
        Set(ByVal value As EnumGBACCStatus)
            Me.GLONASSStatusValue = value
        End Set
    End Property

    Private GalileoStatusValue As EnumGBACCStatus

    ''' <summary>
    '''  Galileo定位
    ''' </summary>
    Public Property GalileoStatus() As EnumGBACCStatus
        Get
            Return Me.GalileoStatusValue
        End Get
        Set(ByVal value As EnumGBACCStatus)
            Me.GalileoStatusValue = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other properties, LoadOnStatus is encoded in two bits (8 and 9) and appears in
    ''' neither ToString nor ToStringTrace.
    ''' </summary>
    Private loadOnStatusValue As EnumLoadOnState

    Public Property LoadOnStatus As EnumLoadOnState
        Get
            Return Me.loadOnStatusValue
        End Get
        Set(ByVal value As EnumLoadOnState)
            Me.loadOnStatusValue = value
        End Set
    End Property

    ''' <summary>
    ''' JingDi is bit 6 and JingDeng is bit 7 of the status word; ToStringTrace labels them 警笛状态 and
    ''' 警灯状态.
    ''' </summary>
    Private JingDiValue As EnumGBACCStatus

    Public Property JingDi() As EnumGBACCStatus
        Get
            Return JingDiValue
        End Get
        Set(ByVal value As EnumGBACCStatus)
            JingDiValue = value
        End Set
    End Property


    Private JingDengValue As EnumGBACCStatus

    Public Property JingDeng() As EnumGBACCStatus
        Get
            Return JingDengValue
        End Get
        Set(ByVal value As EnumGBACCStatus)
            JingDengValue = value
        End Set
    End Property
    ''' <summary>
    ''' Produces 21 comma-separated numbers in a fixed order that differs from the bit order (ACC,
    ''' door lock, circuit, positioning and so on). Any consumer that splits this string must rely
    ''' on this exact sequence rather than on bit positions.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return CByte(.ACC状态) & "," & CByte(.车门锁状态) & "," & CByte(.电路状态) & "," & CByte(.定位状态) & "," & CByte(.经纬度加密状态) & "," & CByte(.经向) & "," & CByte(.纬向) & "," & CByte(.油路状态) & "," & CByte(.运营状态) & "," & CByte(.JingDi) & "," & CByte(.JingDeng) & "," & CByte(.前门状态) & "," & CByte(.中门状态) & "," & CByte(.后门状态) & "," & CByte(.驾驶室门状态) & "," & CByte(.自定义门状态) & "," & CByte(.GpsStatus) & "," & CByte(.BdGpsStatus) & "," & CByte(.GLONASSStatus) & "," & CByte(.GalileoStatus) & "," & CByte(.对讲状态)
        End With
    End Function
    ''' <summary>
    ''' Builds a labelled, human-readable line with the same 21 fields in the same order as
    ''' ToString. String.Format renders each enum by name where one is defined and otherwise by its
    ''' number. If formatting throws, the exception is logged and String.Empty is returned.
    ''' </summary>
    Public Function ToStringTrace() As String
        Try
            With Me
                Dim _strFormat As String
                _strFormat = "ACC状态 {0},车门锁状态 {1},电路状态 {2},定位状态 {3},经纬度加密状态 {4},经向 {5},纬向 {6},油路状态 {7},运营状态 {8},警笛状态 {9},警灯状态 {10},.前门状态{11}, .中门状态{12}, .后门状态{13}, .驾驶室门状态{14}, .自定义门状态{15},.GpsStatus{16}, .BdGpsStatus{17}, .GLONASSStatus{18}, .GalileoStatus{19},对讲状态:{20}"
                Return String.Format(_strFormat, .ACC状态, .车门锁状态, .电路状态, .定位状态, .经纬度加密状态, .经向, .纬向, .油路状态, .运营状态, .JingDi, .JingDeng, .前门状态, .中门状态, .后门状态, .驾驶室门状态, .自定义门状态, .GpsStatus, .BdGpsStatus, .GLONASSStatus, .GalileoStatus, .对讲状态)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ToStringTrace")
        End Try
        Return String.Empty
    End Function
#End Region


End Class

End Namespace
