' Reads, inserts, updates and deletes rows of the roadOrders table, reads and empties the
' roadOrdersTmp table, and maps each result row to a ClassRoadOrders object. Nearly every
' operation comes as a pair. One overload takes a connection string, opens and disposes its own
' SqlConnection, and hands off to an overload that takes an already open SqlConnection, which the
' caller owns and must open first. The database methods never let an exception escape: each catch
' logs it at Critical level through My.Application.Log, and the method then returns -1 for counts
' or Nothing for objects and lists. Insert and Update both stamp createDate with the current time,
' and GetLastBycentersn orders by that column.
Imports System.Data.SqlClient
''' <summary>
''' Declares no fields, so one instance can serve any number of calls; all state lives in the
''' connection passed in or opened per call.
''' </summary>
Public Class ClassRoadOrdersManager
    Implements InterfaceSqlCommon(Of ClassRoadOrders)

    ''' <summary>
    ''' Return inside the Using block still disposes the connection before the value leaves. The
    ''' inner overload catches its own errors, so -1 here comes only from creating or opening the
    ''' connection, or is passed up from the inner call.
    ''' </summary>
    Public Function TruncateTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.TruncateTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ TruncateTmp")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs TRUNCATE TABLE on roadOrdersTmp over the caller's open connection and returns what
    ''' SqlExecuteNonQuery reports; -1 means the call threw and the exception was logged.
    ''' </summary>
    Public Function TruncateTmp(ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim strsql As String = "truncate table roadOrdersTmp"
            Return SqlExecuteNonQuery(sqlConn, strsql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_TruncateTmp ")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' An empty roadOrdersTmp gives an empty list, while Nothing means the connection could not be
    ''' opened or the read failed, so callers should test for Nothing before counting.
    ''' </summary>
    Public Function GetListFromTmp(ByVal dbStr As String) As List(Of ClassRoadOrders)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListFromTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses GetClassFromReaderTmp rather than GetClassFromReader because staged rows carry oprState
    ''' and are mapped without createMan.
    ''' </summary>
    Public Function GetListFromTmp(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassRoadOrders)
        Try
            Dim strsql As String = "select * from roadOrdersTmp"
            Dim result As New List(Of ClassRoadOrders)
            ' The reader is disposed by Using before the list is returned, so the list is fully
            ' built and does not depend on the reader staying open.
            Using r As SqlDataReader = SqlGetReader(sqlConn, strsql, "GetListFromTmp")
                Dim t As ClassRoadOrders = Nothing
                While r.Read
                    t = GetClassFromReaderTmp(r)
                    ' The mapper returns Nothing for a row it could not convert, and that row is
                    ' skipped, so one bad row shortens the list instead of failing the whole read.
                    If t IsNot Nothing Then
                        result.Add(t)
                    End If
                End While
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListFromTmp")
        End Try
        Return Nothing
    End Function

    '下面函数是从roadorders查询
    Public Function GetListFromRoadOrders(ByVal dbStr As String) As List(Of ClassRoadOrders)
        ' Same open, hand off and dispose pattern, here for the whole roadOrders table with no
        ' filter.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListFromRoadOrders(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListFromRoadOrders")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns every order in roadOrders regardless of centersn; rows that fail in
    ''' GetClassFromReader are left out, the same as in GetListFromTmp.
    ''' </summary>
    Public Function GetListFromRoadOrders(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassRoadOrders)
        Try
            Dim strsql As String = "select * from roadOrders"
            Dim result As New List(Of ClassRoadOrders)
            Using r As SqlDataReader = SqlGetReader(sqlConn, strsql, "GetListFromRoadOrders")
                Dim t As ClassRoadOrders = Nothing
                While r.Read
                    t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        result.Add(t)
                    End If
                End While
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListFromRoadOrders")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the zero-based index of the first order whose ZoneSnListArr contains zoneSn, passing
    ''' over any order whose orderSn equals excludeOrdersn, or -1 when none matches. Example: orders
    ''' orderSn 5 with zones {1,2} and orderSn 7 with zones {2,3}, zoneSn 2, excludeOrdersn 5: index
    ''' 0 is passed over because its orderSn is 5, index 1 matches, and 1 is returned. There is no
    ''' Try here, so a Nothing list throws straight to the caller instead of being logged.
    ''' </summary>
    Public Function IsRoadOrdersContainsZonesn(ByVal roadOrders As List(Of ClassRoadOrders), ByVal zoneSn As Integer, ByVal excludeOrdersn As Integer) As Integer
        Dim retCode As Integer = 0
        For Each t As ClassRoadOrders In roadOrders
            If t.ZoneSnListArr.Contains(zoneSn) And t.orderSn <> excludeOrdersn Then
                Return retCode
            End If
            ' retCode counts the orders already passed, so it equals the index of the current
            ' order when the match returns.
            retCode += 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Only t.orderSn is used to choose the row; the other fields of t play no part.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Removes the roadOrders rows whose orderSn equals t.orderSn and returns SqlExecuteNonQuery's
    ''' result. A Nothing t throws inside the Try and also ends in a logged -1.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Delete
        Try
            Dim strsql As String = "delete  from roadOrders where orderSn=" & t.orderSn
            Return SqlExecuteNonQuery(sqlConn, strsql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_Delete ")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 根据sn删除
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal orderSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).DeleteByFlag
        ' The flag here is orderSn. The work goes to DeleteByorderSn, the same delete as Delete
        ' without needing a ClassRoadOrders object.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.DeleteByorderSn(sqlConn, orderSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_DeleteByorderSn ")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 根据sn删除
    ''' </summary>
    Public Function DeleteByorderSn(ByVal sqlConn As SqlConnection, ByVal orderSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).DeleteByFlag
        ' Same DELETE statement as Delete(sqlConn, t), keyed by the integer alone.
        Try
            Dim strsql As String = "delete  from roadOrders where orderSn=" & orderSn
            Return SqlExecuteNonQuery(sqlConn, strsql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ DeleteByorderSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Looks up an order by orderName, not by orderSn, and hands off to GetClassByorderName on a
    ''' connection opened here.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal orderName As String) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByorderName(sqlConn, orderName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassByorderName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing both when no row matches and when the query fails, so the result alone
    ''' cannot tell the two apart.
    ''' </summary>
    Public Function GetClassByorderSn(ByVal sqlConn As SqlConnection, ByVal orderSn As Integer) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassByFlag
        Try
            Dim strsql As String = "select * from roadOrders where orderSn=" & orderSn
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, strsql, "GetClassByorderSn")
                ' Only the first row is mapped; any further rows with the same orderSn are
                ' ignored.
                If r.Read Then
                    Return GetClassFromReader(r)
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_GetClassByorderSn ")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the lookup by orderSn; errors in the lookup are already logged
    ''' there.
    ''' </summary>
    Public Function GetClassByorderSn(ByVal dbStr As String, ByVal orderSn As Integer) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByorderSn(sqlConn, orderSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassByorderSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Narrows the orderSn lookup to one centersn. A row whose orderSn matches but whose centersn
    ''' differs gives Nothing, the same as a missing row.
    ''' </summary>
    Public Function GetClassByorderSnCsn(ByVal sqlConn As SqlConnection, ByVal orderSn As Integer, ByVal csn As Integer) As ClassRoadOrders
        Try
            Dim strsql As String = "select * from roadOrders where orderSn=" & orderSn & " and centersn=" & csn
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, strsql, "GetClassByorderSnCsn")
                If r.Read Then
                    Return GetClassFromReader(r)
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_GetClassByorderSnCsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection, hands off, and disposes the connection, like the other wrappers.
    ''' </summary>
    Public Function GetClassByorderSnCsn(ByVal dbStr As String, ByVal orderSn As Integer, ByVal csn As Integer) As ClassRoadOrders
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByorderSnCsn(sqlConn, orderSn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassByorderSnCsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' orderName is trimmed before it is bound to the parameter. When several orders share the
    ''' name, only the first row the server returns is mapped.
    ''' </summary>
    Public Function GetClassByorderName(ByVal sqlConn As SqlConnection, ByVal orderName As String) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassByFlag
        Try
            Dim strsql As String = "select * from roadOrders where orderName=@orderName"
            Using cmd As New SqlCommand(strsql, sqlConn)
                cmd.Parameters.AddWithValue("@orderName", Trim(orderName))
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    If r.Read Then
                        Return GetClassFromReader(r)
                    End If
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassByorderName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies seven columns of the current roadOrders row onto a new ClassRoadOrders; it does not
    ''' advance the reader, so callers call Read first. If a column is absent from the result set or
    ''' its value cannot be converted to the property's type, the exception is logged and Nothing is
    ''' returned, and the list readers then skip that row.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassRoadOrders Implements InterfaceSqlCommon(Of ClassRoadOrders).GetClassFromReader
        Try
            Dim result As New ClassRoadOrders()
            With result
                .centersn = r("centersn")
                .createDate = r("createDate")
                ' Trim strips leading and trailing spaces from the stored name, so a name saved
                ' with padding comes back without it.
                .orderName = Trim(r("orderName"))
                .orderSn = r("orderSn")
                .zoneList = r("zoneList")
                .createMan = r("createMan")
                .avoidZoneList = r("avoidZoneList")
            End With
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Like GetClassFromReader, but for roadOrdersTmp rows: it also reads oprState and does not
    ''' read createMan. The staged result set therefore needs an oprState column but no createMan
    ''' column.
    ''' </summary>
    Public Function GetClassFromReaderTmp(ByVal r As SqlClient.SqlDataReader) As ClassRoadOrders
        Try
            Dim result As New ClassRoadOrders()
            With result
                .centersn = r("centersn")
                .createDate = r("createDate")
                .oprState = r("oprState") '操作状态
                .orderName = Trim(r("orderName")) '订单名称
                .orderSn = r("orderSn")
                .zoneList = r("zoneList") '订单中包含的片区集合
                .avoidZoneList = r("avoidZoneList") '避行片区集合
            End With
            Return result
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetClassFromReaderTmp")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Implements GetListByFlag with centersn as the flag and hands off to GetListBycentersn.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassRoadOrders) Implements InterfaceSqlCommon(Of ClassRoadOrders).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListBycentersn(sqlConn, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListBycentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns all orders with this centersn: an unknown centersn gives an empty list, and a
    ''' failure gives Nothing.
    ''' </summary>
    Public Function GetListBycentersn(ByVal sqlConn As SqlConnection, ByVal centersn As Integer) As List(Of ClassRoadOrders) Implements InterfaceSqlCommon(Of ClassRoadOrders).GetListByFlag
        Try
            Dim strsql As String = "select * from roadOrders where centersn=" & centersn
            Dim result As New List(Of ClassRoadOrders)
            Using r As SqlDataReader = SqlGetReader(sqlConn, strsql, "GetListBycentersn")
                Dim t As ClassRoadOrders = Nothing
                While r.Read
                    t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        result.Add(t)
                    End If
                End While
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListBycentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for GetListByVsn and disposes it once the list is built.
    ''' </summary>
    Public Function GetListByVsn(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassRoadOrders)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByVsn(sqlConn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListByVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Because this is an inner join, orders with no TangCiSet row never appear, and an order
    ''' linked to the same vsn by two TangCiSet rows appears twice in the list.
    ''' </summary>
    Public Function GetListByVsn(ByVal sqlConn As SqlConnection, ByVal vsn As Integer) As List(Of ClassRoadOrders)
        Try
            Dim strsql As String = "SELECT roadOrders.*  FROM roadOrders INNER JOIN " & _
                            " TangCiSet ON roadOrders.orderSn = TangCiSet.orderSn " & _
                            " WHERE     (TangCiSet.vsn = " & vsn & ") "
            Dim result As New List(Of ClassRoadOrders)
            Using r As SqlDataReader = SqlGetReader(sqlConn, strsql, "GetListBycentersn")
                Dim t As ClassRoadOrders = Nothing
                While r.Read
                    t = GetClassFromReader(r)
                    If t IsNot Nothing Then
                        result.Add(t)
                    End If
                End While
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListByVsn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for GetLastBycentersn; Nothing means the connection failed, the lookup
    ''' failed, or no row matched.
    ''' </summary>
    Public Function GetLastBycentersn(ByVal dbStr As String, ByVal centersn As Integer, ByVal orderName As String) As ClassRoadOrders
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetLastBycentersn(sqlConn, centersn, orderName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetLastBycentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetLastBycentersn(ByVal sqlConn As SqlConnection, ByVal centersn As Integer, ByVal orderName As String) As ClassRoadOrders
        Try
            ' TOP 1 with ORDER BY createDate DESC picks the newest row for this centersn and name.
            ' Insert and Update both write the current time into createDate, so this is the most
            ' recently inserted or updated row. When two rows share the same createDate, the query
            ' does not fix which one comes back.
            Dim strsql As String = "select top 1 * from roadOrders where centersn=" & centersn & " and orderName=@orderName order by createDate desc"
            Using cmd As New SqlCommand(strsql, sqlConn)
                cmd.Parameters.AddWithValue("@orderName", Trim(orderName))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    If r.Read() Then
                        Return GetClassFromReader(r)
                    End If
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetLastBycentersn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassRoadOrders) Implements InterfaceSqlCommon(Of ClassRoadOrders).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As String) As List(Of ClassRoadOrders) Implements InterfaceSqlCommon(Of ClassRoadOrders).GetListByFlag
        Try
            Dim strsql As String = "select * from roadOrders"
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Inserts t on a connection opened here; -1 comes from a failed open or is passed up from the
    ''' inner overload.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Adds one roadOrders row and returns the affected row count, or -1 after logging a failure.
    ''' orderSn is not in the column list, so whatever t.orderSn holds is ignored, the row gets
    ''' whatever value the table supplies, and t is not given that value.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Insert
        Try
            With t
                Dim strsql As String = "INSERT INTO roadOrders " & _
                                       " (centersn, createDate, orderName, " & _
                                        "zoneList, createMan, avoidZoneList) " & _
                                       " VALUES (" & .centersn & ",@createDate,@orderName,@zoneList,@createMan,@avoidZoneList)"
                Using cmd As New SqlCommand(strsql, sqlConn)
                    ' createDate is always stamped with the current local time as a date value; any
                    ' createDate already set on t is not written.
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    ' Trim from Microsoft.VisualBasic turns Nothing into an empty string, so a
                    ' missing name, zone list, creator or avoid list is stored as empty text, not
                    ' NULL, and surrounding spaces are dropped.
                    cmd.Parameters.AddWithValue("@orderName", Trim(.orderName))
                    cmd.Parameters.AddWithValue("@zoneList", Trim(.zoneList))
                    cmd.Parameters.AddWithValue("@createMan", Trim(.createMan))
                    cmd.Parameters.AddWithValue("@avoidZoneList", Trim(.avoidZoneList))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Updates t on a connection opened here; -1 comes from a failed open or is passed up from the
    ''' inner overload.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites centersn, createDate, orderName, zoneList and avoidZoneList of the row whose
    ''' orderSn equals t.orderSn. Returns the affected row count: 0 when no such order exists, or -1
    ''' after a logged failure. createMan is not in the SET list, so the creator recorded at insert
    ''' is kept.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassRoadOrders) As Integer Implements InterfaceSqlCommon(Of ClassRoadOrders).Update
        Try
            With t
                Dim strsql As String = "UPDATE roadOrders " & _
                                        " SET centersn =" & .centersn & ", " & _
                                        "createDate =@createDate, " & _
                                        "orderName =@orderName, " & _
                                        "zoneList =@zoneList," & _
                                        "avoidZoneList=@avoidZoneList " & _
                                        "where ordersn=" & t.orderSn
                Using cmd As New SqlCommand(strsql, sqlConn)
                    ' createDate is reset to the current time on every update instead of being
                    ' taken from t, which makes the updated order the newest for
                    ' GetLastBycentersn.
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    cmd.Parameters.AddWithValue("@orderName", Trim(.orderName))
                    ' As in Insert, Trim turns Nothing into empty text, so these columns never
                    ' receive NULL from this method.
                    cmd.Parameters.AddWithValue("@zoneList", Trim(.zoneList))
                    cmd.Parameters.AddWithValue("@avoidZoneList", Trim(.avoidZoneList))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassRoadOrdersManager_ Update")
        End Try
        Return -1
    End Function


End Class
