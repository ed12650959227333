''' <summary>
''' Keeps an in-memory table of fuel tank settings per terminal, keyed by terminal ID, and turns a
''' sensor reading into the fraction of the tank that is full. A ReadOilTerminalConfig overload has
''' to run before BatchOilCompute can find a terminal. The parameterless overload rebuilds the whole
''' table from the enabled ComOil rows joined to Vehicle, and the vsn overload adds or replaces only
''' that vehicle's terminals. BatchOilCompute looks the terminal up through IsContainsOilTerminal
''' and then applies either a rectangular model or a horizontal-cylinder model. Every method shares
''' the one synchronized Hashtable.
''' </summary>
Public Class ClassCR6061OilManager
    ''' <summary>
    ''' Maps a terminal ID string to its ClassOilTerminal. Hashtable.Synchronized serializes each
    ''' Add, Remove and indexer call, so loads and lookups may come from different threads.
    ''' </summary>
    Private oilTerminalList As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private DatabaseConnectionString As String
    ''' <summary>
    ''' Returns -1 when the terminal is unknown or an exception is raised. Otherwise it returns the
    ''' level divided by the tank's size: by height for a rectangular tank, or by circular
    ''' cross-section area for a cylinder.
    ''' </summary>
    Public Function BatchOilCompute(ByVal oilValue As Single, ByVal tid As String) As Single
        Try
            Dim ot As ClassOilTerminal = IsContainsOilTerminal(tid)
            If ot Is Nothing Then
                Return -1
            End If
            ' oilPer is the reading per unit of sensor length, so dividing by it and then by 100
            ' gives oilValue * sensorLen. With sensorLen 50 and oilValue 0.5 this is 0.5 / 0.0002
            ' / 100 = 25.
            Dim oilPer As Single = 1 / (ot.sensorLen * 100)
            ' The radius is chosen so that 1000 * π * r² * oilBoxHeight equals fullOil. Only the
            ' cylindrical branch uses it, but it is computed on every call.
            Dim round_r As Single = Math.Sqrt(ot.fullOil / (Math.PI * ot.oilBoxHeight * 10)) / 10
            ' With oilBoxHeight 60 and sensorLen 50 this offset is 10, so a reading of 0 maps to a
            ' level of 10.
            Dim oilsensorLen As Single = ot.oilBoxHeight - ot.sensorLen '传感器最初的位置

            Dim oPercent As Single
            ' Continuing the example, the level is 25 + 10 = 35, and the rectangular branch
            ' returns 35 / 60 ≈ 0.583.
            Dim oilSensorLenValue As Single = oilValue / oilPer / 100 + oilsensorLen '传感器高度
            If ot.isRoll Then '是圆柱体
                ' For a cylinder the tank height is the diameter 2r, so the uncovered offset is
                ' recomputed from 2r instead of from oilBoxHeight.
                oilsensorLen = 2 * round_r - ot.sensorLen
                oilSensorLenValue = oilValue / oilPer / 100 + oilsensorLen
                ' This is the area of a circular segment filled to height h: r²·acos(1 − h/r) − (r
                ' − h)·√((2r − h)·h). At h = r the acos term is π/2 and the second term is 0,
                ' giving half the circle. A level outside 0..2r makes acos or the square root NaN.
                Dim S As Single = CSng(Math.Acos(1 - oilSensorLenValue / round_r) * Math.Pow(round_r, 2) - (round_r - oilSensorLenValue) * Math.Sqrt((2 * round_r - oilSensorLenValue) * oilSensorLenValue))
                ' Dividing by the full circle area πr² gives the filled fraction, for example 0.5
                ' when the level equals r.
                oPercent = CSng((S / (Math.PI * Math.Pow(round_r, 2))))

            Else
                ' In a rectangular tank the volume is proportional to the level, so the fraction
                ' is just level over height.
                oPercent = oilSensorLenValue / ot.oilBoxHeight
            End If
            ' NaN and infinite results from degenerate settings, such as a zero oilBoxHeight or a
            ' level outside the circle, are returned as 0 rather than passed on.
            If Single.IsNaN(oPercent) Then
                oPercent = 0
            End If
            If Single.IsNegativeInfinity(oPercent) Then
                oPercent = 0
            End If
            If Single.IsPositiveInfinity(oPercent) Then
                oPercent = 0
            End If
            Return oPercent
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchOilCompute")
        End Try
        Return -1
    End Function

    Sub New(ByVal dbStr As String)
        ' Only stores the connection string. The terminal table stays empty until a
        ' ReadOilTerminalConfig call fills it.
        DatabaseConnectionString = dbStr
    End Sub

    ''' <summary>
    ''' 读取油耗配置
    ''' </summary>
    Sub ReadOilTerminalConfig()
        ' This is a full reload and the table is cleared once the query has run. While rows load,
        ' lookups find nothing and BatchOilCompute returns -1 for those terminals. A database that
        ' cannot be reached leaves the table as it was.
        Try
            Using sCN As New SqlClient.SqlConnection(DatabaseConnectionString)
                sCN.Open()
                ' The ON clause also requires isEnable 'true', so disabled configurations and
                ' vehicles without a ComOil row never enter the table. Each row pairs a vehicle's
                ' TerminalID with its tank settings.
                Dim mySelectQuery As String = "SELECT Vehicle.TerminalID, ComOil.vsn, ComOil.comType, ComOil.fullOil, ComOil.oilBoxHeight, ComOil.oilSensorLen, " & _
                                               " ComOil.isRoll, ComOil.isEnable FROM  ComOil INNER JOIN Vehicle ON ComOil.vsn = Vehicle.VehicleSN" & _
                                               " and ComOil.isEnable='true'"
                Dim reader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sCN, mySelectQuery, "ReadOilTerminalConfig")
                ' When ModuleSql.SqlGetReader gives Nothing, the sub ends here, so the Clear below
                ' is skipped and the table stays as it was.
                If reader Is Nothing Then Exit Sub
                oilTerminalList.Clear()
                While (reader.Read())
                    Try
                        Dim ot As New ClassOilTerminal()
                        With ot
                            .isOilEnable = ConvertByteToBoolean(CByte(reader("isEnable")))
                            ' These assignments rely on implicit conversion of the column values.
                            ' A value that cannot convert throws, and the inner Catch logs and
                            ' skips just that row.
                            .isRoll = reader("isRoll")
                            .fullOil = reader("fullOil")
                            .oilBoxHeight = reader("oilBoxHeight")
                            .sensorLen = reader("oilSensorLen")
                            .comType = reader("comType")
                            .tid = reader("TerminalID")
                            .VSN = reader("vsn")
                        End With
                        ' Hashtable.Add throws on a TerminalID that is already loaded. When two
                        ' rows share a terminal, the first is kept and the later one is logged.
                        oilTerminalList.Add(ot.tid, ot)
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadOilTerminalConfig1")
                    End Try
                End While
            End Using
            My.Application.Log.WriteEntry("油耗配置读取完成")
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadOilTerminalConfig")
        End Try
    End Sub


    ''' <summary>
    ''' 读取油耗配置
    ''' </summary>
    Sub ReadOilTerminalConfig(vsn As Integer)
        ' Refreshes only one vehicle's terminals and does not clear the table, so other terminals
        ' stay usable throughout. A vehicle whose configuration is now disabled or gone returns no
        ' rows, and its existing entry stays as it was.
        Try
            Using sCN As New SqlClient.SqlConnection(DatabaseConnectionString)
                sCN.Open()
                Dim mySelectQuery As String = "SELECT Vehicle.TerminalID, ComOil.vsn, ComOil.comType, ComOil.fullOil, ComOil.oilBoxHeight, ComOil.oilSensorLen, " & _
                                             "ComOil.isRoll ,ComOil.isEnable FROM  ComOil INNER JOIN Vehicle ON ComOil.vsn = Vehicle.VehicleSN" & _
                                             " where ComOil.isEnable='true' and  ComOil.vsn=" & vsn
                Dim reader As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sCN, mySelectQuery, "ReadOilTerminalConfig")
                While (reader.Read())
                    Try
                        Dim ot As New ClassOilTerminal()
                        With ot
                            .isOilEnable = ConvertByteToBoolean(CByte(reader("isEnable")))
                            ' Unlike the full reload, each column is converted explicitly. A
                            ' failed conversion drops only the current row.
                            .isRoll = ConvertByteToBoolean(CByte(reader("isRoll")))
                            .fullOil = CInt(reader("fullOil"))
                            .oilBoxHeight = CSng(reader("oilBoxHeight"))
                            .sensorLen = CSng(reader("oilSensorLen"))
                            .comType = CInt(reader("comType"))
                            .tid = CStr(reader("TerminalID"))
                            .VSN = CInt(reader("vsn"))
                        End With
                        ' An existing terminal is replaced in place and a new one is added, so
                        ' calling this again for the same vehicle replaces entries instead of
                        ' raising a duplicate-key error.
                        Dim ot2 As ClassOilTerminal = IsContainsOilTerminal(ot.tid)
                        If ot2 Is Nothing Then
                            oilTerminalList.Add(ot.tid, ot)
                        Else
                            oilTerminalList.Item(ot.tid) = ot
                        End If
                    Catch ex As Exception
                        My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadOilTerminalConfig2")
                    End Try
                End While
            End Using
            My.Application.Log.WriteEntry("油耗配置读取完成")
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadOilTerminalConfig3")
        End Try
    End Sub
    ''' <summary>
    ''' 是否包含该终端
    ''' </summary>
    Function IsContainsOilTerminal(ByVal tid As String) As ClassOilTerminal
        Try
            ' A Nothing tid makes ContainsKey throw ArgumentNullException. That is logged and
            ' answered with Nothing, the same result as an unknown terminal.
            If oilTerminalList.ContainsKey(tid) Then
                Return oilTerminalList.Item(tid)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsOilTerminal")
        End Try
        Return Nothing
    End Function
End Class
''' <summary>
''' Holds one terminal's tank settings as loaded by ReadOilTerminalConfig. BatchOilCompute reads
''' sensorLen, oilBoxHeight, fullOil and isRoll from it.
''' </summary>
Public Class ClassOilTerminal
    Private comTypeValue As Integer '串口通信类型
    Public Property comType() As Integer
        Get
            Return comTypeValue
        End Get
        Set(ByVal value As Integer)
            comTypeValue = value
        End Set
    End Property

    Private sensorLenValue As Single '传感器的长度
    Public Property sensorLen() As Single
        Get
            Return sensorLenValue
        End Get
        Set(ByVal value As Single)
            sensorLenValue = value
        End Set
    End Property

    Private oilBoxHeightValue As Single '油箱的高度
    Public Property oilBoxHeight() As Single
        Get
            Return oilBoxHeightValue
        End Get
        Set(ByVal value As Single)
            oilBoxHeightValue = value
        End Set
    End Property

    Private fullOilValue As Integer '满油量
    Public Property fullOil() As Integer
        Get
            Return fullOilValue
        End Get
        Set(ByVal value As Integer)
            fullOilValue = value
        End Set
    End Property

    Private isRollValue As Boolean '是否是圆柱体
    Public Property isRoll() As Boolean
        Get
            Return isRollValue
        End Get
        Set(ByVal value As Boolean)
            isRollValue = value
        End Set
    End Property

    Private isOilEnableValue As Boolean '油耗是否启用
    Public Property isOilEnable() As Boolean
        Get
            Return isOilEnableValue
        End Get
        Set(ByVal value As Boolean)
            isOilEnableValue = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from ComOil.vsn, which the loading queries match to Vehicle.VehicleSN.
    ''' </summary>
    Private vsnValue As Integer
    Public Property VSN() As Integer
        Get
            Return vsnValue
        End Get
        Set(ByVal value As Integer)
            vsnValue = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the key of the terminal in oilTerminalList.
    ''' </summary>
    Private tidValue As String '终端ID
    Public Property tid() As String
        Get
            Return tidValue
        End Get
        Set(ByVal value As String)
            tidValue = value
        End Set
    End Property
End Class
