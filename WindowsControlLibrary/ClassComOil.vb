''' <summary>
''' Holds one tank configuration that mirrors the ComOil columns, and converts it to and from
''' comma-separated text. ToString writes the seven values with no prefix, while FromStr reads them
''' starting at index j (3 by default). Text produced by ToString must therefore be parsed with j =
''' 0. remainLen is derived from two stored values on each read.
''' </summary>
Public Class ClassComOil
    ''' <summary>
    ''' Not part of the text form, so ToString ignores it and FromStr leaves it unchanged.
    ''' </summary>
    Private dbOprStateValue As EnumDatabaseOprState '是否是持久化到数据库的
    Public Property DbOprState() As EnumDatabaseOprState
        Get
            Return dbOprStateValue
        End Get
        Set(ByVal value As EnumDatabaseOprState)
            dbOprStateValue = value
        End Set
    End Property

    Private isEnableValue As Boolean 'isEnable 
    Public Property isEnable() As Boolean
        Get
            Return isEnableValue
        End Get
        Set(ByVal value As Boolean)
            isEnableValue = value
        End Set
    End Property

    Private isRollValue As Boolean 'isRoll 
    Public Property isRoll() As Boolean
        Get
            Return isRollValue
        End Get
        Set(ByVal value As Boolean)
            isRollValue = value
        End Set
    End Property


    ''' <summary>
    ''' The tank height that the sensor does not cover, for example 60 − 50 = 10. It is the same
    ''' offset BatchOilCompute adds for a rectangular tank.
    ''' </summary>
    Public ReadOnly Property remainLen As Single
        Get
            Return oilBoxHeight - oilSensorLen
        End Get
    End Property
    Private oilSensorLenValue As Single 'oilSensorLen 传感器长度
    Public Property oilSensorLen() As Single
        Get
            Return oilSensorLenValue
        End Get
        Set(ByVal value As Single)
            oilSensorLenValue = value
        End Set
    End Property

    Private oilBoxHeightValue As Single 'oilBoxHeight (油箱的高度)
    Public Property oilBoxHeight() As Single
        Get
            Return oilBoxHeightValue
        End Get
        Set(ByVal value As Single)
            oilBoxHeightValue = value
        End Set
    End Property

    Private fullOilValue As Integer 'fullOil (满油量)
    Public Property fullOil() As Integer
        Get
            Return fullOilValue
        End Get
        Set(ByVal value As Integer)
            fullOilValue = value
        End Set
    End Property

    Private comTypeValue As Integer 'ComType (串口通信类型)
    Public Property ComType() As Integer
        Get
            Return comTypeValue
        End Get
        Set(ByVal value As Integer)
            comTypeValue = value
        End Set
    End Property

    Private vsnValue As Integer 'Vsn 
    Public Property Vsn() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Field order is Vsn, isEnable, isRoll, fullOil, oilBoxHeight, oilSensorLen, ComType, with
        ' booleans written as bytes. Fractional numbers are formatted with the invariant culture,
        ' and FromStr parses them the same way.
        Return Vsn & "," & ConvertBooleanToByte(isEnable) & "," & ConvertBooleanToByte(isRoll) & "," & _
          fullOil & "," & oilBoxHeight.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
          oilSensorLen.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & ComType
    End Function
    ''' <summary>
    ''' Splits on commas and delegates to the array overload. A Nothing recStr throws
    ''' NullReferenceException here, outside that overload's Try.
    ''' </summary>
    Function FromStr(ByVal recStr As String, Optional ByVal j As Integer = 3) As Boolean
        Return FromStr(recStr.Split(","), j)
    End Function
    ''' <summary>
    ''' 从字符串中获得数据
    ''' </summary>
    ''' <param name="myStr">从第三个开始</param>
    Function FromStr(ByVal myStr() As String, Optional ByVal j As Integer = 3) As Boolean
        ' Fields are assigned one by one, so a parse failure part-way through leaves the earlier
        ' fields already changed while the method returns False.
        Try
            ' Seven fields are needed from index j onward. With the default j = 3 the array needs
            ' at least 10 items, read from indexes 3 to 9, and any further items are ignored.
            If myStr.Length < 7 + j Then
                Return False
            End If
            With Me
                .Vsn = CInt(myStr(j)) : j += 1
                .isEnable = ConvertByteToBoolean(CByte(myStr(j))) : j += 1
                .isRoll = ConvertByteToBoolean(CByte(myStr(j))) : j += 1
                .fullOil = CInt(myStr(j)) : j += 1
                .oilBoxHeight = Single.Parse(myStr(j), System.Globalization.CultureInfo.InvariantCulture) : j += 1
                .oilSensorLen = Single.Parse(myStr(j), System.Globalization.CultureInfo.InvariantCulture) : j += 1
                .ComType = CInt(myStr(j))
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ComOil_FromStr")
        End Try
        Return False
    End Function
End Class
