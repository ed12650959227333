Imports System.Data.SqlClient

''' <summary>
''' Keeps an in-memory cache of ClassVehicleInfo objects keyed by Vsn, and reads and writes the
''' VehicleRegInfo and VehicleTmp tables. Most operations come in pairs. The overload taking a
''' connection string opens a SqlConnection inside Using and delegates to the overload taking an
''' open connection. Both overloads log any exception and return a sentinel: Nothing for lookups and
''' lists, -1 for writes. Callers must therefore test the result rather than expect an exception.
''' </summary>
Public Class ClassVehicleRegInfoManager

    ''' <summary>
    ''' The cache maps each vehicle's Vsn to its ClassVehicleInfo. Hashtable.Synchronized makes
    ''' single calls such as Add, Remove and the indexer thread-safe, but not enumeration. That is
    ''' why every loop over the table, and every check-then-add sequence, takes SyncLock on
    ''' SyncRoot.
    ''' </summary>
    Dim vehicleInfoList As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' This SQL fragment is meant to be appended after a WHERE clause on vehicleRegInfo. It keeps
    ''' enabled rows whose EndServerTime is at least one calendar day after today; for example, an
    ''' end date of tomorrow gives datediff = -1 &lt; 0. It also keeps rows whose end date falls on
    ''' the same day as RegisterTime.
    ''' </summary>
    Dim vehicleAddtional As String = " and  vehicleRegInfo.vehicleenablestate='true' and (datediff(day,vehicleRegInfo.EndServerTime,GETDATE())<0  or datediff(day,vehicleRegInfo.EndServerTime,vehicleRegInfo.RegisterTime)=0 ) "

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal. For example,
    ''' O'Neil becomes O''Neil, and the server reads it back as O'Neil. Only quotes are escaped;
    ''' LIKE wildcards such as % and _ pass through unchanged.
    ''' </summary>
    Private Shared Function QuoteSqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Copies the cached values into a new list while holding the lock, so the caller can iterate
    ''' freely while other threads add or remove entries. The order follows the hashtable's internal
    ''' bucket order, not Vsn or vehicle number.
    ''' </summary>
    Public Function GetVehicleInfoList() As List(Of ClassVehicleInfo)
        Dim alvehicleInfoList As New List(Of ClassVehicleInfo)

        Dim ent As DictionaryEntry
        SyncLock vehicleInfoList.SyncRoot
            Dim en As IDictionaryEnumerator = vehicleInfoList.GetEnumerator
            While en.MoveNext()
                ent = en.Current
                alvehicleInfoList.Add(ent.Value)
            End While
        End SyncLock
        Return alvehicleInfoList
    End Function
    ''' <summary>
    ''' Returns the live synchronized table itself, not a copy. Changes made by the caller affect
    ''' the cache directly, and a caller that enumerates it should lock SyncRoot as this class does.
    ''' </summary>
    Public Function GetVehicleInfoHash() As Hashtable
        Return Me.vehicleInfoList
    End Function
    Public Function GetVehicleInfoCout() As Integer
        Return Me.vehicleInfoList.Count
    End Function
    ''' <summary>
    ''' Removes the entry whose key equals the vehicle's Vsn. If no such key is cached, nothing
    ''' happens.
    ''' </summary>
    Public Sub Remove(ByVal v As ClassVehicleInfo)
        If vehicleInfoList.ContainsKey(v.Vsn) Then
            vehicleInfoList.Remove(v.Vsn)
        End If
    End Sub
    ''' <summary>
    ''' Works the same as the overload above, but takes the key directly. The boxed Integer matches
    ''' only if the cached keys were stored as the same value type.
    ''' </summary>
    Public Sub Remove(ByVal vsn As Integer)
        If vehicleInfoList.ContainsKey(vsn) Then
            vehicleInfoList.Remove(vsn)
        End If
    End Sub
    ''' <summary>
    ''' If the connection fails to open, that exception is logged here and Nothing is returned.
    ''' Errors during the query are caught and logged by the inner overload. The connection is
    ''' disposed when Return leaves the Using block.
    ''' </summary>
    Public Function GetDisableCarList(ByVal dbStr As String, ByVal carsListStr As String, ByVal carriersListStr As String) As List(Of ClassVehicleInfo)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetDisableCarList(sqlConn, carsListStr, carriersListStr)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, ("GetDisableCarList" & ex.StackTrace))
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists disabled vehicles (vehicleenableState = 0), optionally narrowed by vehicle number and
    ''' by ProductModel. The text from GetSQLStatementsSplitWithComma is placed verbatim inside IN (
    ''' ... ). When that text is empty, the matching filter is dropped. For example, an empty
    ''' carsListStr together with a non-empty carriersListStr filters on ProductModel only. When
    ''' both filters are present they are combined with AND.
    ''' </summary>
    Public Function GetDisableCarList(ByVal sqlConn As SqlClient.SqlConnection, ByVal carsListStr As String, ByVal carriersListStr As String) As List(Of ClassVehicleInfo)
        Try

            Dim strSql As String = "select * from vehiclereginfo where vehicleenableState=0"

            Dim str As String = GetSQLStatementsSplitWithComma(carsListStr)
            If str.Length > 0 Then
                strSql &= " and vehicleNo in (" & str & ")"
            End If

            str = GetSQLStatementsSplitWithComma(carriersListStr)
            If str.Length > 0 Then
                strSql &= " and productModel in (" & str & ")"
            End If

            Dim al As New List(Of ClassVehicleInfo)
            ' A row the mapper cannot convert yields Nothing and is skipped, so one bad row does
            ' not abort the whole list.
            Using dr As SqlClient.SqlDataReader = SqlGetReader(sqlConn, strSql, "GetDisableCarList")
                Dim v As ClassVehicleInfo
                While dr.Read()
                    v = GetVehicleInfoFromReader(dr)
                    If Not v Is Nothing Then
                        al.Add(v)
                    End If
                End While
            End Using
            Return al
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, ("GetDisableCarList" & ex.StackTrace))
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens its own connection for the update. The result is the inner overload's return value, or
    ''' -1 if the connection could not be opened.
    ''' </summary>
    Public Function UpdateVehicleInfo(ByVal vi As ClassVehicleInfo, ByVal csn As Integer, ByVal dbStr As String) As Integer
        Try
            Using myConn As New SqlConnection(dbStr)
                myConn.Open()

                Return UpdateVehicleInfo(vi, csn, myConn)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfo")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites every editable column of the row whose vehiclesn equals vi.Vsn. It returns what
    ''' SqlExecuteNonQuery returns, or -1 if building or running the statement throws.
    ''' </summary>
    Public Function UpdateVehicleInfo(ByVal vi As ClassVehicleInfo, ByVal csn As Integer, ByVal myConn As SqlConnection) As Integer
        Try
            Dim strSql As String = String.Empty
            With vi
                ' The column mapping mirrors GetVehicleInfoFromReader: GongSi goes to
                ' ProductModel, CheJiaoHao to VehicleModel, OwnerId to OwnerPhone2, and
                ' FaDongJiHao to OwnerPhone3. Owner receives GetExtOwner(), so the '*'-separated
                ' extras parsed back by the readers are stored in that column. The oil figures use
                ' InvariantCulture so the decimal separator is always '.'. For example, 12.5 stays
                ' 12.5 rather than 12,5 under a comma-decimal culture. The dates are embedded in
                ' their default string form.
                strSql = "UPDATE    VehicleRegInfo SET ProductModel = '" & QuoteSqlText(.GongSi) _
                        & "', SimNO = '" & QuoteSqlText(.SimNo) _
                        & "', VehicleNO = '" & QuoteSqlText(.VehicleNO) _
                        & "', VehicleType = '" & .VehicleType _
                        & "', VehicleModel = '" & QuoteSqlText(.CheJiaoHao) _
                        & "', Owner = '" & QuoteSqlText(.GetExtOwner()) _
                        & "', OwnerAddress = '" & QuoteSqlText(.OwnerAddress) _
                        & "', OwnerMobileTelephone = '" & QuoteSqlText(.OwnerMobileTelephone) _
                        & "', OwnerPhone1 = '" & QuoteSqlText(.OwnerPhone1) _
                        & "',OwnerPhone2 = '" & QuoteSqlText(.OwnerId) _
                        & "', OwnerPhone3 = '" & QuoteSqlText(.FaDongJiHao) _
                        & "', RegisterTime = '" & .RegisterTime _
                        & "', EndServerTime = '" & .endSerVerTime _
                        & "',ServerCharge = " & .SerVerCharge _
                        & ", QueryPWD = '" & QuoteSqlText(.QueryPwd) _
                        & "', EmptyCostOil =" & .emptyCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                        & ", HalfCostOil = " & .halfCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                        & ", FullCostOil = " & .fullCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                        & ", VehicleEnableState = '" & vi.VehicleEnableState _
                        & "' WHERe vehiclesn = " & vi.Vsn
            End With

            Return SqlExecuteNonQuery(myConn, strSql)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateVehicleInfo")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Uses the cache first, then the database. Without forceUpdateFromDB, a cached entry is
    ''' returned and no database call is made. Otherwise the row is loaded on a new connection and
    ''' placed into the cache. If the database returns no row, the result is Nothing and any
    ''' existing cache entry is left unchanged. For example, with force = True and a cached vehicle
    ''' whose row has since been deleted, the caller gets Nothing while the stale entry stays
    ''' cached.
    ''' </summary>
    Public Function GetVehicleInfoByVsn(ByVal vsn As Integer, ByVal dbStr As String, ByVal forceUpdateFromDB As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            Dim vi1 As ClassVehicleInfo = GetVehicleInfoIndexFromInfoList(vsn)
            If forceUpdateFromDB = False Then
                If Not vi1 Is Nothing Then
                    Return vi1
                End If
            End If
            Using newconn As New SqlClient.SqlConnection(dbStr)
                newconn.Open()
                Dim vi As ClassVehicleInfo = Me.GetVehicleInfoFromDB(newconn, vsn, csn)
                If Not vi Is Nothing Then
                    If vi1 Is Nothing Then
                        ' Another thread may have cached the same Vsn between the lookup above and
                        ' this point. The ContainsKey check under the lock keeps Add from throwing
                        ' on a duplicate key, and in that race the other thread's object wins.
                        SyncLock vehicleInfoList.SyncRoot
                            If Not vehicleInfoList.ContainsKey(vi.Vsn) Then
                                vehicleInfoList.Add(vi.Vsn, vi)
                            End If
                        End SyncLock
                    Else
                        ' The vehicle was cached before, so the fresh database copy replaces it.
                        ' Callers still holding the old object do not see the new values.
                        vehicleInfoList(vi.Vsn) = vi
                    End If
                    Return vi
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, ("GetVehicleInfoByVsn"))
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Follows the same cache-then-database rule as the connection-string overload, but runs on the
    ''' caller's open connection. That connection is neither opened nor closed here.
    ''' </summary>
    Public Function GetVehicleInfoByVsn(ByVal vsn As Integer, ByVal sqlConn As SqlConnection, ByVal forceUpdateFromDB As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            Dim vi1 As ClassVehicleInfo = GetVehicleInfoIndexFromInfoList(vsn)
            If forceUpdateFromDB = False Then
                If Not vi1 Is Nothing Then
                    Return vi1
                End If
            End If
            Dim vi As ClassVehicleInfo = Me.GetVehicleInfoFromDB(sqlConn, vsn, csn)
            If Not vi Is Nothing Then
                If vi1 Is Nothing Then
                    SyncLock vehicleInfoList.SyncRoot
                        If Not vehicleInfoList.ContainsKey(vi.Vsn) Then
                            vehicleInfoList.Add(vi.Vsn, vi)
                        End If
                    End SyncLock
                Else
                    vehicleInfoList(vi.Vsn) = vi
                End If
                Return vi
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, ("GetVehicleInfoByVsn"))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up by vehicle number instead of Vsn, using the same cache rules. The cache is still
    ''' keyed by the loaded row's Vsn. If the vehicle number matched one cached object but the
    ''' database row now has another Vsn, the old entry stays and the new row is stored under its
    ''' own key.
    ''' </summary>
    Public Function GetVehicleInfoByVno(ByVal vno As String, ByVal myconn As SqlConnection, ByVal forceUpdateFromDB As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            Dim v1 As ClassVehicleInfo = GetVehicleInfoIndexFromInfoListVno(vno)
            If forceUpdateFromDB = False Then
                If Not v1 Is Nothing Then
                    Return v1
                End If
            End If
            Dim v As ClassVehicleInfo = GetVehicleInfoFromDBByVno(myconn, vno, csn)
            If Not v Is Nothing Then
                If v1 Is Nothing Then
                    SyncLock vehicleInfoList.SyncRoot
                        If vehicleInfoList.ContainsKey(v.Vsn) = False Then
                            vehicleInfoList.Add(v.Vsn, v)
                        End If
                    End SyncLock
                Else
                    vehicleInfoList(v.Vsn) = v
                End If
                Return v
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Works like the open-connection overload, but creates, opens and disposes its own connection.
    ''' The cached copy is looked up before any connection is made.
    ''' </summary>
    Public Function GetVehicleInfoByVno(ByVal vno As String, ByVal dbStr As String, ByVal forceUpdateFromDB As Boolean, ByVal csn As Integer) As ClassVehicleInfo
        Try
            Dim vi As ClassVehicleInfo = GetVehicleInfoIndexFromInfoListVno(vno)
            If forceUpdateFromDB = False Then
                If Not vi Is Nothing Then
                    Return vi
                End If
            End If
            Using newconn As New SqlClient.SqlConnection(dbStr)
                newconn.Open()
                Dim v As ClassVehicleInfo = GetVehicleInfoFromDBByVno(newconn, vno, csn)
                If Not v Is Nothing Then
                    If vi Is Nothing Then
                        SyncLock vehicleInfoList.SyncRoot
                            If vehicleInfoList.ContainsKey(v.Vsn) = False Then
                                vehicleInfoList.Add(v.Vsn, v)
                            End If
                        End SyncLock
                    Else
                        vehicleInfoList(v.Vsn) = v
                    End If

                    Return v
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoByVno")

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Scans every cached value and returns the first whose VehicleNO equals vno. If several cached
    ''' vehicles share a number, which one is returned depends on hashtable order. Returning from
    ''' inside SyncLock releases the lock.
    ''' </summary>
    Public Function GetVehicleInfoIndexFromInfoListVno(ByVal vno As String) As ClassVehicleInfo
        Try

            SyncLock vehicleInfoList.SyncRoot
                For Each vv As ClassVehicleInfo In vehicleInfoList.Values
                    If vv.VehicleNO = vno Then
                        Return vv
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, ("GetVehicleInfoIndexFromInfoListVno"))
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds the cached vehicle by comparing each value's Vsn in a linear scan under the lock. It
    ''' returns Nothing when no cached vehicle has that Vsn.
    ''' </summary>
    Public Function GetVehicleInfoIndexFromInfoList(ByVal vsn As Integer) As ClassVehicleInfo
        Try
            SyncLock vehicleInfoList.SyncRoot
                For Each vv As ClassVehicleInfo In vehicleInfoList.Values
                    If vv.Vsn = vsn Then
                        Return vv
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, ("GetVehicleInfoIndexFromInfoList"))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection to empty VehicleTmp. It returns the inner result, or -1 when opening
    ''' fails.
    ''' </summary>
    Public Function DeleteVehicleInfoTmp(ByVal dbStr As String) As Integer
        Try
            Using myConn As New SqlConnection(dbStr)
                myConn.Open()
                Return DeleteVehicleInfoTmp(myConn)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleInfoTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' TRUNCATE removes every row of VehicleTmp in one statement; no WHERE filter is possible. The
    ''' result is whatever SqlExecuteNonQuery reports, or -1 on an exception.
    ''' </summary>
    Public Function DeleteVehicleInfoTmp(ByVal myConn As SqlClient.SqlConnection) As Integer
        Try
            Dim strSql As String = "truncate table vehicleTmp"

            Return SqlExecuteNonQuery(myConn, strSql)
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

    ''' <summary>
    ''' Reads all of VehicleTmp with the same mapper used for VehicleRegInfo, so that table must
    ''' supply the same column names plus oprState.
    ''' </summary>
    Public Function GetVehicleInfoTmpListFromDB(ByVal myConn As SqlClient.SqlConnection) As List(Of ClassVehicleInfo)

        Try
            Dim strSql As String = "SELECT * FROM   VehicleTmp"
            Using dr As SqlDataReader = SqlGetReader(myConn, strSql, "GetVehicleInfoTmpListFromDB")
                strSql = Nothing
                Dim listVehicleInfo As New List(Of ClassVehicleInfo)

                While dr.Read()

                    Dim v As ClassVehicleInfo = GetVehicleInfoFromReader(dr)
                    If Not v Is Nothing Then
                        ' The shared mapper never reads oprState, so it is copied onto each
                        ' vehicle here. A failure in this assignment aborts the loop, and the
                        ' whole method then returns Nothing.
                        v.OprState = dr("oprState")
                        listVehicleInfo.Add(v)
                    End If

                End While
                Return listVehicleInfo
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoTmpListFromDB")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the first VehicleRegInfo row with this vehiclesn that maps without error, or Nothing
    ''' when no row matches. The integer is concatenated directly, so no quoting is involved.
    ''' </summary>
    Public Function GetVehicleInfoFromDB(ByVal myConn As SqlClient.SqlConnection, ByVal vsn As Integer, ByVal csn As Integer) As ClassVehicleInfo
        Try
            Dim strSql As String = "SELECT  * FROM   VehicleRegInfo  where vehiclesn=" & vsn
            Using dr As SqlDataReader = SqlGetReader(myConn, strSql, "GetVehicleInfoFromDB")
                strSql = Nothing
                While dr.Read()
                    Dim v As ClassVehicleInfo = GetVehicleInfoFromReader(dr)
                    If Not v Is Nothing Then
                        Return v
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDB")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Selects enabled vehicles whose EndServerTime is still in the future and whose VehicleNO does
    ''' not appear as a Car_Card_Number in FiveData rows with currentState other than 2. FiveData
    ''' rows with currentState 2 do not count as bindings, so their vehicles can reappear in this
    ''' list.
    ''' </summary>
    Public Function GetVehicleInfoFromDBNotBindForZenriRen(ByVal myConn As SqlClient.SqlConnection) As List(Of ClassVehicleInfo)
        Try
            Dim strSql As String = _
                "SELECT *  " & _
                            "FROM dbo.vehiclereginfo " & _
                            " WHERE     (VehicleEnableState = 1) AND (EndServerTime > GETDATE()) " & _
                            "AND VehicleNO NOT IN " & _
                            " ( SELECT    Car_Card_Number " & _
                                " FROM dbo.FiveData " & _
                                " WHERE      (currentState <> 2)) "

            Using dr As SqlDataReader = SqlGetReader(myConn, strSql, "GetVehicleInfoFromDBNotBindForZenriRen")
                strSql = Nothing
                Dim al As New List(Of ClassVehicleInfo)

                While dr.Read()
                    Dim v As ClassVehicleInfo = GetVehicleInfoFromReader(dr)
                    If Not v Is Nothing Then
                        al.Add(v)
                    End If
                End While
                Return al
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBNotBindForZenriRen")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wraps the open-connection overload. Nothing is returned both when the connection fails and
    ''' when the inner query fails.
    ''' </summary>
    Public Function GetVehicleInfoFromDBNotBindForZenriRen(ByVal dbStr As String) As List(Of ClassVehicleInfo)
        Try

            Using myConn As New SqlConnection(dbStr)
                myConn.Open()
                Return Me.GetVehicleInfoFromDBNotBindForZenriRen(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBNotBindForZenriRen")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Substring search on the trimmed vehicle number, wrapped as '%vno%'. For example, "A1"
    ''' matches "XA12" and "A1". Because % and _ in the input are not escaped, they act as
    ''' wildcards. An empty or blank vno becomes '%%' and matches every non-null vehicleno.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVnoLike(ByVal myConn As SqlClient.SqlConnection, ByVal vno As String, ByVal csn As Integer) As List(Of ClassVehicleInfo)
        Try
            Dim strSql As String = "SELECT  * FROM   VehicleRegInfo  where vehicleno like '%" & QuoteSqlText(Trim(vno)) & "%'"

            Using dr As SqlDataReader = SqlGetReader(myConn, strSql, "GetVehicleInfoFromDBByVno")
                strSql = Nothing
                Dim al As New List(Of ClassVehicleInfo)

                While dr.Read()
                    Dim v As ClassVehicleInfo = GetVehicleInfoFromReader(dr)
                    If Not v Is Nothing Then
                        al.Add(v)
                    End If
                End While
                Return al
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and delegates the LIKE search.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVnoLike(ByVal dbStr As String, ByVal vno As String, ByVal csn As Integer) As List(Of ClassVehicleInfo)
        Try

            Using myConn As New SqlConnection(dbStr)
                myConn.Open()
                Return GetVehicleInfoFromDBByVnoLike(myConn, vno, csn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVnoLike")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Exact match on the trimmed vehicle number. Only the first row that maps successfully is
    ''' returned, even if several rows share the number.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVno(ByVal myConn As SqlClient.SqlConnection, ByVal vno As String, ByVal csn As Integer) As ClassVehicleInfo
        Try
            Dim strSql As String = "SELECT * FROM   VehicleRegInfo  where vehicleno='" & QuoteSqlText(Trim(vno)) & "'"
            Using dr As SqlDataReader = SqlGetReader(myConn, strSql, "GetVehicleInfoFromDBByVno")
                strSql = Nothing
                While dr.Read()
                    Dim v As ClassVehicleInfo = GetVehicleInfoFromReader(dr)
                    If Not v Is Nothing Then
                        Return v
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the exact-match lookup. The result is Nothing when the connection
    ''' fails or no row matches.
    ''' </summary>
    Public Function GetVehicleInfoFromDBByVno(ByVal dbStr As String, ByVal vno As String, ByVal csn As Integer) As ClassVehicleInfo
        Try

            Using myConn As New SqlConnection(dbStr)
                myConn.Open()
                Return GetVehicleInfoFromDBByVno(myConn, vno, csn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleInfoFromDBByVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and lists the vehicles of one center.
    ''' </summary>
    Public Function GetVehicleListByCentersn(ByVal centerSn As Integer, ByVal db As String) As List(Of ClassVehicleInfo)
        Try

            Using myConn As New SqlConnection(db)
                myConn.Open()
                Return Me.GetVehicleListByCentersn(centerSn, myConn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses a real SQL parameter for centersn instead of concatenation, and builds its own
    ''' SqlCommand rather than going through SqlGetReader. Rows come back sorted ascending by
    ''' vehicleno. A center with no vehicles yields an empty list, not Nothing.
    ''' </summary>
    Public Function GetVehicleListByCentersn(ByVal centerSn As Integer, ByVal myConn As SqlClient.SqlConnection) As List(Of ClassVehicleInfo)
        Try
            Dim listVehicleInfo As New List(Of ClassVehicleInfo)
            Dim strOrderByStr As String = " order by vehicleno asc "
            Dim strSql As String = "SELECT  * FROM   VehicleRegInfo  where centersn = @centersn"
            strSql &= strOrderByStr
            Dim cmd As New SqlCommand(strSql, myConn)
            cmd.Parameters.AddWithValue("@centersn", centerSn)
            Using dr As SqlDataReader = cmd.ExecuteReader()
                strSql = Nothing
                strOrderByStr = Nothing
                While dr.Read()

                    Dim v As ClassVehicleInfo = GetVehicleInfoFromReader(dr)
                    If Not v Is Nothing Then
                        listVehicleInfo.Add(v)
                    End If
                End While
            End Using
            Return listVehicleInfo
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and lists every registered vehicle.
    ''' </summary>
    Public Function GetAllVehicleList(ByVal db As String) As List(Of ClassVehicleInfo)
        Try

            Using myConn As New SqlConnection(db)
                myConn.Open()
                Return Me.GetAllVehicleList(myConn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllVehicleList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the whole VehicleRegInfo table in vehicleno order without adding anything to the
    ''' cache. An empty table gives an empty list.
    ''' </summary>
    Public Function GetAllVehicleList(ByVal myConn As SqlClient.SqlConnection) As List(Of ClassVehicleInfo)
        Try
            Dim listVehicleInfo As New List(Of ClassVehicleInfo)
            Dim strOrderByStr As String = " order by vehicleno asc "
            Dim strSql As String = "SELECT  * FROM   VehicleRegInfo "
            strSql &= strOrderByStr
            Using dr As SqlDataReader = SqlGetReader(myConn, strSql, "GetAllVehicleList")
                strSql = Nothing
                strOrderByStr = Nothing
                While dr.Read()

                    Dim v As ClassVehicleInfo = GetVehicleInfoFromReader(dr)
                    If Not v Is Nothing Then
                        listVehicleInfo.Add(v)
                    End If
                End While
            End Using
            Return listVehicleInfo
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllVehicleList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the vehicles of whatever center the named user belongs to, joined on centersn. If
    ''' several UserInfo rows carry the same UserName in the same center, each vehicle appears once
    ''' per matching user row. If they are in different centers, vehicles from all those centers are
    ''' returned.
    ''' </summary>
    Public Function GetVehicleListByUsername(ByVal userName As String, ByVal myConn As SqlClient.SqlConnection) As List(Of ClassVehicleInfo)

        Try
            Dim listClassVehicleInfo As New List(Of ClassVehicleInfo)

            Dim strOrderByStr As String = " order by VehicleRegInfo.vehicleno asc "
            Dim strSql As String = "SELECT VehicleRegInfo.* FROM  VehicleRegInfo INNER JOIN  UserInfo ON VehicleRegInfo.centersn = UserInfo.Centersn where UserInfo.UserName='" + QuoteSqlText(userName) + "'"

            strSql &= strOrderByStr

            Using dr As SqlDataReader = SqlGetReader(myConn, strSql, "GetVehicleListByUsername")
                strSql = Nothing
                strOrderByStr = Nothing
                While dr.Read()

                    Dim vinfo As ClassVehicleInfo = GetVehicleInfoFromReader(dr)
                    If Not vinfo Is Nothing Then
                        listClassVehicleInfo.Add(vinfo)
                    End If
                End While
            End Using
            Return listClassVehicleInfo
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByUsername")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection and delegates the user-based lookup.
    ''' </summary>
    Public Function GetVehicleListByUsername(ByVal userName As String, ByVal dbStr As String) As List(Of ClassVehicleInfo)
        Try

            Using myconn As New SqlClient.SqlConnection(dbStr)
                myconn.Open()
                Return Me.GetVehicleListByUsername(userName, myconn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehicleListByUsername")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a ClassVehicleInfo from a DataRow using the same column mapping as
    ''' GetVehicleInfoFromReader. The difference is that ServerCharge is read with isIntDbNull and a
    ''' fifth '*' part is not read. Any conversion failure, such as a vehiclesn that cannot be
    ''' assigned to Vsn, is logged and Nothing is returned.
    ''' </summary>
    Public Function GetVehicleInfoFromPRow(ByVal prow As DataRow) As ClassVehicleInfo
        Try
            Dim vi As New ClassVehicleInfo
            With vi
                .Vsn = prow("vehiclesn")
                .GongSi = isStrDbNull(prow, "ProductModel")
                .SimNo = isStrDbNull(prow, "SimNO")
                .VehicleNO = isStrDbNull(prow, "VehicleNO")
                .VehicleType = isVtypeDbNull(prow)
                .CheJiaoHao = isStrDbNull(prow, "VehicleModel")
                .Owner = isStrDbNull(prow, "Owner")
                Dim tempStr As String = .Owner
                ' The Owner column packs extra values separated by '*': owner, insurance flag,
                ' model and colour. For example, "Owner1*True*Sedan*Red" sets Owner to "Owner1",
                ' BaoXian to True, CarModel to "Sedan" and CarColor to "Red". With no '*' present,
                ' the text stays whole in Owner.
                If tempStr IsNot Nothing Then

                    If tempStr.Contains("*") Then
                        Dim vArray() As String = tempStr.Split("*")
                        .Owner = vArray(0)
                        Try
                            ' Contains("*") guarantees that Split returns at least two parts, so
                            ' vArray(1) exists. An unparseable flag, as in "Owner1*" where the
                            ' second part is empty, makes CBool throw, and BaoXian falls back to
                            ' False.
                            .BaoXian = CBool(vArray(1))
                        Catch ex As Exception
                            .BaoXian = False
                        End Try

                        ' Model and colour are read only when at least four parts exist. With
                        ' exactly three parts, the third part is ignored.
                        If vArray.Length > 3 Then
                            .CarModel = vArray(2)
                            .CarColor = vArray(3)
                        End If
                    End If
                End If
                .OwnerAddress = isStrDbNull(prow, "OwnerAddress")
                .OwnerMobileTelephone = isStrDbNull(prow, "OwnerMobileTelephone")
                .OwnerPhone1 = isStrDbNull(prow, "OwnerPhone1")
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
            End With
            Return vi
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetvehcleInfoFromProw")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the reader's current row; the caller must already have called Read and got True. It is
    ''' Shared so it can be used without an instance, and it does not touch the cache. On any
    ''' failure it logs and returns Nothing, which the list builders above use to skip the row.
    ''' </summary>
    Public Shared Function GetVehicleInfoFromReader(ByVal reader As SqlDataReader) As ClassVehicleInfo
        Try
            Dim vi As New ClassVehicleInfo
            With vi
                .Vsn = reader("vehiclesn")
                .GongSi = isStrDbNull(reader, "ProductModel")
                .SimNo = isStrDbNull(reader, "SimNO")
                .VehicleNO = isStrDbNull(reader, "VehicleNO")
                .VehicleType = isVtypeDbNull(reader)
                .CheJiaoHao = isStrDbNull(reader, "VehicleModel")
                .Owner = isStrDbNull(reader, "Owner")
                Dim tempStr As String = .Owner
                If tempStr IsNot Nothing Then

                    If tempStr.Contains("*") Then
                        Dim vArray() As String = tempStr.Split("*")
                        .Owner = vArray(0)
                        Try
                            .BaoXian = CBool(vArray(1))
                        Catch ex As Exception
                            .BaoXian = False
                        End Try

                        ' Part counts decide which fields are set. Four parts set model and
                        ' colour. Five or more parts also set MemoInfo from the fifth part, and
                        ' anything after the fifth part is dropped.
                        If vArray.Length > 3 Then
                            .CarModel = vArray(2)
                            .CarColor = vArray(3)

                        End If
                        If vArray.Length > 4 Then
                            .MemoInfo = vArray(4)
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
                ' ServerCharge is read through the decimal helper here, whereas
                ' GetVehicleInfoFromPRow reads the same column through the integer helper.
                .SerVerCharge = isDecimalDbNull(reader, "ServerCharge")
                .emptyCostOil = isDecimalDbNull(reader, "EmptyCostOil")
                .halfCostOil = isDecimalDbNull(reader, "HalfCostOil")
                .fullCostOil = isDecimalDbNull(reader, "FullCostOil")
                .VehicleEnableState = isBooleanDbNull(reader, "VehicleEnableState")
            End With
            Return vi
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetvehcleInfoFromProw1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Deletes by vehiclesn on the caller's connection. It does not remove the vehicle from the
    ''' cache; call Remove as well to keep the cache in step.
    ''' </summary>
    Public Function DeleteVehicleByVsn(ByVal vsn As Integer, ByVal myCon As SqlClient.SqlConnection) As Integer
        Try
            Dim strSql As String = "DELETE FROM VehicleRegInfo WHERE     VehicleSN =  " & vsn

            Return SqlExecuteNonQuery(myCon, strSql)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection to delete by Vsn. The result is -1 if the connection cannot be opened.
    ''' </summary>
    Public Function DeleteVehicleByVsn(ByVal vsn As Integer, ByVal dbStr As String) As Integer

        Try
            Using myconn As New SqlConnection(dbStr)
                myconn.Open()
                Return DeleteVehicleByVsn(vsn, myconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVsn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every row with this exact vehicle number. Unlike the lookups, the number is not
    ''' trimmed first, so surrounding spaces must match the stored value.
    ''' </summary>
    Public Function DeleteVehicleByVno(ByVal vno As String, ByVal myCon As SqlClient.SqlConnection) As Integer
        Try
            Dim strSql As String = "DELETE FROM VehicleRegInfo WHERE     vehicleno = '" + QuoteSqlText(vno) + "'"

            Return SqlExecuteNonQuery(myCon, strSql)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVno")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection to delete by vehicle number.
    ''' </summary>
    Public Function DeleteVehicleByVno(ByVal vno As String, ByVal dbStr As String) As Integer

        Try
            Using myconn As New SqlConnection(dbStr)
                myconn.Open()
                Return DeleteVehicleByVno(vno, myconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteVehicleByVno")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Inserts a new row for center csn and returns what SqlExecuteNonQuery reports, or -1 on
    ''' failure. The new vehiclesn is not returned and the cache is not updated. Several values
    ''' ignore vi: RegisterTime is the current time, EndServerTime is exactly one year later, and
    ''' VehicleEnableState is always True. For example, a vehicle registered on 29 February gets an
    ''' end date of 28 February the next year, because DateAdd clamps to the month's last day.
    ''' </summary>
    Public Function InsertVehicle(ByVal vi As ClassVehicleInfo, ByVal csn As Integer, ByVal sqlConn As SqlConnection) As Integer
        Try
            With vi
                Dim strSql As String = "INSERT INTO VehicleRegInfo " & _
                        " (centersn, ProductModel, SimNO, VehicleNO, VehicleType, VehicleModel, Owner, OwnerAddress," & _
                        " OwnerMobileTelephone, OwnerPhone1, OwnerPhone2, OwnerPhone3, RegisterTime, EndServerTime, ServerCharge," & _
                        " QueryPWD, EmptyCostOil, HalfCostOil, FullCostOil, VehicleEnableState)" & _
                            " VALUES (" & csn & ",'" _
                                        & QuoteSqlText(.GongSi) & "','" _
                                        & QuoteSqlText(.SimNo) & "','" _
                                        & QuoteSqlText(.VehicleNO) & "','" _
                                        & .VehicleType & "','" _
                                        & QuoteSqlText(.CheJiaoHao) & "','" _
                                        & QuoteSqlText(.GetExtOwner) & "','" _
                                        & QuoteSqlText(.OwnerAddress) & "','" _
                                        & QuoteSqlText(.OwnerMobileTelephone) & "','" _
                                        & QuoteSqlText(.OwnerPhone1) & "','" _
                                        & QuoteSqlText(.OwnerId) & "','" _
                                        & QuoteSqlText(.FaDongJiHao) & "','" _
                                        & Now() & "','" _
                                        & DateAdd(DateInterval.Year, 1, Now()) & "','" _
                                        & .SerVerCharge & "','" _
                                        & QuoteSqlText(.QueryPwd) & "','" _
                                       & .emptyCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & "','" _
                                       & .halfCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & "','" _
                                      & .fullCostOil.ToString(System.Globalization.CultureInfo.InvariantCulture) & "','" _
                                      & True & "')"


                Return SqlExecuteNonQuery(sqlConn, strSql)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, ("InsertVehicle"))
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection and delegates the insert. The result is -1 when opening fails.
    ''' </summary>
    Public Function InsertVehicle(ByVal vi As ClassVehicleInfo, ByVal csn As Integer, ByVal dbStr As String) As Integer
        Try
            Using myconn As New SqlConnection(dbStr)
                myconn.Open()
                Return InsertVehicle(vi, csn, myconn)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertVehicle")
        End Try
        Return -1
    End Function

End Class
