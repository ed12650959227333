Imports System.Data.SqlClient

''' <summary>
''' Keeps an in-memory cache of ClassVehicleInfo objects keyed by Vsn and builds SQL text against
''' Vehicle, _Grouping, GroupInfo and UserInfo to read, add, change and delete vehicles. Most
''' operations come in pairs: one takes a connection string, opens its own SqlConnection in a Using
''' block and delegates to the overload that takes an already open SqlConnection. Failures are
''' logged through My.Application.Log at Critical level and turned into Nothing or -1, so callers
''' check the return value instead of catching exceptions.
''' </summary>
<Serializable()> Public Class ClassVehicleInfoManager
    '°²×°ÊÇ°´ÕÕÈ«¹«Ë¾Ê§Ð§ÈÕÆÚÀ´Ëã

    Private vehicleInfoList As Hashtable
    ''' <summary>
    ''' SQL fragment appended to the list queries when isContainsOverDate is False. It starts with "
    ''' and", so it must follow a WHERE clause and come before the ORDER BY. It keeps enabled
    ''' vehicles whose EndServerTime is still ahead by whole days, or whose EndServerTime and
    ''' RegisterTime fall on the same day. Example: end date tomorrow gives datediff(day, tomorrow,
    ''' today) = -1, which is below 0 and passes; end date yesterday gives 1 and fails unless the
    ''' vehicle was registered on that same day.
    ''' </summary>
    Private vehicleAddtional As String
    Public Sub New()
        ' The Synchronized wrapper makes single Add, Remove and Item calls thread-safe, but
        ' enumeration is not covered. That is why the scan methods and InitVehicleList take
        ' SyncLock on SyncRoot while walking the table.
        vehicleInfoList = Hashtable.Synchronized(New Hashtable)
        vehicleAddtional = " and  vehicle.vehicleenablestate='true' and (datediff(day,vehicle.EndServerTime,GETDATE())<0  or datediff(day,vehicle.EndServerTime,vehicle.RegisterTime)=0 ) "
    End Sub

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' literal, for example O'Neil
    ''' becomes O''Neil. Nothing is passed through and concatenates as empty text. The % and _
    ''' characters are left alone, so in the LIKE queries they still act as wildcards.
    ''' </summary>
    Private Shared Function SqlEscape(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Builds a new list from the cached values each time it is called. The order follows Hashtable
    ''' enumeration, not Vsn or insertion order. Adding to or removing from the cache later does not
    ''' change a list already returned.
    ''' </summary>
    Public Function GetVehicleInfoList() As List(Of ClassVehicleInfo)
        GetVehicleInfoList = New List(Of ClassVehicleInfo)
        Dim de As DictionaryEntry
        Dim myEnumerator As IDictionaryEnumerator = vehicleInfoList.GetEnumerator()
        While myEnumerator.MoveNext()
            de = myEnumerator.Current
            GetVehicleInfoList.Add(de.Value)
        End While
    End Function

    ''' <summary>
    ''' Returns the cache table itself, not a copy, so any Add, Remove or Clear done by the caller
    ''' changes what every lookup in this class sees.
    ''' </summary>
    Public Function GetVehicleInfoHash() As Hashtable
        GetVehicleInfoHash = vehicleInfoList
    End Function

    Public Function GetVehicleInfoCount() As Integer
        Return vehicleInfoList.Count
    End Function

    '½«Ö¸¶¨³µÁ¾´Óhash±íÖÐÕÒ³ö£»
    Public Sub Remove(ByVal v As ClassVehicleInfo)
        ' Hashtable.Remove on an absent key is already a no-op, so the ContainsKey test only skips
        ' that call. A Nothing argument throws on v.Vsn, and that exception is not caught here.
        If vehicleInfoList.ContainsKey(v.Vsn) Then
            vehicleInfoList.Remove(v.Vsn)
        End If
    End Sub

    '½«Ö¸¶¨³µÁ¾´Óhash±íÖÐÕÒ³ö£»
    Public Sub Remove(ByVal vsn As Integer)
        ' Keys are boxed Integers, so only an Integer key equal to vsn matches. The cache is
        ' filled only with Integer Vsn keys, so this overload removes the same entries as the
        ' ClassVehicleInfo overload.
        If vehicleInfoList.ContainsKey(vsn) Then
            vehicleInfoList.Remove(vsn)
        End If
    End Sub

    '»ñÈ¡³ öËùÓÐÒÑ°ó¶¨Ê¹ÓÃÆÚ»ò»¹ÔÚÊ¹ÓÃµÄ³µÁ¾£»

    Public Function GetRegisterVehicleInAccountByContactUser(ByVal dbStr As String,
                                                             ByVal companyId As String,
                                                             ByVal vno As String) As List(Of ClassVehicleInfo)
        ' The Using block closes the connection even when the inner call returns. An open failure
        ' is logged and yields Nothing, while a successful query with no matches yields an empty
        ' list, so callers can tell the two cases apart.
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetRegisterVehicleInAccountByContactUser(conn, companyId, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRegisterVehicleInAccountByContactUser")
        End Try
        Return Nothing
    End Function

    Public Function GetRegisterVehicleInAccountByContactUser(ByVal sqlConn As SqlConnection,
                                                             ByVal companyID As String,
                                                             ByVal vno As String) As List(Of ClassVehicleInfo)
        Try
            ' Selects distinct vehicles grouped under any center whose UserInfo row has
            ' ContactUser equal to companyID and whose VehicleNO contains the trimmed vno.
            ' Example: vno " A12 " becomes LIKE '%A12%'. An empty vno gives '%%', which matches
            ' every non-null VehicleNO. The expiry fragment is not appended, so disabled and
            ' expired vehicles are included.
            Dim str As String = "SELECT " & " distinct  " & " Vehicle.* " _
                                & " FROM         Vehicle " _
                                & "INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN " _
                                & "INNER JOIN  UserInfo ON _Grouping.CenterSN = UserInfo.Centersn " _
                                & " where UserInfo.ContactUser='" & SqlEscape(companyID) & "'  and vehicle.VehicleNO like '%" & SqlEscape(Trim(vno)) & "%'"


            ' The reader is disposed by the Using block even on the early Return. The method name
            ' is passed as the third argument of SqlGetReader.
            Using mysdr As SqlDataReader = SqlGetReader(sqlConn, str, "GetRegisterVehicleInAccountByContactUser")
                Dim vehicleInfo As ClassVehicleInfo
                Dim vehicleList As New List(Of ClassVehicleInfo)
                While mysdr.Read
                    ' False means the group columns are not read, which matches this query since
                    ' it selects only Vehicle columns. A row that cannot be turned into a
                    ' ClassVehicleInfo comes back as Nothing and is skipped, so the list holds
                    ' only parsed rows.
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, False)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While
                Return vehicleList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRegisterVehicleInAccountByContactUser")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the query overload below and returns Nothing if opening or
    ''' querying throws.
    ''' </summary>
    Public Function GetUnRegisterVehicleInAccountForTaxiCall(ByVal dbStr As String,
                                                             ByVal centersn As Integer,
                                                             ByVal companyId As String,
                                                             ByVal startTime As Date,
                                                             ByVal endTime As Date) As List(Of ClassVehicleInfo)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetUnRegisterVehicleInAccountForTaxiCall(conn, centersn, companyId, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnRegisterVehicleInAccountForTaxiCall")
        End Try
        Return Nothing
    End Function


    Public Function GetUnRegisterVehicleInAccountForTaxiCall(ByVal sqlConn As SqlConnection,
                                                             ByVal centersn As Integer,
                                                             ByVal companyId As String,
                                                             ByVal startTime As Date,
                                                             ByVal endTime As Date) As List(Of ClassVehicleInfo)

        Try
            ' The inner query p collects distinct ackTid values from TaxiDriverAckInfo rows that
            ' match a TaxiVoiceCallMsg row on phone, callID and companyID, for this companyId,
            ' with callDate between startTime and endTime inclusive, callSrc = 1 and isAcked = 1.
            ' Each tid is matched to a vehicle by its last 12 characters; for a 14-character
            ' ackTid, RIGHT(...,12) drops the first two. The NOT IN part removes tids acknowledged
            ' in the same window by createDate that match a vehicle grouped under centersn.
            ' SUBSTRING(x, LEN(x)-11, 12) selects the same last 12 characters, for example start 3
            ' for a length of 14. centersn is an Integer, so only a number is placed in the IN
            ' list.
            Dim str As String = ("SELECT     vehicle.*  " &
                        "FROM         (SELECT DISTINCT TaxiDriverAckInfo.ackTid AS tid " &
                        "                      FROM          TaxiVoiceCallMsg INNER JOIN " &
                        "                                             TaxiDriverAckInfo ON TaxiVoiceCallMsg.callPhone = TaxiDriverAckInfo.callPhoneNum AND TaxiVoiceCallMsg.callID = TaxiDriverAckInfo.callId AND  " &
                        "                              TaxiVoiceCallMsg.companyID = TaxiDriverAckInfo.companyID " &
                        "                      WHERE      (TaxiVoiceCallMsg.companyID = '" & SqlEscape(companyId) & "') AND (TaxiVoiceCallMsg.callDate >= '" & ToSqlDateText(startTime) & "') AND " &
                        "                              (TaxiVoiceCallMsg.callDate <= '" & ToSqlDateText(endTime) & "') AND (TaxiVoiceCallMsg.callSrc = 1) AND (TaxiVoiceCallMsg.isAcked = 1)) AS p INNER JOIN " &
                         "                      Vehicle ON right(p.tid,12) = Vehicle.TerminalID " &
                          "WHERE     (p.tid NOT IN " &
                                           "(SELECT DISTINCT TaxiDriverAckInfo_1.ackTid AS tid " &
                                           "                           FROM          _Grouping INNER JOIN " &
                                           "                                                      Vehicle AS Vehicle_1 ON _Grouping.VehicleSN = Vehicle_1.VehicleSN INNER JOIN " &
                                           "                                                      TaxiDriverAckInfo AS TaxiDriverAckInfo_1 ON Vehicle_1.TerminalID = SUBSTRING(TaxiDriverAckInfo_1.ackTid,  " &
                                           "                                                       LEN(TaxiDriverAckInfo_1.ackTid) - 11, 12) " &
                                           "                           WHERE      (TaxiDriverAckInfo_1.createDate >= '" & ToSqlDateText(startTime) & "') AND (TaxiDriverAckInfo_1.createDate <= '" & ToSqlDateText(endTime) & "') AND  " &
                                           "                                                      (_Grouping.CenterSN IN (" & centersn & "))))")
            ' The list is declared outside the reader's Using so that it can be returned after the
            ' reader has been disposed.
            Dim vehicleList As New List(Of ClassVehicleInfo)
            Dim vehicleInfo As ClassVehicleInfo
            Using reader As SqlDataReader = SqlGetReader(sqlConn, str, "GetUnRegisterVehicleInAccountForTaxiCall")
                While reader.Read
                    vehicleInfo = GetVehicleInfoFromReader(reader, False)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While
            End Using
            Return vehicleList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnRegisterVehicleInAccountForTaxiCall")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Wrapper that owns the connection; Nothing means the open or the query failed.
    ''' </summary>
    Public Function GetAllUnRegisterVehicles(ByVal dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetAllUnRegisterVehicles(conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnRegisterVehicles")
        End Try
        Return Nothing
    End Function

    Public Function GetAllUnRegisterVehicles(ByVal sqlConn As SqlConnection) As List(Of ClassVehicleInfo)
        Try
            ' Returns vehicles whose VehicleSN has no row in _grouping, that is vehicles not
            ' assigned to any center or group, whether or not they are enabled or expired.
            Dim str As String = "select * from vehicle where vehiclesn not in " & _
                                " (select vehiclesn from _grouping) "

            Using mysdr As SqlDataReader = SqlGetReader(sqlConn, str, "GetAllUnRegisterVehicles")

                Dim vehicleInfo As ClassVehicleInfo
                Dim vehicleList As New List(Of ClassVehicleInfo)
                While mysdr.Read
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, False)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While
                Return vehicleList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUnRegisterVehicles")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Adds a vehicle row for a terminal and reports success as a Boolean. A terminal id that is
    ''' blank or only spaces returns False before any database work; VB Trim turns Nothing into an
    ''' empty string, so Nothing also returns False. syID and xyID are converted to text with CStr
    ''' and handed to GetExtOwnerPhone1 along with several empty strings.
    ''' </summary>
    Public Function InsertNewVehicleGB(ByVal myTerminalid As String, ByVal vno As String, _
                                       ByVal simNo As String, ByVal carColor As UShort, ByVal manuId As String, ByVal syID As Integer, ByVal xyID As Integer, ByVal terminalModel As String, ByVal dbStr As String) As Boolean
        Try
            If Trim(myTerminalid).Length = 0 Then
                Return False
            End If

            Using vehicle As ClassVehicleInfo = New ClassVehicleInfo()
                ' A temporary ClassVehicleInfo is used only to format the owner text.
                ' GetVehicleInfoFromReader later splits Owner on '*' into Owner, BaoXian,
                ' CarModel, CarColor and MemoInfo, so the layout GetExtOwner produces decides what
                ' those fields return when the row is read back.
                Dim ownername As String = vehicle.GetExtOwner("", False, GBPlatform.EnumGBVehicleType.其他车辆, CType(carColor, EnumCarColor), "")
                Dim phone As String = vehicle.GetExtOwnerPhone1(EnumSex.男, CStr(syID), CStr(xyID), "", "", "", "")
                Using conn As SqlConnection = New SqlConnection(dbStr)
                    conn.Open()
                    ' Column values: ProductModel takes terminalModel, Owner takes the formatted
                    ' owner text and OwnerPhone1 the formatted phone. The other descriptive
                    ' columns get 1, QueryPWD gets 111111, and VehicleEnableState gets 1.
                    ' RegisterTime is Now and EndServerTime is exactly one year later, both
                    ' written with the current culture's date text. With those dates the row
                    ' passes the expiry fragment until the anniversary.
                    Dim str As String = "INSERT INTO Vehicle   (TerminalId, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, " _
                                & "Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, OwnerPhone2, OwnerPhone3, RegisterTime, EndServerTime, ServerCharge, " _
                                & "QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState) " _
                                & "VALUES  ('" & SqlEscape(myTerminalid) & "','" & SqlEscape(terminalModel) & "','" & SqlEscape(simNo) & "','" & SqlEscape(vno) & "',1,1,'" _
                                & ownername & "',1,1,'" & phone & "',1,1,'" & Now & "','" _
                             & DateAdd(DateInterval.Year, 1, Now) & "',1,111111,1,1,1,1)"

                    ' Only a count above zero is treated as success. Zero or any other value falls
                    ' through to the False return below.
                    Dim t As Integer = SqlExecuteNonQuery(conn, str)
                    ownername = Nothing
                    phone = Nothing
                    str = Nothing
                    If t > 0 Then
                        Return True
                    End If
                End Using
            End Using
            ' Reached when the insert reports no rows.
            Return False
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertNewVehicle")
        Finally

        End Try
        ' Reached only after an exception has been logged.
        Return False

    End Function
    '²åÈë×â³µÐÅÏ¢ £»ÓÃÓÚ×â³µµÄÁÙÊ±×¢²á
    Public Sub InsertNewVehicle(ByVal myTerminalid As String, ByVal vno As String, ByVal simNo As String, ByVal dbStr As String)
        ' Opens its own connection and delegates. Because this is a Sub, a failure is only logged
        ' and the caller gets no signal.
        Try

            Using myConn As SqlConnection = New SqlConnection(dbStr)
                myConn.Open()
                InsertNewVehicle(myTerminalid, vno, simNo, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertNewVehicle")
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Inserts a minimal vehicle row on a connection the caller already holds. The blank-id check
    ''' is repeated here because callers may use this overload directly.
    ''' </summary>
    Public Sub InsertNewVehicle(ByVal myTerminalid As String, ByVal vno As String, ByVal simNo As String, ByVal myconn As SqlConnection)
        Try
            Dim str As String
            If Trim(myTerminalid).Length = 0 Then
                Exit Sub
            End If
            ' Only TerminalId, SimNO and VehicleNO carry real data. ProductModel and every
            ' descriptive column are 1, QueryPWD is 111111, and the service window runs from Now
            ' to one year later. The affected-row count returned by SqlExecuteNonQuery is
            ' discarded.
            str = "INSERT INTO Vehicle   (TerminalId, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, " _
                            & "Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, OwnerPhone2, OwnerPhone3, RegisterTime, EndServerTime, ServerCharge, " _
                            & "QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState) " _
                            & "VALUES  ('" & SqlEscape(myTerminalid) & "',1,'" & SqlEscape(simNo) & "','" & SqlEscape(vno) & "',1,1,1,1,1,1,1,1,'" & Now & "','" _
                             & DateAdd(DateInterval.Year, 1, Now) & "',1,111111,1,1,1,1)"
            SqlExecuteNonQuery(myconn, str)
            str = Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertNewVehicle")
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Wrapper returning -1 when the connection or update fails. Otherwise it returns the inner
    ''' overload's row count, where 0 means no TerminalID matched.
    ''' </summary>
    Public Function UpdateVehicleInfo(ByVal vi As ClassVehicleInfo, ByVal dbStr As String) As Integer
        Try
            Using myConn As SqlConnection = New SqlConnection(dbStr)
                myConn.Open()

                Return UpdateVehicleInfo(vi, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfo")
        Finally

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rows are matched by TerminalID, not Vsn, so every row sharing vi.TId is overwritten. The
    ''' property-to-column mapping mirrors GetVehicleInfoFromReader: GongSi to ProductModel,
    ''' CheJiaoHao to VehicleModel, OwnerId to OwnerPhone2, FaDongJiHao to OwnerPhone3, and Owner
    ''' rebuilt from GetExtOwner. VehicleEnableState is always set to the text True regardless of
    ''' the object's own value.
    ''' </summary>
    Public Function UpdateVehicleInfo(ByVal vi As ClassVehicleInfo, ByVal myConn As SqlConnection) As Integer
        Try
            Dim str As String = String.Empty
            With vi

                ' The oil values use InvariantCulture so the decimal separator is always a point.
                ' Example: 12.5 is written as 12.5 even under a culture that would print 12,5,
                ' which SQL would not accept as a number.
                str = "UPDATE    Vehicle " _
                    & "SET ProductModel = '" & SqlEscape(.GongSi) & "', SimNO = '" & SqlEscape(.SimNo) & "', VehicleNO = '" & SqlEscape(.VehicleNO) & "', " _
                    & "VehicleType = '" & .VehicleType & "', VehicleModel = '" & SqlEscape(.CheJiaoHao) & "', Owner = '" & SqlEscape(.GetExtOwner) & "', " _
                    & "OwnerAddress = '" & SqlEscape(.OwnerAddress) & "', OwnerMobileTelephone = '" & SqlEscape(.OwnerMobileTelephone) & "', " _
                    & "OwnerPhone1 = '" & SqlEscape(.OwnerPhone1) & "',OwnerPhone2 = '" & SqlEscape(.OwnerId) & "', " _
                    & "OwnerPhone3 = '" & SqlEscape(.FaDongJiHao) & "', RegisterTime = '" & .RegisterTime & "', " _
                    & "EndServerTime = '" & .endSerVerTime & "',ServerCharge = " & .SerVerCharge & ", " _
                    & "QueryPWD = '" & SqlEscape(.QueryPwd) & "', EmptyCostOil =" & .emptyCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", HalfCostOil = " & .halfCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " _
                    & "FullCostOil = " & .fullCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", VehicleEnableState = '" & True & "' WHERe TerminalID = '" & SqlEscape(.TId) & "'"
            End With
            ' Returns the affected-row count from SqlExecuteNonQuery. A count of 0 means no row
            ' had that TerminalID.
            Return SqlExecuteNonQuery(myConn, str)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfo")
        Finally

        End Try
        Return -1
    End Function

    '»ñÈ¡Ö¸¶¨³µÁ¾µÄ³µÁ¾»ù±¾ÐÅÏ¢
    Public Function GetVehicleInfoByVsn(ByVal vsn As Integer, ByVal dbStr As String, ByVal forceUpdateFromDB As Boolean, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            ' The cache is checked first. Unless forceUpdateFromDB is set, a cached vsn is
            ' returned with no database trip and without regard to isContainsGroup or csn, so the
            ' cached object may lack group fields. On a miss or forced reload the row is loaded
            ' and added only when the key was absent, so a forced reload of a cached vsn returns
            ' the fresh object while the cache keeps the old one.
            Dim blnContainsKey As Boolean = vehicleInfoList.ContainsKey(vsn)
            If Not forceUpdateFromDB Then
                If blnContainsKey Then
                    Return vehicleInfoList.Item(vsn)
                End If
            End If
            Using myConn As New SqlConnection(dbStr)
                myConn.Open()
                ' With isContainsGroup set, the vehicle must be grouped under center csn or
                ' Nothing comes back, and nothing is cached.
                Dim r As ClassVehicleInfo = GetVehicleInfoFromDB(myConn, vsn, isContainsGroup, csn)
                If Not r Is Nothing Then
                    If blnContainsKey = False Then
                        vehicleInfoList.Add(vsn, r)
                    End If
                    Return r
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVsn")
        End Try
        ' Nothing means no matching row or a logged exception.
        Return Nothing
    End Function
    '»ñÈ¡Ö¸¶¨³µÁ¾µÄ³µÁ¾»ù±¾ÐÅÏ¢
    Public Function GetVehicleInfoByVsn(ByVal vsn As Integer, ByVal sqlConn As SqlConnection, ByVal forceUpdateFromDB As Boolean, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            ' Same cache-first rule as the overload above. The caller's connection is used and
            ' left open.
            Dim blnContainsKey As Boolean = vehicleInfoList.ContainsKey(vsn)
            If Not forceUpdateFromDB Then
                If blnContainsKey Then
                    Return vehicleInfoList.Item(vsn)
                End If
            End If
            Dim r As ClassVehicleInfo = GetVehicleInfoFromDB(sqlConn, vsn, isContainsGroup, csn)
            If Not r Is Nothing Then
                If blnContainsKey = False Then
                    vehicleInfoList.Add(vsn, r)
                End If
                Return r
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVsn")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleInfoByVno(ByVal vno As String, ByVal dbStr As String, ByVal forceUpdateFromDB As Boolean, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            ' The cache is scanned linearly by exact VehicleNO, while the database lookup trims
            ' vno. Example: " A12" misses the cache but still finds a row stored as "A12".
            Dim z As ClassVehicleInfo = GetVehicleInfoIndexFromInfoListVno(vno)

            If Not forceUpdateFromDB Then
                If Not z Is Nothing Then
                    Return z
                End If
            End If
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Dim r As ClassVehicleInfo = GetVehicleInfoFromDBByVno(sqlconn, vno, isContainsGroup, csn)
                If Not r Is Nothing Then
                    If z Is Nothing Then
                        ' Both branches use the Item setter, which adds or replaces. After a
                        ' database hit, the fresh object is always stored under r.Vsn.
                        vehicleInfoList.Item(r.Vsn) = r
                    Else
                        vehicleInfoList.Item(r.Vsn) = r
                    End If
                    Return r
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVno")
        End Try
        Return Nothing

    End Function

    Public Function GetVehicleInfoBySIM(ByVal sim As String, ByVal dbStr As String) As List(Of ClassVehicleInfo)
        Try
            ' Opens its own connection for the SIM search below.
            Using conn As SqlConnection = New SqlConnection(dbStr)
                conn.Open()
                Return GetVehicleInfoBySIM(sim, conn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoBySIM")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleInfoBySIM(ByVal sim As String, ByVal sqlconn As SqlConnection) As List(Of ClassVehicleInfo)
        Try
            ' Substring match on SimNO after trimming, for example "1234" matches "13912345678".
            ' Results go straight to the caller and are not added to the cache.
            Dim str As String = "select * from vehicle where simno like '%" & SqlEscape(Trim(sim)) & "%'"
            Using sdr As SqlDataReader = SqlGetReader(sqlconn, str, "GetVehicleInfoBySIM")
                Dim vehicleList As New List(Of ClassVehicleInfo)
                Dim vehicleInfo As ClassVehicleInfo
                While sdr.Read
                    vehicleInfo = GetVehicleInfoFromReader(sdr, False)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While
                Return vehicleList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoBySIM")
        End Try
        Return Nothing

    End Function
    Public Function GetVehicleInfoByVno(ByVal vno As String, ByVal sqlConn As SqlConnection, ByVal forceUpdateFromDB As Boolean, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            ' Cache-first lookup by exact plate number on the caller's connection. After a
            ' database hit, the cache entry for r.Vsn is added or replaced exactly as in the
            ' connection-string overload.
            Dim z As ClassVehicleInfo = GetVehicleInfoIndexFromInfoListVno(vno)
            If Not forceUpdateFromDB Then
                If Not z Is Nothing Then
                    Return z
                End If
            End If
            Dim r As ClassVehicleInfo = GetVehicleInfoFromDBByVno(sqlConn, vno, isContainsGroup, csn)
            If Not r Is Nothing Then
                If z Is Nothing Then
                    vehicleInfoList.Item(r.Vsn) = r
                Else
                    vehicleInfoList.Item(r.Vsn) = r
                End If
                Return r
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVno")
        End Try
        Return Nothing

    End Function

    Public Function GetVehicleInfoByTid(ByVal tid As String, ByVal dbStr As String, ByVal forceUpdateFromDB As Boolean, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            ' The cache scan compares against TId, which is stored trimmed, while tid is passed
            ' untrimmed to both the scan and the query. A padded tid therefore misses both.
            Dim z As ClassVehicleInfo = GetVehicleInfoIndexFromInfoList(tid)
            If Not forceUpdateFromDB Then
                If Not z Is Nothing Then
                    Return z
                End If
            End If
            Using mycon As New SqlConnection(dbStr)
                mycon.Open()
                ' A String tid selects the terminal-id overload of GetVehicleInfoFromDB rather
                ' than the Integer vsn one.
                Dim r As ClassVehicleInfo = GetVehicleInfoFromDB(mycon, tid, isContainsGroup, csn)
                If Not r Is Nothing Then
                    If z Is Nothing Then
                        ' When the scan found nothing but r.Vsn is already cached, for example
                        ' under a different TId, the entry is replaced. In every branch of this
                        ' overload r ends up cached.
                        If vehicleInfoList.ContainsKey(r.Vsn) = False Then
                            vehicleInfoList.Add(r.Vsn, r)
                        Else
                            vehicleInfoList.Item(r.Vsn) = r
                        End If

                    Else
                        vehicleInfoList.Item(r.Vsn) = r

                    End If
                    Return r
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByTid1")
        End Try
        Return Nothing

    End Function

    '²éÕÒÐé×Toĵ³µÁ¾ÏêÏ¸ÐÅÏ¢
    Public Function GetVehicleInfoByTid(ByVal tid As String, ByVal myconn As SqlConnection, ByVal forceUpdateFromDB As Boolean, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            ' Cache-first like the overload above, but on the caller's connection. In one case it
            ' caches differently: when the TId scan missed yet r.Vsn is already a key, the
            ' existing entry is kept rather than replaced.
            Dim z As ClassVehicleInfo = GetVehicleInfoIndexFromInfoList(tid)
            If forceUpdateFromDB = False Then
                If Not z Is Nothing Then
                    Return z
                End If
            End If

            Dim r As ClassVehicleInfo = GetVehicleInfoFromDB(myconn, tid, isContainsGroup, csn)
            If Not r Is Nothing Then
                If z Is Nothing Then
                    If vehicleInfoList.ContainsKey(r.Vsn) = False Then
                        vehicleInfoList.Add(r.Vsn, r)
                    End If

                Else
                    vehicleInfoList.Item(r.Vsn) = r

                End If
                Return r
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByTid1")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleInfoIndexFromInfoListVno(ByVal vno As String) As ClassVehicleInfo
        Try
            ' Lookups that return inside the SyncLock still release the lock. Matching is exact,
            ' and with duplicate plate numbers the first value in Hashtable order wins. VB string
            ' equality treats Nothing as "", so an empty vno matches a vehicle whose VehicleNO is
            ' Nothing.
            SyncLock vehicleInfoList.SyncRoot
                Dim vi As ClassVehicleInfo
                ' Each value is cast to ClassVehicleInfo. A value of another type would raise
                ' InvalidCastException, which is logged and turned into Nothing.
                For Each vi In vehicleInfoList.Values
                    If vi.VehicleNO = vno Then
                        Return vi
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoIndexFromInfoListVno")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleInfoIndexFromInfoList(ByVal tid As String) As ClassVehicleInfo
        Try
            ' Linear scan under the same lock, comparing the trimmed TId stored by the reader
            ' methods with tid exactly. The first hit in Hashtable order is returned.
            SyncLock vehicleInfoList.SyncRoot
                Dim vi As ClassVehicleInfo
                For Each vi In vehicleInfoList.Values
                    If vi.TId = tid Then
                        Return vi
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoIndexFromInfoList")
        End Try
        Return Nothing
    End Function

    Public Function DeleteVehicleInfoTmp(ByVal dbStr As String) As Integer

        Try
            ' Opens its own connection and returns -1 if the open or the truncate throws.
            Using myconn As New SqlConnection(dbStr)
                myconn.Open()
                Return DeleteVehicleInfoTmp(myconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleInfoTmp")
        End Try
        Return -1
    End Function

    Public Function DeleteVehicleInfoTmp(ByVal myConn As SqlConnection) As Integer

        Try
            ' TRUNCATE removes every row of vehicleTmp in one statement with no WHERE clause, so
            ' there is no partial clear.
            Dim str As String = "truncate table vehicleTmp"
            Return SqlExecuteNonQuery(myConn, str)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleInfoTmp")
        End Try
        Return -1
    End Function

    Public Function GetVehicleInfoTmpListFromDB(ByVal dbStr As String) As List(Of ClassVehicleInfo)
        Try
            Using myConn As New SqlConnection(dbStr)
                myConn.Open()
                Return GetVehicleInfoTmpListFromDB(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoTmpListFromDB")
        End Try
        Return Nothing
    End Function
    Public Function GetVehicleInfoTmpListFromDB(ByVal myConn As SqlConnection) As List(Of ClassVehicleInfo)
        Try
            ' VehicleTmp is read with the same column names as Vehicle plus oprState, so
            ' GetVehicleInfoFromReader can be reused.
            Dim str As String = "SELECT * FROM   VehicleTmp"
            Using dr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleInfoTmpListFromDB")
                str = Nothing
                Dim vehicleInfo As ClassVehicleInfo
                Dim vehicleList As New List(Of ClassVehicleInfo)
                While dr.Read
                    vehicleInfo = GetVehicleInfoFromReader(dr, False)
                    If Not vehicleInfo Is Nothing Then
                        ' oprState is copied only for rows that parsed. A missing oprState column
                        ' throws, and the whole call then returns Nothing instead of a partial
                        ' list.
                        vehicleInfo.OprState = dr("oprState")
                        vehicleList.Add(vehicleInfo)
                    End If
                End While
                Return vehicleList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoTmpListFromDB")
        End Try
        Return Nothing
    End Function


    Public Function GetVehicleInfoFromDBByTidLike(ByVal dbStr As String, ByVal tid As String, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As List(Of ClassVehicleInfo)

        Try
            ' Opens its own connection for the partial terminal-id search.
            Using myconn As New SqlConnection(dbStr)
                myconn.Open()

                Return GetVehicleInfoFromDBByTidLike(myconn, tid, isContainsGroup, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByTidLike")
        End Try
        Return Nothing

    End Function

    '²éÕÒ·ûºÏÌõ¼þµÄËùÓÐ³µÁ¾ÐÅÏ¢
    Public Function GetVehicleInfoFromDBByTidLike(ByVal myConn As SqlConnection, ByVal tid As String, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As List(Of ClassVehicleInfo)
        Try
            ' Substring match on terminalid. In group mode the grouping must match GroupInfo on
            ' both GroupID and CenterSN and belong to center csn, and DISTINCT collapses repeated
            ' identical rows.
            Dim str As String = "SELECT     Vehicle.* FROM   Vehicle  where terminalid like '%" & SqlEscape(tid) & "%'"
            If isContainsGroup Then
                str = "Select  DISTINCT  Vehicle.*, GroupInfo.GroupName ,groupinfo.groupid ,groupinfo.belongto FROM _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID AND _Grouping.CenterSN = GroupInfo.CenterSN INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN   where Vehicle.terminalid like '%" & SqlEscape(tid) & "%' and GroupInfo.CenterSN=" & csn
            End If
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleInfoFromDBByTidLike")
                str = Nothing
                Dim vehicleInfo As ClassVehicleInfo
                Dim vehicleList As New List(Of ClassVehicleInfo)
                While mysdr.Read
                    ' The flag passed on matches the query that was chosen, so GroupName, groupid
                    ' and belongto are read only when they were selected; reading them from the
                    ' plain query would make every row fail.
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, isContainsGroup)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While
                Return vehicleList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByTidLike")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleInfoFromDB(ByVal myConn As SqlConnection, ByVal vsn As Integer, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo

        Try


            ' Without groups this is a plain lookup by primary key. In group mode the vehicle must
            ' also sit in a group of center csn. If it sits in several, the first row returned
            ' supplies the group fields, and the order is not fixed because there is no ORDER BY.
            Dim str As String = "SELECT     Vehicle.* FROM   Vehicle  where vehiclesn=" & vsn & ""
            If isContainsGroup Then
                str = "Select  DISTINCT  Vehicle.*, GroupInfo.GroupName ,groupinfo.groupid ,groupinfo.belongto FROM _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID AND _Grouping.CenterSN = GroupInfo.CenterSN INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN   where Vehicle.vehiclesn=" & vsn & " and GroupInfo.CenterSN=" & csn
            End If
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleInfoFromDB")
                str = Nothing
                ' The loop moves past rows that fail to parse and returns the first good one.
                ' Nothing means no row parsed.
                While mysdr.Read
                    Dim vR As ClassVehicleInfo = GetVehicleInfoFromReader(mysdr, isContainsGroup)
                    If Not vR Is Nothing Then
                        Return vR
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDB")
        End Try
        Return Nothing


    End Function


    Public Function GetVehicleInfoFromDBByVno(ByVal myConn As SqlConnection, ByVal vno As String, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo

        Try


            ' Exact match on the trimmed plate number. The group variant adds the center filter in
            ' the same way as the vsn lookup.
            Dim str As String = "SELECT     Vehicle.* FROM   Vehicle  where vehicleno='" & SqlEscape(Trim(vno)) & "'"
            If isContainsGroup Then
                str = "Select  DISTINCT  Vehicle.*, GroupInfo.GroupName ,groupinfo.groupid ,groupinfo.belongto FROM _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID AND _Grouping.CenterSN = GroupInfo.CenterSN INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN  where  vehicleno='" & SqlEscape(Trim(vno)) & "' and GroupInfo.CenterSN=" & csn
            End If
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleInfoFromDBByVno")
                str = Nothing
                While mysdr.Read
                    ' Only the first parsed row is returned, so a plate shared by several vehicles
                    ' yields one of them with no ordering.
                    Dim vR As ClassVehicleInfo = GetVehicleInfoFromReader(mysdr, isContainsGroup)
                    If Not vR Is Nothing Then
                        Return vR
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVno")
        End Try
        Return Nothing

    End Function

    '°´ÐÕÃû¹Øôiú²éÕÒ³µÁ¾ÐÅÏ¢
    Public Function GetVehicleInfoFromDBByVno(ByVal dbStr As String, ByVal vno As String, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            ' Opens its own connection and returns Nothing on failure or when no row matches.
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetVehicleInfoFromDBByVno(sqlconn, vno, isContainsGroup, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVno")
        End Try
        Return Nothing

    End Function
    '°´³µÅÆÄ£ºý²éÕÒ³µÁ¾ÐÅÏ¢
    Public Function GetVehicleInfoFromDBByVnoLike(ByVal myConn As SqlConnection, ByVal vno As String, ByVal csn As Integer) As List(Of ClassVehicleInfo)

        Try


            ' Partial plate search limited to center csn through _Grouping. GroupInfo is joined
            ' only on GroupID and there is no DISTINCT, so a vehicle appears once per matching
            ' grouping row.
            Dim str As String = " SELECT Vehicle.*, GroupInfo.GroupID, GroupInfo.GroupName, Groupinfo.belongto " _
                               & " FROM         Vehicle INNER JOIN " _
                               & " _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN " _
                               & " GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID " _
                               & " WHERE     (Vehicle.VehicleNO LIKE '%" & SqlEscape(Trim(vno)) & "%') and _Grouping.centersn=" & csn
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleInfoFromDBByVnoLike")
                str = Nothing
                Dim vehicleInfo As ClassVehicleInfo
                Dim vehicleList As New List(Of ClassVehicleInfo)
                While mysdr.Read

                    ' Always True here because this query always selects GroupID, GroupName and
                    ' belongto.
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, True)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While
                Return vehicleList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleInfoFromDBByVnoLike(ByVal dbStr As String, ByVal vno As String, ByVal csn As Integer) As List(Of ClassVehicleInfo)
        Try
            ' Wrapper for the center-limited partial plate search.
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetVehicleInfoFromDBByVnoLike(sqlconn, vno, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing

    End Function

    '°´³µÅÆÄ£ºý²éÕÒ³µÁ¾ÐÅÏ¢
    Public Function GetVehicleInfoFromDBByVnoLike(ByVal myConn As SqlConnection, ByVal vno As String) As List(Of ClassVehicleInfo)

        Try
            ' Partial plate search across every vehicle, with no center filter, no group columns
            ' and no expiry filter.
            Dim str As String = " SELECT  Vehicle.*  FROM         Vehicle  " _
                                & "WHERE     (Vehicle.VehicleNO LIKE '%" & SqlEscape(Trim(vno)) & "%') "
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleInfoFromDBByVnoLike")
                str = Nothing
                Dim vehicleInfo As ClassVehicleInfo
                Dim vehicleList As New List(Of ClassVehicleInfo)
                While mysdr.Read
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, False)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While
                Return vehicleList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing

    End Function

    Public Function GetVehicleInfoFromDBByVnoLike(ByVal dbStr As String, ByVal vno As String) As List(Of ClassVehicleInfo)
        Try
            ' Wrapper for the unrestricted partial plate search.
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetVehicleInfoFromDBByVnoLike(sqlconn, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing

    End Function

    Public Function GetVehicleInfoFromDBNotBindForZenriRen(ByVal myConn As SqlConnection) As List(Of ClassVehicleInfo)

        Try
            ' Returns enabled vehicles whose EndServerTime is still after the current moment,
            ' compared to the second unlike the day-based expiry fragment. The TerminalID must not
            ' appear as Gps_Num, and the VehicleNO must not appear as Car_Card_Number, in any
            ' FiveData row whose currentState is other than 2. Rows with currentState 2 therefore
            ' do not block a vehicle.
            Dim str As String = "SELECT * FROM dbo.Vehicle " _
                             & " WHERE     (VehicleEnableState = 1) AND (EndServerTime > GETDATE()) AND (TerminalID NOT IN " _
                             & " (SELECT     Gps_Num FROM dbo.FiveData WHERE      (currentState <> 2))) AND (VehicleNO NOT IN " _
                             & " (SELECT     Car_Card_Number FROM dbo.FiveData WHERE (currentState <> 2)))"

            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleInfoFromDBNotBindForZenriRen")
                str = Nothing
                Dim vehicleInfo As ClassVehicleInfo
                Dim vehicleList As New List(Of ClassVehicleInfo)
                While mysdr.Read
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, False)
                    If Not vehicleInfo Is Nothing Then
                        If Not vehicleInfo Is Nothing Then
                            vehicleList.Add(vehicleInfo)
                        End If
                    End If
                End While
                Return vehicleList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBNotBindForZenriRen")
        End Try
        Return Nothing

    End Function

    Public Function GetVehicleInfoFromDBNotBindForZenriRen(ByVal dbStr As String) As List(Of ClassVehicleInfo)
        Try
            ' Opens its own connection for the FiveData-based query.
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetVehicleInfoFromDBNotBindForZenriRen(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBNotBindForZenriRen")
        End Try
        Return Nothing

    End Function

    Public Function GetVehicleInfoFromDB(ByVal myConn As SqlConnection, ByVal tid As String, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo

        Try
            Dim str As String = String.Empty
            If isContainsGroup = True Then
                ' Exact TerminalID match. In group mode the vehicle must be grouped under center
                ' csn. DISTINCT is applied in both branches, so identical rows collapse before the
                ' first parsed one is returned.
                str = "Select  DISTINCT  Vehicle.*, GroupInfo.GroupName ,groupinfo.groupid ,groupinfo.belongto FROM _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID AND _Grouping.CenterSN = GroupInfo.CenterSN INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN where terminalid='" & SqlEscape(tid) & "' and GroupInfo.CenterSN=" & csn
            Else
                str = "Select  DISTINCT  Vehicle.* from vehicle where terminalid='" & SqlEscape(tid) & "'"
            End If
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleInfoFromDB")
                str = Nothing
                While mysdr.Read
                    Dim vR As ClassVehicleInfo = GetVehicleInfoFromReader(mysdr, isContainsGroup)
                    If Not vR Is Nothing Then
                        Return vR
                    End If
                End While

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDB")
        End Try
        Return Nothing

    End Function


    Public Function GetVehicleInfoFromDB(ByVal dbStr As String, ByVal tid As String, ByVal isContainsGroup As Boolean, ByVal csn As Integer) As ClassVehicleInfo

        Try
            ' Opens its own connection for the terminal-id lookup; this path never touches the
            ' cache.
            Using myconn As New SqlConnection(dbStr)
                myconn.Open()
                Return GetVehicleInfoFromDB(myconn, tid, isContainsGroup, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDB")
        End Try

        Return Nothing
    End Function

    Public Function GetEndServiceVehicleFromDB(ByVal sqlConn As SqlConnection, ByVal csn As Integer, ByVal endServiceMonth As Integer) As List(Of ClassVehicleInfo)
        Try
            Dim str As String = String.Empty
            ' Selects vehicles whose EndServerTime is at or before now but after now shifted by
            ' endServiceMonth months. A negative value is needed for any rows: -3 returns service
            ' that ended within the last three months, while 0 or a positive value leaves an empty
            ' window and an empty list. GroupInfo.* is selected so the group fields can be read.
            str = "SELECT Vehicle.*, GroupInfo.*  FROM  Vehicle INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID  WHERE (Vehicle.EndServerTime <= GETDATE()) AND (Vehicle.EndServerTime > DATEADD(month, " & endServiceMonth & ", GETDATE())) AND (_Grouping.CenterSN = " & csn & ")"

            Using reader As SqlDataReader = SqlGetReader(sqlConn, str, "GetEndServiceVehicleFromDB")
                ' This local list shadows the cache field of the same name, so results are
                ' returned only and the cache is not touched.
                Dim vehicleInfoList As New List(Of ClassVehicleInfo)
                Dim vehicleInfo As ClassVehicleInfo
                While reader.Read
                    vehicleInfo = GetVehicleInfoFromReader(reader, True)
                    If Not vehicleInfo Is Nothing Then
                        vehicleInfoList.Add(vehicleInfo)
                    End If
                End While
                Return vehicleInfoList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEndServiceVehicleFromDB")
        End Try
        Return Nothing
    End Function

    Public Function GetEndServiceVehicleFromDB(ByVal dbStr As String, ByVal csn As Integer, ByVal endServiceMonth As Integer) As List(Of ClassVehicleInfo)
        Try
            ' Wrapper that opens and closes its own connection for the ended-service query.
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetEndServiceVehicleFromDB(sqlConn, csn, endServiceMonth)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEndServiceVehicleFromDB")
        End Try
        Return Nothing
    End Function

    '³õÊ¼»¯³µÁ¾ÐÅÏ¢Êý¾Ý£»
    Public Sub InitVehicleList(ByVal dbStr As String)
        Try
            ' Opens a connection for the cache rebuild. A failure is only logged, leaving the
            ' cache in whatever state the inner call reached.
            Using mycon As New SqlConnection(dbStr)
                mycon.Open()
                InitVehicleList(mycon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitVehicleList")
        End Try
    End Sub

    ' Öð¸öÉèÖÃ³µÁ¾Òµ¹ÌÓÐÐÅÏ¢
    Public Sub InitVehicleList(ByVal myConn As SqlConnection)
        Try
            ' The cache is emptied before the lock is taken and refilled under SyncRoot. Lookups
            ' that run in between find it empty and fall back to the database.
            vehicleInfoList.Clear()
            SyncLock vehicleInfoList.SyncRoot
                Using mycmd As New SqlCommand
                    With mycmd
                        ' CommandType stays Text. SQL Server runs a batch made of a bare procedure
                        ' name as a call to that procedure.
                        .CommandText = "getVehicleinfo"
                        .Connection = myConn
                        Using mysdr As SqlDataReader = .ExecuteReader
                            If Not (mysdr Is Nothing) Then
                                Dim vR As ClassVehicleInfo
                                While mysdr.Read
                                    ' True means each row must carry GroupName, GroupID and
                                    ' belongto. A row without them fails to parse and is skipped.
                                    vR = GetVehicleInfoFromReader(mysdr, True)
                                    If Not vR Is Nothing Then
                                        ' Only the first row for each Vsn is kept, so a vehicle
                                        ' returned once per group keeps the group fields of its
                                        ' first row.
                                        If vehicleInfoList.ContainsKey(vR.Vsn) = False Then
                                            vehicleInfoList.Add(vR.Vsn, vR)
                                        End If
                                    End If
                                End While
                            End If
                        End Using
                    End With
                End Using
            End SyncLock
            ' Logs how many vehicles are now cached.
            My.Application.Log.WriteEntry(String.Format("init vehicleinfo ok,total{0}", vehicleInfoList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersn1")
        End Try
    End Sub
    '»ñÈ¡Â¸Ysn¼¯ºÏ³öÈËÔ±µ½´ï³û³µÁ¾ËùÓÐÐÅÏ¢
    Public Function GetVehicleListByCentersnGid(ByVal centerSn As Integer, ByVal db As String, ByVal gid As Integer, ByVal isContainsGroup As Boolean, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        ' Wrapper passing all flags through. isContainsOverDate defaults to False, which applies
        ' the expiry filter.
        Try
            Using conn As New SqlConnection(db)
                conn.Open()
                Return GetVehicleListByCentersnGid(centerSn, conn, gid, isContainsGroup, isContainsOverDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersnGid")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByCentersnGid(ByVal centerSn As Integer, ByVal myConn As SqlConnection, ByVal gid As Integer,
                                                ByVal isContainsGroup As Boolean, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        Try
            Dim vehicleList As New List(Of ClassVehicleInfo)

            ' The order of assembly matters: the base WHERE, then the optional expiry fragment
            ' that begins with " and", then ORDER BY. Example: centerSn 5, gid 2,
            ' isContainsOverDate False gives "... where _grouping.centersn= 5 and
            ' _grouping.groupid=2 and vehicle.vehicleenablestate='true' and (...) order by
            ' vehicle.terminalid asc".
            Dim sd As String = " order by vehicle.terminalid asc "
            Dim str As String = "SELECT     Vehicle.*   FROM   Vehicle INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN where _grouping.centersn= " & centerSn & " and _grouping.groupid=" & gid
            If isContainsGroup Then
                ' The group form joins GroupInfo on GroupID only and selects GroupInfo.* before
                ' Vehicle.*, so group fields are available to the reader.
                str = "SELECT     GroupInfo.* , Vehicle.*   FROM  _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN  WHERE     _Grouping.CenterSN = " & centerSn & " and _grouping.groupid=" & gid
            End If
            If Not isContainsOverDate Then
                str &= vehicleAddtional
            End If
            str &= sd
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleListByCentersnGid")
                str = Nothing
                sd = Nothing

                Dim vehicleInfo As ClassVehicleInfo
                While mysdr.Read
                    ' Results are returned sorted by terminal id and are not added to the cache.
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, isContainsGroup)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While

            End Using
            Return vehicleList

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersnGid")

        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByCentersn(ByVal centerSn As Integer, ByVal myConn As SqlConnection, ByVal isContainsGroup As Boolean, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        Try
            Dim vehicleList As New List(Of ClassVehicleInfo)

            Dim sd As String = " order by vehicle.terminalid asc "
            ' Same assembly as the group-id version but covering every group of the center. There
            ' is no DISTINCT, so a vehicle in two groups appears twice.
            Dim str As String = "SELECT     Vehicle.*   FROM   Vehicle INNER JOIN  _Grouping ON Vehicle.VehicleSN = _Grouping.VehicleSN where _grouping.centersn= " & centerSn
            If isContainsGroup Then
                str = "SELECT     GroupInfo.* , Vehicle.*   FROM  _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN  WHERE     (_Grouping.CenterSN = " & centerSn & ") "
            End If
            If Not isContainsOverDate Then
                str &= vehicleAddtional
            End If
            str &= sd
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleListByCentersn")
                str = Nothing
                sd = Nothing

                Dim vehicleInfo As ClassVehicleInfo
                While mysdr.Read
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, isContainsGroup)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While

            End Using
            Return vehicleList

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersn")

        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByCentersn(ByVal centerSn As Integer, ByVal dbStr As String, ByVal isContainsGroup As Boolean, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                ' Wrapper passing the flags unchanged and returning Nothing if the connection
                ' fails.
                Return GetVehicleListByCentersn(centerSn, conn, isContainsGroup, isContainsOverDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersn")
        End Try

        Return Nothing
    End Function
    '¸ù¾ÝtidlenºÍtid®À²éÕÒ³µÁ¾ÁÐ±£»·þÎñÆ÷¶¼ÔÚÒªÇóµ²²¾
    Public Function GetVehicleListByTidLike(ByVal myConn As SqlConnection, ByVal tidLen As Integer, ByVal tidLike As String) As List(Of ClassVehicleInfo)
        Try
            Dim vehicleList As New List(Of ClassVehicleInfo)
            ' tidLike is used as the whole LIKE pattern, so the caller supplies any wildcards.
            ' Example: tidLen 12 and tidLike "0123%" return 12-character terminal ids starting
            ' with 0123. SQL len ignores trailing spaces when it counts.
            Dim str As String = "SELECT  *   FROM   Vehicle where len(terminalid)=" & tidLen & " and terminalid like '" & SqlEscape(tidLike) & "'"
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleListByTidLike")
                str = Nothing

                Dim vehicleInfo As ClassVehicleInfo
                While mysdr.Read
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, False)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While

            End Using
            Return vehicleList

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByTidLike")

        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByTidLike(ByVal dbStr As String, ByVal tidLen As Integer, ByVal tidLike As String) As List(Of ClassVehicleInfo)
        Try
            ' Opens its own connection for the length-and-pattern search.
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetVehicleListByTidLike(conn, tidLen, tidLike)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByTidLike")
        End Try
        Return Nothing
    End Function

    Public Function GetVehicleListByUsername(ByVal userName As String, ByVal myConn As SqlConnection, ByVal isContainsGroup As Boolean, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        Try
            Dim vehicleList As New List(Of ClassVehicleInfo)

            Dim sd As String = " order by vehicle.terminalid asc "
            ' Reaches vehicles through the user's center: UserInfo.Centersn to _Grouping to
            ' Vehicle. Every vehicle of the center the named user belongs to is returned, and the
            ' expiry fragment and ordering are appended the same way as for the center lists.
            Dim str As String = "SELECT     Vehicle.*   FROM   _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN UserInfo ON _Grouping.CenterSN = UserInfo.Centersn WHERE UserInfo.UserName = '" & SqlEscape(userName) & "'"
            If isContainsGroup Then
                str = "SELECT     GroupInfo.* , Vehicle.*   FROM  _Grouping INNER JOIN  GroupInfo ON _Grouping.GroupID = GroupInfo.GroupID INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN UserInfo ON _Grouping.CenterSN = UserInfo.Centersn  WHERE     (UserInfo.UserName = '" & SqlEscape(userName) & "') "
            End If
            If Not isContainsOverDate Then
                str &= vehicleAddtional
            End If
            str &= sd
            Using mysdr As SqlDataReader = SqlGetReader(myConn, str, "GetVehicleListByUsername")
                str = Nothing
                sd = Nothing

                Dim vehicleInfo As ClassVehicleInfo
                While mysdr.Read
                    vehicleInfo = GetVehicleInfoFromReader(mysdr, isContainsGroup)
                    If Not vehicleInfo Is Nothing Then
                        vehicleList.Add(vehicleInfo)
                    End If
                End While

            End Using
            Return vehicleList

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByUsername")

        End Try
        Return Nothing
    End Function


    Public Function GetVehicleListByUsername(ByVal userName As String, ByVal dbStr As String, ByVal isContainsGroup As Boolean, Optional ByVal isContainsOverDate As Boolean = False) As List(Of ClassVehicleInfo)
        Try
            ' Wrapper for the user-name list with the same flag defaults.
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetVehicleListByUsername(userName, conn, isContainsGroup, isContainsOverDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByUsername")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' DataRow counterpart of GetVehicleInfoFromReader with the same column mapping. Unlike the
    ''' reader version, it reads ServerCharge with isIntDbNull and never fills MemoInfo.
    ''' </summary>
    Public Function GetVehicleInfoFromPRow(ByVal prow As DataRow, ByVal isContainsGroupName As Boolean) As ClassVehicleInfo
        Try


            Dim vehicleInfo As New ClassVehicleInfo

            With vehicleInfo
                ' vehiclesn has no null handling. A DBNull there throws, and the whole row becomes
                ' Nothing.
                .Vsn = prow("vehiclesn")
                ' TId is trimmed here, which is why the cache scan by TId compares against trimmed
                ' text.
                .TId = Trim(prow("TerminalID"))
                .GongSi = isStrDbNull(prow, "ProductModel")
                .SimNo = isStrDbNull(prow, "SimNO")

                .VehicleNO = isStrDbNull(prow, "VehicleNO")
                .VehicleType = isVtypeDbNull(prow)
                .CheJiaoHao = isStrDbNull(prow, "VehicleModel")
                .Owner = isStrDbNull(prow, "Owner")
                Dim arrayList() As String
                Dim baoxianstr As String
                ' Owner may pack several values separated by '*'. Example: "X*1*Bus*Blue" gives
                ' Owner "X", BaoXian from "1", CarModel "Bus" and CarColor "Blue". With exactly
                ' three pieces the third is dropped, because CarModel and CarColor need at least
                ' four.
                baoxianstr = .Owner
                If Not baoxianstr Is Nothing Then
                    If baoxianstr.Contains("*") Then
                        arrayList = baoxianstr.Split("*"c)
                        .Owner = arrayList(0)
                        Try
                            ' Since Owner contains '*', Split yields at least two pieces, so this
                            ' Try only guards the assignment of the second piece. If that
                            ' assignment throws, BaoXian is set to False.
                            .BaoXian = arrayList(1)
                        Catch ex As Exception
                            '´Ë´¦ÓÐÊ±ºò³öÏÖ´íÎó£¡£¡£¡£¡£¡£¡£¡
                            .BaoXian = False
                        End Try
                        If arrayList.Length > 3 Then
                            .CarModel = arrayList(2)
                            .CarColor = arrayList(3)
                        End If
                    End If
                End If

                .OwnerAddress = isStrDbNull(prow, "OwnerAddress")
                .OwnerMobileTelephone = isStrDbNull(prow, "OwnerMobileTelephone")
                .OwnerPhone1 = isStrDbNull(prow, "OwnerPhone1")
                ' OwnerPhone2 holds OwnerId and OwnerPhone3 holds FaDongJiHao, the same mapping
                ' the insert and update statements write.
                .OwnerId = isStrDbNull(prow, "OwnerPhone2")
                .FaDongJiHao = isStrDbNull(prow, "OwnerPhone3")
                .QueryPwd = isStrDbNull(prow, "QueryPWD")
                .RegisterTime = isDateDbNull(prow, "RegisterTime")
                .endSerVerTime = isDateDbNull(prow, "EndServerTime")
                .SerVerCharge = isIntDbNull(prow, "ServerCharge")
                .emptyCostOil = isDecimalDbNull(prow, "EmptyCostOil")
                .halfCostOil = isDecimalDbNull(prow, "HalfCostOil")
                .fullCostOil = isDecimalDbNull(prow, "FullCostOil")
                .VehicleEnableState = isBooleanDbNull(prow, "VehicleEnableState")
                ' Group fields are read only on request, because most queries do not select
                ' GroupName, GroupID or belongto.
                If isContainsGroupName Then
                    .groupName = isStrDbNull(prow, "GroupName")
                    .GroupID = isIntDbNull(prow, "GroupID")
                    .BelongsTo = isIntDbNull(prow, "belongto")
                End If
            End With
            Return vehicleInfo
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetvehcleInfoFromProw")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Shared converter used by every query in this class. The caller must have advanced the reader
    ''' with Read. Columns are looked up by name, so column order in the SELECT does not matter, but
    ''' each named column must exist. Any failure returns Nothing, and the callers skip such rows.
    ''' </summary>
    Public Shared Function GetVehicleInfoFromReader(ByVal reader As SqlDataReader, ByVal isContainsGroupName As Boolean) As ClassVehicleInfo
        Try


            Dim vehicleInfo As New ClassVehicleInfo

            With vehicleInfo
                .Vsn = reader("vehiclesn")
                ' Trimmed terminal ids let the exact TId comparisons elsewhere ignore padding
                ' stored in the column.
                .TId = Trim(reader("TerminalID"))
                .GongSi = isStrDbNull(reader, "ProductModel")
                .SimNo = isStrDbNull(reader, "SimNO")

                .VehicleNO = isStrDbNull(reader, "VehicleNO")
                .VehicleType = isVtypeDbNull(reader)
                .CheJiaoHao = isStrDbNull(reader, "VehicleModel")
                .Owner = isStrDbNull(reader, "Owner")
                Dim arrayList() As String
                Dim baoxianstr As String
                baoxianstr = .Owner
                If Not baoxianstr Is Nothing Then
                    ' Splits a packed Owner on '*'. The first piece becomes Owner, the second
                    ' BaoXian, the third and fourth CarModel and CarColor when at least four
                    ' pieces exist, and the fifth MemoInfo; pieces after the fifth are ignored.
                    If baoxianstr.Contains("*") Then
                        arrayList = baoxianstr.Split("*"c)
                        .Owner = arrayList(0)
                        Try
                            .BaoXian = arrayList(1)
                        Catch ex As Exception
                            .BaoXian = False
                        End Try
                        If arrayList.Length > 3 Then
                            .CarModel = arrayList(2)
                            .CarColor = arrayList(3)
                        End If
                        ' Example: "X*1*Bus*Blue*note" sets MemoInfo to "note". With four pieces
                        ' MemoInfo keeps its default.
                        If arrayList.Length > 4 Then
                            .MemoInfo = arrayList(4)
                        End If
                    End If
                End If

                .OwnerAddress = isStrDbNull(reader, "OwnerAddress")
                .OwnerMobileTelephone = isStrDbNull(reader, "OwnerMobileTelephone")
                .OwnerPhone1 = isStrDbNull(reader, "OwnerPhone1")
                .OwnerId = isStrDbNull(reader, "OwnerPhone2")
                .FaDongJiHao = isStrDbNull(reader, "OwnerPhone3")
                .QueryPwd = isStrDbNull(reader, "QueryPWD")
                .RegisterTime = isDateDbNull(reader, "RegisterTime")
                .endSerVerTime = isDateDbNull(reader, "EndServerTime")
                ' ServerCharge is read as a decimal here, while the DataRow version reads it as an
                ' integer.
                .SerVerCharge = isDecimalDbNull(reader, "ServerCharge")
                .emptyCostOil = isDecimalDbNull(reader, "EmptyCostOil")
                .halfCostOil = isDecimalDbNull(reader, "HalfCostOil")
                .fullCostOil = isDecimalDbNull(reader, "FullCostOil")
                .VehicleEnableState = isBooleanDbNull(reader, "VehicleEnableState")
                ' Must match the query: pass True only when GroupName, GroupID and belongto are
                ' selected, otherwise every row fails.
                If isContainsGroupName Then

                    .groupName = isStrDbNull(reader, "GroupName")
                    .GroupID = isIntDbNull(reader, "GroupID")
                    .BelongsTo = isIntDbNull(reader, "belongto")
                End If
            End With
            Return vehicleInfo

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetvehcleInfoFromProw1")
        End Try
        Return Nothing
    End Function

    Public Function DeleteVehicleByVsn(ByVal vsn As Integer, ByVal myCon As SqlConnection) As Integer
        Try
            ' Deletes only the Vehicle row. The cache entry for that vsn stays until Remove(vsn)
            ' is called or the cache is rebuilt.
            Dim str As String = "DELETE FROM Vehicle WHERE     VehicleSN =  " & vsn
            Return SqlExecuteNonQuery(myCon, str)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVsn")
        End Try
        Return -1
    End Function

    Public Function UpdateVehicleEndServerTime(ByVal sqlConn As SqlConnection, ByVal username As String) As Integer
        Try
            ' Pushes EndServerTime forward one year for every vehicle grouped under the named
            ' user's center. SQL Server updates each target row of an UPDATE ... FROM at most
            ' once, so a vehicle in several groups still gains a single year. Example: an end of
            ' the 10th of a month moves to the 10th of that month a year later.
            Dim str As String = "update vehicle set vehicle.endservertime=dateadd( year,1,vehicle.endservertime) " _
                              & " FROM         UserInfo INNER JOIN _Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN " _
                              & " Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN " _
                               & " WHERE     (UserInfo.UserName ='" & SqlEscape(username) & "') "

            ' Returns the number of vehicles changed, or -1 after a logged failure.
            Return SqlExecuteNonQuery(sqlConn, str)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateVehicleEndServerTime")
        End Try
        Return -1
    End Function

    Public Function UpdateVehicleEndServerTime(ByVal dbStr As String, ByVal username As String) As Integer
        Try
            ' Opens its own connection for the one-year extension.
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return UpdateVehicleEndServerTime(sqlconn, username)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateVehicleEndServerTime")
        End Try
        Return -1
    End Function

    Public Function DeleteVehicleByVsn(ByVal vsn As Integer, ByVal dbStr As String) As Integer
        Try
            ' Opens its own connection for the delete and returns -1 on failure.
            Using myCon As New SqlConnection(dbStr)
                myCon.Open()
                Return DeleteVehicleByVsn(vsn, myCon)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVsn")
        End Try
        Return -1
    End Function


    Public Function InsertVehicle(ByVal vi As ClassVehicleInfo, ByVal sqlConn As SqlConnection) As Integer
        Try
            Dim str As String
            With vi
                ' The object's own RegisterTime and endSerVerTime are not used: the row always
                ' starts at Now, ends one year later and is enabled. Owner is written from
                ' GetExtOwner so the reader can split it back into its parts.
                str = "INSERT INTO Vehicle  (TerminalID, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, " _
                            & "Owner, OwnerAddress, OwnerMobileTelephone, OwnerPhone1, OwnerPhone2, OwnerPhone3, RegisterTime, EndServerTime, ServerCharge, " _
                            & "QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState) " _
                            & "VALUES ('" & SqlEscape(.TId) & "','" & SqlEscape(.GongSi) & "','" & SqlEscape(.SimNo) & "','" & SqlEscape(.VehicleNO) & "','" & .VehicleType & "','" & SqlEscape(.CheJiaoHao) & "','" _
                            & SqlEscape(.GetExtOwner) & "','" & SqlEscape(.OwnerAddress) & "','" & SqlEscape(.OwnerMobileTelephone) & "','" & SqlEscape(.OwnerPhone1) & "','" _
                            & SqlEscape(.OwnerId) & "','" & SqlEscape(.FaDongJiHao) & "','" & Now & "','" _
                            & DateAdd(DateInterval.Year, 1, Now) & "','" & .SerVerCharge & "','" & SqlEscape(.QueryPwd) & "','" & .emptyCostOil & "','" _
                            & .halfCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & "','" & .fullCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & "','" & True & "')"
            End With
            ' Returns the affected-row count, normally 1 on success, or -1 after a logged
            ' exception.
            Return SqlExecuteNonQuery(sqlConn, str)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertVehicle")
        End Try
        Return -1
    End Function

    Public Function InsertVehicle(ByVal vi As ClassVehicleInfo, ByVal dbStr As String) As Integer
        Try
            ' Wrapper that opens and closes its own connection around the insert.
            Using sqlCOnn As New SqlConnection(dbStr)
                sqlCOnn.Open()
                Return InsertVehicle(vi, sqlCOnn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertVehicle")
        End Try
        Return -1
    End Function

End Class
