''' <summary>
''' Reads and writes rows of the TangCiLog table as ClassTangCiLog objects, implementing
''' InterfaceSqlCommon(Of ClassTangCiLog). Most operations come in pairs. An overload taking a
''' connection string opens a SqlConnection inside a Using block and delegates to an overload taking
''' a connection that is already open. That overload builds the SQL text, runs it through ModuleSql
''' and maps each reader row with GetClassFromReader. Exceptions are written to My.Application.Log
''' and become a sentinel instead of propagating: Nothing for queries and -1 for Delete, Insert and
''' Update. Several Private interface members only forward to public methods with other names, so
''' they are reachable only through an InterfaceSqlCommon reference.
''' </summary>
Public Class ClassTangCiLogManager
    Implements InterfaceSqlCommon(Of ClassTangCiLog)

    ''' <summary>
    ''' The connection is disposed when the Using block is left, including through the Return. A
    ''' failure to open the connection, or any error the inner overload lets escape, is logged here
    ''' and turns into Nothing.
    ''' </summary>
    Public Function GetTransOrdersByDate(ByVal dbStr As String, ByVal st As Date, ByVal et As Date, ByVal orderSn As Integer) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetTransOrdersByDate(sqlCon, st, et, orderSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTransOrdersByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns rows of one orderSn whose createdate lies strictly between st and et, oldest first.
    ''' For example, with st 08:00 and et 09:00, a row created at exactly 08:00 or 09:00 is left
    ''' out. The connection must already be open, because this overload never opens it.
    ''' </summary>
    Public Function GetTransOrdersByDate(ByVal sqlCon As SqlClient.SqlConnection, ByVal st As Date, ByVal et As Date, ByVal orderSn As Integer) As List(Of ClassTangCiLog)
        Try
            ' Both bounds go through ToSqlDateText and are quoted as literals. The comparison is >
            ' and <, so neither end of the window is inclusive.
            Dim sqlText As String = "select * from tangcilog where (createdate>'" & ToSqlDateText(st) & "' and createdate<'" & ToSqlDateText(et) & "') and orderSn=" & orderSn & " order by createdate asc"

            Dim rtList As New List(Of ClassTangCiLog)
            Using dr As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlCon, sqlText, "GetTransOrdersByDate")
                While dr.Read
                    ' GetClassFromReader logs and returns Nothing when any column fails to
                    ' convert. Such a row is skipped instead of aborting the read, so the list can
                    ' be shorter than the number of rows the query matched.
                    Dim t As ClassTangCiLog = GetClassFromReader(dr)
                    If Not t Is Nothing Then
                        rtList.Add(t)
                    End If
                End While
            End Using
            ' An empty list means nothing matched, while Nothing from this method means an
            ' exception occurred. Callers must tell these two cases apart.
            Return rtList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTransOrdersByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Wraps the window-only overload below, owning the connection for the duration of the call,
    ''' just as the orderSn overload does.
    ''' </summary>
    Public Function GetTransOrdersByDate(ByVal dbStr As String, ByVal st As Date, ByVal et As Date) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetTransOrdersByDate(sqlCon, st, et)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTransOrdersByDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the full history of every tcName that has at least one row inside the window, not
    ''' only the rows inside it. For example, if tcName A has rows at 07:00 and 08:30, a 08:00–09:00
    ''' window returns both rows, because the 08:30 row qualifies A.
    ''' </summary>
    Public Function GetTransOrdersByDate(ByVal sqlCon As SqlClient.SqlConnection, ByVal st As Date, ByVal et As Date) As List(Of ClassTangCiLog)
        Try
            ' The subquery only selects the set of tcName values. The outer query has no date
            ' filter, so rows before st or after et are included for those names.
            Dim sqlText As String = "select * from tangcilog where tcname in  (select distinct tcname from tangcilog where createdate>'" & ToSqlDateText(st) & "' and createdate<'" & ToSqlDateText(et) & "') order by createdate asc"

            Dim rtList As New List(Of ClassTangCiLog)
            Using dr As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlCon, sqlText, "GetTransOrdersByDate")
                While dr.Read
                    Dim t As ClassTangCiLog = GetClassFromReader(dr)
                    If Not t Is Nothing Then
                        rtList.Add(t)
                    End If
                End While
            End Using
            Return rtList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTransOrdersByDate")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Owns the connection for the integer overload below. Because VB picks the overload by
    ''' argument type, passing an Integer reaches the TangCiSet join, whereas a String reaches the
    ''' tcName lookup.
    ''' </summary>
    Public Function GetUnFinishTransOrders(ByVal dbStr As String, ByVal orderSn As Integer) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetUnFinishTransOrders(sqlCon, orderSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnFinishTransOrders")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The filter is on TangCiSet.ordersn, not on the log's own orderSn. A log row is therefore
    ''' returned when its tcname has a TangCiSet row for that order. Each matching TangCiSet row
    ''' with the same tcname produces another copy of the log row.
    ''' </summary>
    Public Function GetUnFinishTransOrders(ByVal sqlCon As SqlClient.SqlConnection, ByVal orderSn As Integer) As List(Of ClassTangCiLog)
        Try
            Dim sqlText As String = "SELECT TangCiLog.*  FROM TangCiLog INNER JOIN  TangCiSet ON TangCiLog.tcname = TangCiSet.tcname where tangciset.ordersn=" & orderSn & " order by TangCiLog.createdate asc"

            Dim rtList As New List(Of ClassTangCiLog)
            Using dr As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlCon, sqlText, "GetUnFinishTransOrders")
                While dr.Read
                    Dim t As ClassTangCiLog = GetClassFromReader(dr)
                    If Not t Is Nothing Then
                        rtList.Add(t)
                    End If
                End While
            End Using
            Return rtList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnFinishTransOrders")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Owns the connection for the String overload, in the same way as the other wrappers in this
    ''' class.
    ''' </summary>
    Public Function GetUnFinishTransOrders(ByVal dbStr As String, ByVal tcName As String) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetUnFinishTransOrders(sqlCon, tcName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnFinishTransOrders")
        End Try
        Return Nothing
    End Function
    Public Function GetUnFinishTransOrders(ByVal sqlCon As SqlClient.SqlConnection, ByVal tcName As String) As List(Of ClassTangCiLog)
        Try
            ' The name is trimmed, and each single quote is doubled so that it stays inside the
            ' quoted literal; for example, a'b becomes a''b. No date or state condition applies,
            ' so every row for that tcName is returned.
            Dim sqlText As String = "SELECT TangCiLog.*  FROM TangCiLog  where tcName='" & Replace(Trim(tcName), "'", "''") & "' order by TangCiLog.createdate asc"

            Dim rtList As New List(Of ClassTangCiLog)
            Using dr As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlCon, sqlText, "GetUnFinishTransOrders")
                While dr.Read
                    Dim t As ClassTangCiLog = GetClassFromReader(dr)
                    If Not t Is Nothing Then
                        rtList.Add(t)
                    End If
                End While
            End Using
            Return rtList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUnFinishTransOrders")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns whatever the connection overload returns, or -1 if opening the connection fails.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Delete
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return Delete(sqlCon, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' A Nothing t raises an exception on t.logSn, which is caught here and returns -1.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Delete
        Try
            ' Only logSn identifies the row, so the other fields of t have no effect on what is
            ' deleted.
            Dim sqlText As String = "delete  from TangCiLog where logSn=" & t.logSn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sqlText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_Delete ")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The interface's integer flag is treated as a logSn. This member has no access modifier, so
    ''' it is Public and can be called directly as well as through the interface.
    ''' </summary>
    Function DeleteByFlag(ByVal dbStr As String, ByVal logSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).DeleteByFlag
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return DeleteBylogSn(sqlCon, logSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_DeleteBylogSn ")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Runs the same statement as Delete(sqlConn, t) but starts from the raw key. The result is
    ''' what ModuleSql.SqlExecuteNonQuery returns, or -1 on an exception.
    ''' </summary>
    Public Function DeleteBylogSn(ByVal sqlConn As SqlClient.SqlConnection, ByVal logSn As Integer) As Integer
        Try
            Dim sqlText As String = "delete  from TangCiLog where logSn=" & logSn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sqlText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ DeleteBylogSn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Private, so only callers holding an InterfaceSqlCommon reference reach this connection-based
    ''' form.
    ''' </summary>
    Private Function DeleteByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal logSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).DeleteByFlag
        Return DeleteBylogSn(sqlConn, logSn)
    End Function


    ''' <summary>
    ''' The integer form of GetClassByFlag looks up a single row by logSn on a connection it opens
    ''' itself.
    ''' </summary>
    Function GetClassByFlag(ByVal dbStr As String, ByVal logSn As Integer) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassByFlag
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetClassBylogSn(sqlCon, logSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassBylogSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the zoneName lookup. A connection failure and "no such zone" both end
    ''' as Nothing.
    ''' </summary>
    Public Function GetClassByzoneNameNotUse(ByVal dbStr As String, ByVal zoneName As String) As ClassTangCiLog
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetClassByzoneNameNotUse(sqlCon, zoneName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassByzoneNameNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' For the string-key form of the interface, the flag is interpreted as a zoneName.
    ''' </summary>
    Private Function GetClassByFlag(ByVal dbStr As String, ByVal zoneName As String) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassByFlag
        Return GetClassByzoneNameNotUse(dbStr, zoneName)
    End Function

    Public Function GetClassByzoneNameNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal zoneName As String) As ClassTangCiLog
        Try
            ' The zoneName is trimmed and its quotes doubled. There is no ORDER BY, so when
            ' several rows share a zoneName, the server decides which one comes first.
            Dim sqlText As String = "select * from TangCiLog where zoneName='" & Replace(Trim(zoneName), "'", "''") & "'"
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlText, "GetClassByzoneNameNotUse")
                ' Only the first row is read. If the reader is empty, control falls past the Using
                ' block to Nothing, the same result an error gives.
                If r.Read() Then
                    Return GetClassFromReader(r)
                End If

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassByzoneNameNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' This is the connection-based string-key interface member, forwarding to the zoneName lookup.
    ''' </summary>
    Private Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal zoneName As String) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassByFlag
        Return GetClassByzoneNameNotUse(sqlConn, zoneName)
    End Function

    ''' <summary>
    ''' Opens a connection for the orderName list and returns Nothing if that fails.
    ''' </summary>
    Public Function GetClassListByOrderName(ByVal dbStr As String, ByVal orderName As String) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetClassListByOrderName(sqlCon, orderName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassListByOrderName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches orderName exactly after trimming the argument, with no ORDER BY, so the row order is
    ''' whatever the server produces.
    ''' </summary>
    Public Function GetClassListByOrderName(ByVal sqlConn As SqlClient.SqlConnection, ByVal orderName As String) As List(Of ClassTangCiLog)
        Try
            Dim sqlText As String = "select * from TangCiLog where orderName='" & Replace(Trim(orderName), "'", "''") & "'"
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlText, "GetClassListByOrderName")
                Dim rtList As New List(Of ClassTangCiLog)
                While r.Read
                    Dim tc As ClassTangCiLog = GetClassFromReader(r)
                    If Not tc Is Nothing Then rtList.Add(tc)
                End While
                ' Returning inside the Using block still disposes the reader before the list
                ' reaches the caller.
                Return rtList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassListByOrderName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing both when no row has this logSn and when the query or mapping throws.
    ''' </summary>
    Public Function GetClassBylogSn(ByVal sqlConn As SqlClient.SqlConnection, ByVal logSn As Integer) As ClassTangCiLog
        Try
            Dim sqlText As String = "select * from TangCiLog where logSn=" & logSn
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlText, "GetClassBylogSn")
                If r.Read() Then
                    Return GetClassFromReader(r)
                End If

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_GetClassBylogSn ")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' For the connection-based integer form of the interface, the flag is interpreted as a logSn.
    ''' </summary>
    Private Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal logSn As Integer) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassByFlag
        Return GetClassBylogSn(sqlConn, logSn)
    End Function

    ''' <summary>
    ''' Maps the reader's current row, so the caller must already have called Read and received
    ''' True. Columns are read by name, so their order in the SELECT does not matter, but all
    ''' seventeen must be present. A DBNull in any of them makes the conversion throw, and the
    ''' method then returns Nothing instead of a partly filled object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassTangCiLog Implements InterfaceSqlCommon(Of ClassTangCiLog).GetClassFromReader
        Try
            Dim rtClass As ClassTangCiLog
            rtClass = New ClassTangCiLog
            With rtClass
                ' CDate, CInt and CDbl depend on the column types matching the target types. For
                ' example, a createDate stored as text would go through a culture-dependent parse.
                .createDate = CDate(r("createDate"))
                .logSn = CInt(r("logSn"))
                .mile = CDbl(r("mile"))
                .oil = CDbl(r("oil"))
                .temp = CDbl(r("temp"))
                .vehiclesn = CInt(r("vehiclesn"))
                .voltage = CDbl(r("voltage"))
                ' Trim removes leading and trailing spaces, such as the padding of fixed-width
                ' text columns, so later equality checks against trimmed input line up.
                .zoneName = Trim(CStr(r("zoneName")))
                .zoneSn = CInt(r("zoneSn"))
                ' Byte-valued states pass through CByte before becoming EnumZoneState. A stored
                ' number outside 0–255 throws, while a byte with no named enum member is still
                ' accepted.
                .zoneState = CType(CByte(r("zoneState")), EnumZoneState)
                .OrderName = Trim(CStr(r("OrderName")))
                ' CType to Integer and Double behaves like CInt and CDbl here, so orderSn, lng and
                ' lat follow the same null and type rules as the other numeric columns.
                .orderSn = CType(r("orderSn"), Integer)
                .isValid = CType(CByte(r("isValid")), EnumIsValideGps)
                .lng = CType(r("lng"), Double)
                .lat = CType(r("lat"), Double)
                .tcName = Trim(CType(r("tcName"), String))
                ' tcState is the last field set. Any conversion failure before this point discards
                ' the whole object through the Catch.
                .tcState = CType(CByte(r("tcState")), EnumTransState)
            End With
            Return rtClass
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The integer form of GetListByFlag filters on centersn. That column is never copied into
    ''' ClassTangCiLog, so the returned objects do not show which center they matched.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassTangCiLog) Implements InterfaceSqlCommon(Of ClassTangCiLog).GetListByFlag
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return GetListBycentersnNotUse(sqlCon, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetListBycentersnNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds one object per row that has the given centersn, skipping rows whose mapping fails,
    ''' and returns an empty list when there are none.
    ''' </summary>
    Public Function GetListBycentersnNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal centersn As Integer) As List(Of ClassTangCiLog)
        Try
            Dim sqlText As String = "select * from TangCiLog where centersn=" & centersn
            Dim rtList As New List(Of ClassTangCiLog)
            Using r As SqlClient.SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlText, "GetListBycentersnNotUse")
                While r.Read
                    Dim tc As ClassTangCiLog = GetClassFromReader(r)
                    If Not tc Is Nothing Then rtList.Add(tc)
                End While
            End Using
            Return rtList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetListBycentersnNotUse")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Private, so only callers holding an InterfaceSqlCommon reference reach this connection-based
    ''' centersn lookup.
    ''' </summary>
    Private Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal centersn As Integer) As List(Of ClassTangCiLog) Implements InterfaceSqlCommon(Of ClassTangCiLog).GetListByFlag
        Return GetListBycentersnNotUse(sqlConn, centersn)
    End Function

    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTangCiLog)
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTangCiLog) Implements InterfaceSqlCommon(Of ClassTangCiLog).GetListByFlag
        Return GetListByFlagNotUse(dbStr, flag)
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As List(Of ClassTangCiLog)
        Try
            Dim sqlText As String = "select * from TangCiLog"

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function
    Private Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As List(Of ClassTangCiLog) Implements InterfaceSqlCommon(Of ClassTangCiLog).GetListByFlag
        Return GetListByFlagNotUse(sqlConn, flag)
    End Function


    ''' <summary>
    ''' Returns the inserted-row result from the connection overload, or -1 if opening the
    ''' connection fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Insert
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return Insert(sqlCon, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Insert")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' createDate is always taken from Now, not from t.createDate, and logSn is not in the column
    ''' list. The values of both fields on t are therefore ignored.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Insert
        Try
            Dim tc As ClassTangCiLog = t

            ' Converting the enum to Byte puts its numeric value into the SQL, matching the CByte
            ' read back in GetClassFromReader.
            Dim zoneState As Byte = tc.zoneState
            Dim tcState As Byte = tc.tcState
            ' Every Double goes through InvariantCulture, so the decimal separator is always '.'.
            ' Under a culture that writes 12,5, the comma would otherwise split one value into two
            ' SQL values. zoneName has its quotes escaped but is not trimmed, unlike orderName and
            ' tcName, so the reader's Trim is what removes its spaces.
            Dim sqlText As String = "INSERT INTO TangCiLog " & _
                                    " (vehiclesn, createDate, zoneName, zoneState, zoneSn, mile, oil, temp, voltage, orderName, orderSn, " & _
                                    " tcName, lng, lat, isValid, tcState) " & _
                                    " VALUES  " & _
                                    " (" & tc.vehiclesn & ",'" & ToSqlDateText(Now) & "','" & Replace(tc.zoneName, "'", "''") & "'," & zoneState & "," & tc.zoneSn & "," _
                                    & tc.mile.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & tc.oil.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & tc.temp.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & tc.voltage.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & Replace(Trim(tc.OrderName), "'", "''") & "'," & tc.orderSn & ",'" _
                                    & Replace(Trim(tc.tcName), "'", "''") & "'," & tc.lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & tc.lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & tc.isValid & ", " & tc.tcState & ") "
            ' The result is whatever ModuleSql.SqlExecuteNonQuery reports. A Nothing t, or any
            ' failure while building or running the statement, yields -1.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sqlText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the connection overload's result, or -1 if opening the connection fails.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Update
        Try
            Using sqlCon As New SqlClient.SqlConnection(dbStr)
                sqlCon.Open()
                Return Update(sqlCon, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Update")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Rewrites every mapped column of the row whose logSn equals t.logSn. If no row has that key,
    ''' nothing changes. All fields on t, including the defaults, overwrite what is stored.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTangCiLog) As Integer Implements InterfaceSqlCommon(Of ClassTangCiLog).Update
        Try
            Dim tc As ClassTangCiLog = t

            Dim zoneState As Byte = tc.zoneState

            ' createDate is reset to Now on each update. That moves the row to the end of the
            ' createdate-ordered queries and can move it into or out of the windows used by
            ' GetTransOrdersByDate.
            Dim sqlText As String = "UPDATE    TangCiLog  SET   vehiclesn =" & tc.vehiclesn & ", createDate ='" & ToSqlDateText(Now) & "', " _
                                    & "zoneName ='" & Replace(tc.zoneName, "'", "''") & "', zoneState =" & zoneState & ", zoneSn =" & tc.zoneSn & ", " _
                                    & "mile =" & tc.mile.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", oil =" & tc.oil.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", temp =" & tc.temp.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", voltage =" & tc.voltage.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", " _
                                    & "orderName='" & Replace(Trim(tc.OrderName), "'", "''") & "', orderSn= " & tc.orderSn & ",isValid= " & tc.isValid _
                                    & " ,tcName= '" & Replace(Trim(tc.tcName), "'", "''") & "', lng= " & tc.lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", lat= " & tc.lat.ToString(System.Globalization.CultureInfo.InvariantCulture) _
                                    & " ,tcState= " & tc.tcState & " where logSn=" & tc.logSn
            ' -1 signals an exception, so a caller checking for success must compare against the
            ' value ModuleSql returns rather than only test for non-negative.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sqlText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTangCiLogManager_ Update")
        End Try
        Return -1
    End Function

End Class
