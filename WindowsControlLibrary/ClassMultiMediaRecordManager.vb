''' <summary>
''' Maps rows of the multiMediaRecord table to ClassMultiMediaRecord objects and back, for reading,
''' inserting, updating and deleting. Most operations come in pairs. The overload taking a
''' connection string opens its own SqlConnection, hands it to the overload taking an already open
''' SqlConnection, and disposes it when that call returns. The connection overload leaves the
''' connection to its caller. Every read path turns rows into objects through GetClassFromReader,
''' and the list queries drop any row it cannot convert. Exceptions are caught, logged as Critical
''' and turned into -1, 0 or Nothing, depending on the method.
''' </summary>
Public Class ClassMultiMediaRecordManager
    Implements InterfaceSqlCommon(Of ClassMultiMediaRecord)
    ''' <summary>
    ''' The connection lives only for this call; the Using block disposes it after the inner Delete
    ''' returns. A result of -1 comes either from a failure to open the connection (caught here) or
    ''' from the inner Delete's own failure path.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Delete
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only t.sn is used, so the other fields of t may hold anything. If t is Nothing, reading t.sn
    ''' throws NullReferenceException, which is logged and gives -1; otherwise the result is
    ''' whatever SqlExecuteNonQuery reports.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Delete
        
        Try
            Dim sqlStr As String
            ' sn is appended as a number, so sn 42 yields "delete from multiMediaRecord where
            ' sn=42".
            sqlStr = "delete from multiMediaRecord where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
            
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Takes a bare sn rather than a record and runs the same delete as Delete through DeleteBySn,
    ''' which is useful when the caller has no loaded object.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).DeleteByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same statement as the connection overload of Delete, but keyed by the sn argument, so no
    ''' record object is needed; failures are logged and give -1.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).DeleteByFlag
        Try
            Dim sqlStr As String
            sqlStr = "delete from multiMediaRecord where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The connection is disposed only after GetClassBySn has copied the row into a new object, so
    ''' the returned record stays usable after the connection closes.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The caller must pass an open connection, which stays open afterwards; only the reader is
    ''' disposed here.
    ''' </summary>
    Public Function GetClassBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassByFlag
        Try
            Dim sqlStr As String
            sqlStr = "select *  from multiMediaRecord where sn=" & sn
            Using rdr As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassBySn")
                ' Returns on the first row read. If sn matches no row, the loop body never runs
                ' and Nothing is returned, the same value produced after a logged error, so
                ' callers cannot tell "not found" from "failed".
                While rdr.Read
                    Return GetClassFromReader(rdr)

                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies the reader's current row into a new object, so the reader must already be positioned
    ''' by Read. Every column named here must be present in the result set, which is why the queries
    ''' select *. A missing column or a value that cannot be converted to its field's type throws;
    ''' the exception is logged and Nothing is returned instead of a partial object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassMultiMediaRecord Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetClassFromReader
        Try
            Dim m As New ClassMultiMediaRecord()
            With m
                .altitude = r("altitude")
                .angle = r("angle")
                .createDate = r("createDate")
                .deviceType = r("deviceType")
                .dstObjectID = r("dstObjectID")
                .dstObjectType = r("dstObjectType")
                .srcObjectID = r("srcObjectID")
                .srcObjectType = r("srcObjectType")
                .isvalid = r("isvalid")
                .lat = r("lat")
                .lng = r("lng")
                .loadOn = r("loadOn")
                .multiMediaDir = r("multiMediaDir")
                .multiMediaType = r("multiMediaType")
                .recDate = r("recDate")
                .sn = r("sn")
                .speed = r("speed")
                .terminalid = r("terminalid")
                .userType = r("userType")
                .voltage = r("voltage")
            End With
            Return m
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassMultiMediaRecord) Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the call and returns the list built by the connection overload, or
    ''' Nothing if opening the connection failed.
    ''' </summary>
    Public Function GetListByTerminalid(ByVal dbStr As String, ByVal tid As String) As System.Collections.Generic.List(Of ClassMultiMediaRecord) Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByTerminalid(sqlConn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetListByTerminalid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the caller's open connection and leaves it open. The reader stays open while rows are
    ''' converted, so GetClassFromReader must not issue commands of its own on this connection.
    ''' </summary>
    Public Function GetListByTerminalid(ByVal sqlConn As SqlClient.SqlConnection, ByVal tid As String) As System.Collections.Generic.List(Of ClassMultiMediaRecord) Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetListByFlag
        Try
            Dim sqlStr As String
            sqlStr = "select * from multiMediaRecord where terminalid=@terminalid"
            Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                ' The id is bound as a parameter after trimming, so " T01 " searches for "T01".
                ' VB's Trim turns Nothing into an empty string, so a Nothing tid matches rows
                ' whose terminalid is empty.
                cmd.Parameters.AddWithValue("@terminalid", Trim(tid))
                Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    ' A terminal with no rows yields an empty list, not Nothing; Nothing means the
                    ' query itself failed.
                    Dim ret As New Generic.List(Of ClassMultiMediaRecord)
                    While rdr.Read
                        Dim t As ClassMultiMediaRecord = GetClassFromReader(rdr)
                        ' Rows that GetClassFromReader could not map are skipped, so the list can
                        ' be shorter than the number of matching rows.
                        If Not t Is Nothing Then
                            ret.Add(t)
                        End If
                    End While
                    Return ret
                End Using
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetListByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Opens a connection for the call and delegates to the connection overload with the same
    ''' range.
    ''' </summary>
    Public Function GetListByTerminalidDate(ByVal dbStr As String, ByVal tid As String, ByVal startTime As DateTime, ByVal endTime As DateTime) As System.Collections.Generic.List(Of ClassMultiMediaRecord)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByTerminalidDate(sqlConn, tid, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetListByTerminalidDate")
        End Try
        Return Nothing
    End Function
    Public Function GetListByTerminalidDate(ByVal sqlConn As SqlClient.SqlConnection, ByVal tid As String, ByVal startTime As DateTime, ByVal endTime As DateTime) As System.Collections.Generic.List(Of ClassMultiMediaRecord)
        Try
            Dim sqlStr As String
            ' Both bounds are inclusive because the query uses >= and <=. With start 08:00 and end
            ' 09:00, a record stamped exactly 09:00 is included. The dates are inserted as text
            ' from ToSqlDateText between single quotes, while only terminalid is a parameter.
            sqlStr = "select * from multiMediaRecord where terminalid=@terminalid and recDate>='" & ToSqlDateText(startTime) & "' and recDate<='" & ToSqlDateText(endTime) & "'"
            Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                cmd.Parameters.AddWithValue("@terminalid", Trim(tid))
                Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    ' The list is built the same way as in GetListByTerminalid: empty when nothing
                    ' matches, and unmappable rows are skipped.
                    Dim ret As New Generic.List(Of ClassMultiMediaRecord)
                    While rdr.Read
                        Dim t As ClassMultiMediaRecord = GetClassFromReader(rdr)
                        If Not t Is Nothing Then
                            ret.Add(t)
                        End If
                    End While
                    Return ret
                End Using
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetListByTerminalidDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The tid argument is passed through unchanged and is compared with dstObjectID in the
    ''' connection overload.
    ''' </summary>
    Public Function GetListByDstObjectIDDate(ByVal dbStr As String, ByVal tid As String, ByVal startTime As DateTime, ByVal endTime As DateTime) As System.Collections.Generic.List(Of ClassMultiMediaRecord)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByDstObjectIDDate(sqlConn, tid, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetListByDstObjectIDDate")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' This filters on dstObjectID and the recDate range, like GetListByTerminalidDate. The
    ''' tid argument is compared with dstObjectID, not with terminalid.
    ''' </summary>
    Public Function GetListByDstObjectIDDate(ByVal sqlConn As SqlClient.SqlConnection, ByVal tid As String, ByVal startTime As DateTime, ByVal endTime As DateTime) As System.Collections.Generic.List(Of ClassMultiMediaRecord)
        Try
            Dim sqlStr As String
            ' The range rules match GetListByTerminalidDate, with both ends inclusive. Only the
            ' filtered column differs, even though the parameter keeps the name @terminalid.
            sqlStr = "select * from multiMediaRecord where dstObjectID=@terminalid and recDate>='" & ToSqlDateText(startTime) & "' and recDate<='" & ToSqlDateText(endTime) & "'"
            Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                cmd.Parameters.AddWithValue("@terminalid", Trim(tid))
                Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    Dim ret As New Generic.List(Of ClassMultiMediaRecord)
                    While rdr.Read
                        Dim t As ClassMultiMediaRecord = GetClassFromReader(rdr)
                        ' Rows whose conversion returned Nothing are left out, so a bad row does
                        ' not stop the rest of the range from loading.
                        If Not t Is Nothing Then
                            ret.Add(t)
                        End If
                    End While
                    Return ret
                End Using
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ GetListByDstObjectIDDate")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassMultiMediaRecord) Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns 0 when the connection cannot be opened, but -1 when the inner Insert fails after
    ''' opening. Callers checking for failure must treat both values as errors.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ Insert")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' createDate is always set to the current time (Now), not taken from t.createDate, and sn is
    ''' not in the column list, so t.sn is ignored. recDate is the only date that comes from the
    ''' record.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Insert
        Try
            With t
                Dim sqlStr As String
                ' lng, lat and voltage are formatted with InvariantCulture so the decimal
                ' separator is always "."; under a culture using commas, 113.5 would otherwise
                ' become "113,5" and break the VALUES list. CUInt and CByte throw
                ' OverflowException for out-of-range values, such as a speed of -1 or a
                ' multiMediaType of 300. That exception is caught below, and the method returns -1
                ' without writing anything.
                sqlStr = "INSERT INTO multiMediaRecord " & _
                    "(terminalid, createDate, lng, lat, speed, altitude, isvalid, angle, loadOn, voltage, " & _
                    " multiMediaType, multiMediaDir, dstObjectID, dstObjectType, userType, deviceType, " & _
                    " recDate,srcObjectID ,srcObjectType )" & _
                    " VALUES (@terminalid,'" & _
                                    ToSqlDateText(Now) & "'," & _
                                    .lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                    .lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                    CUInt(.speed) & "," & _
                                    CUInt(.altitude) & "," & _
                                    CByte(.isvalid) & "," & _
                                     CUInt(.angle) & "," & _
                                    CByte(.loadOn) & "," & _
                                    .voltage.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & _
                                    CByte(.multiMediaType) & ",@multiMediaDir,@dstObjectID," & _
                                    CByte(.dstObjectType) & "," & _
                                    Trim(CByte(.userType)) & "," & _
                                    Trim(CByte(.deviceType)) & ",'" & _
                                    ToSqlDateText(.recDate) & "',@srcObjectID," & _
                                    CByte(.srcObjectType) & _
                   ")"
                Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                    ' The four string columns go in as parameters, each trimmed. A Nothing field
                    ' becomes an empty string rather than a database NULL.
                    cmd.Parameters.AddWithValue("@terminalid", Trim(.terminalid))
                    cmd.Parameters.AddWithValue("@multiMediaDir", Trim(.multiMediaDir))
                    cmd.Parameters.AddWithValue("@dstObjectID", Trim(.dstObjectID))
                    cmd.Parameters.AddWithValue("@srcObjectID", Trim(.srcObjectID))
                    ' Returns the number of rows affected, which is 1 for a successful insert.
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' As with Insert, 0 signals a failure to open the connection, while -1 comes from the inner
    ''' Update.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Update
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ Update")
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose sn equals t.sn, so t must be fully populated; any
    ''' field left at its default overwrites the stored value. createDate is reset to Now on every
    ''' update.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassMultiMediaRecord) As Integer Implements InterfaceSqlCommon(Of ClassMultiMediaRecord).Update
        Try
            With t
                Dim sqlStr As String
                ' The numeric formatting and overflow rules are the same as in Insert. The row is
                ' chosen by t.sn appended as a number, for example " where sn=42", and an sn with
                ' no row updates nothing.
                sqlStr = "UPDATE    " & _
                "multiMediaRecord " & _
                " SET  terminalid =@terminalid, createDate ='" & ToSqlDateText(Now) & _
                "', lng =" & .lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", lat =" & .lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", speed =" & CUInt(.speed) & _
                ", altitude =" & CUInt(.altitude) & ", isvalid =" & CByte(.isvalid) & _
                ", angle =" & CUInt(.angle) & ", loadOn =" & CByte(.loadOn) & _
                ", voltage =" & .voltage.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", multiMediaType =" & CByte(.multiMediaType) & _
                ", multiMediaDir =@multiMediaDir" & _
                ", dstObjectID =@dstObjectID" & _
                ", dstObjectType =" & CByte(.dstObjectType) & _
                ",  userType =" & CByte(.userType) & _
                ", deviceType =" & CByte(.deviceType) & _
                ", recDate ='" & ToSqlDateText(.recDate) & "',srcObjectID=@srcObjectID , srcObjectType=" & CByte(.srcObjectType) & _
                " where sn=" & t.sn
                Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                    cmd.Parameters.AddWithValue("@terminalid", Trim(.terminalid))
                    cmd.Parameters.AddWithValue("@multiMediaDir", Trim(.multiMediaDir))
                    cmd.Parameters.AddWithValue("@dstObjectID", Trim(.dstObjectID))
                    ' Unlike the other three string parameters and unlike Insert, srcObjectID is
                    ' not trimmed; Nothing becomes an empty string. So " A1 " is stored as "A1" by
                    ' Insert but as " A1 " by Update.
                    cmd.Parameters.AddWithValue("@srcObjectID", If(.srcObjectID, String.Empty))
                    ' Returns the count of rows updated: 0 when no row has that sn, and 1 when the
                    ' row is found.
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassMultiMediaRecordManager_ Update")
        End Try
        Return -1
    End Function

End Class
