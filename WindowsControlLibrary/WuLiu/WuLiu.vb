' Reads and writes rows of the WuLiuStore table as ClassWuLiuStore objects, and converts those
' objects to and from comma-separated text. Each manager operation has a connection-string
' overload that opens a connection, delegates to the matching connection overload and disposes the
' connection afterwards. SQL is built by concatenation: text values pass through EscapeSql, and
' numbers are formatted with the invariant culture. Failures are logged rather than thrown;
' integer-returning calls then give -1, and object or list calls give Nothing, so callers must
' check for these values.
Namespace WuLiu

''' <summary>
''' Rows are identified by the integer column sn for delete and update, and by the text column
''' storeId for lookups.
''' </summary>
Public Class ClassWuLiuStoreManager
    Implements InterfaceSqlCommon(Of ClassWuLiuStore)

    ''' <summary>
    ''' Doubling each single quote keeps the value inside its quoted SQL literal, so O'Neil becomes
    ''' O''Neil.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal s As String) As String
        Return Replace(s, "'", "''")
    End Function

    ''' <summary>
    ''' If opening the connection fails, the exception is logged and the function returns -1,
    ''' the same value the connection overload returns on failure. DeleteByFlag behaves the
    ''' same way.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Delete
        Try
            Using con As New SqlClient.SqlConnection(dbStr)
                con.Open()
                Return Delete(con, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Delete")
        End Try
        Return -1
    End Function
    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Delete
        Try
            ' sn is an Integer, so it is appended as a bare number without quoting.
            Dim sql As String = "DELETE FROM WuLiuStore where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Delete")
        End Try
        Return -1
    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).DeleteByFlag
        Try
            Using con As New SqlClient.SqlConnection(dbStr)
                con.Open()
                Return DeleteByFlag(con, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_DeleteByFlag")
        End Try
        Return -1
    End Function
    Public Function DeleteByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).DeleteByFlag
        Try
            Dim sql As String = "DELETE FROM WuLiuStore where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_DeleteByFlag")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Lookup by an integer flag returns Nothing without touching the database. Only the storeId
    ''' overloads query the table.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassByFlag
        Return Nothing     
    End Function
    ''' <summary>
    ''' The connection is disposed when the Using block ends, including when the return happens
    ''' inside it.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal storeId As String) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassByFlag
        Try
            Using con As New SqlClient.SqlConnection(dbStr)
                con.Open()
                Return GetClassByFlag(con, storeId)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_GetClassByFlag")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassByFlag
        Return Nothing    
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal storeId As String) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassByFlag
        Try
            Dim sql As String = " select * from WuLiuStore where storeId='" & EscapeSql(storeId) & "'"
            Using r = SqlGetReader(sqlConn, sql, "ClassWuLiuStoreManager_GetClassByFlag")
                ' Return inside the loop gives the first row matching storeId exactly. With no
                ' match, the loop never runs and Nothing is returned.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByFlag")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Each column is converted implicitly to its property's type. A value that cannot convert,
    ''' such as a database null, raises an exception, which is logged, and the whole row then yields
    ''' Nothing.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassWuLiuStore Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetClassFromReader
        Try
            Dim res As New ClassWuLiuStore()
            With res
                .createDate = r("createDate")
                .lat = r("lat")
                .lng = r("lng") 
                .other = r("other")
                .sn = r("sn")
                .storeDesc  = r("storeDesc")
                .storeId = r("storeId")
            End With
            Return res
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The result is Nothing only on failure; a query with no matches gives an empty list.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal storeId As String) As List(Of ClassWuLiuStore) Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetListByFlag
        Try
            Using con As New SqlClient.SqlConnection(dbStr)
                con.Open()
                Return GetListByFlag(con, storeId)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_GetListByFlag")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal storeId As String) As List(Of ClassWuLiuStore) Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetListByFlag
        Try
            ' Matches any storeId that contains the given text. An empty storeId matches every row
            ' with a non-null storeId. Percent and underscore characters in the input are not
            ' escaped, so they still act as LIKE wildcards.
            Dim sql As String = " select * from WuLiuStore where  storeId like '%" & EscapeSql(storeId) & "%'"
            Using r = SqlGetReader(sqlConn, sql,"ClassWuLiuStoreManager_GetListByFlag")
                Dim cl As New List(Of ClassWuLiuStore)()
                Dim i As ClassWuLiuStore 
                While r.Read
                    i = GetClassFromReader(r)
                    ' Rows that GetClassFromReader cannot convert are skipped rather than ending
                    ' the read, so the list can hold fewer items than the query returned.
                    If Not i Is Nothing Then 
                        cl.Add(i)
                    End If
                End While
                Return cl
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex,TraceEventType.Critical,"ClassWuLiuStoreManager_GetListByFlag1")            
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns whatever SqlExecuteNonQuery reports, or -1 if the connection cannot be opened.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Insert
        Try
            Using con As New SqlClient.SqlConnection(dbStr)
                con.Open()
                Return Insert(con, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Insert
        Try
            With t
                ' sn is left to the database, and createDate is taken from the current time, so
                ' any sn or createDate already set on t is ignored. Strings are trimmed before
                ' escaping. Invariant formatting writes 113.5 rather than 113,5, since a comma
                ' there would split one value into two in the VALUES list.
                Dim sql As String = "INSERT INTO WuLiuStore ( storeId, storeDesc, lng, lat, createDate, other) " _
                                    & " VALUES ('" & EscapeSql(Trim(.storeId)) & "','" & EscapeSql(Trim(.storeDesc)) & "'," & .lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & ToSqlDateText(Now) & "','" & EscapeSql(Trim(.other)) & "')"
                Return SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Update
        Try
            Using con As New SqlClient.SqlConnection(dbStr)
                con.Open()
                Return Update(con, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassWuLiuStore) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuStore).Update
        Try
            With t
                ' Every column except createDate is overwritten for the row whose sn equals t.sn,
                ' so the creation time set by Insert is kept.
                Dim sql As String = "UPDATE WuLiuStore " _
                                     & " SET       storeId ='" & EscapeSql(Trim(.storeId)) & "'," _
                                     & " storeDesc ='" & EscapeSql(Trim(.storeDesc)) & "'," _
                                     & " lng =" & .lng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," _
                                     & " lat =" & .lat.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," _
                                     & " other ='" & EscapeSql(Trim(.other)) & "'" _
                                     & " where sn=" & t.sn
                Return SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStoreManager_Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing without querying the database. The private integer overloads of
    ''' GetListByFlag forward here, so the interface's integer lookup always yields Nothing.
    ''' </summary>
    Public Function GetListByFlag1(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassWuLiuStore)
        Return Nothing 
    End Function
    Private Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassWuLiuStore) Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetListByFlag
        Return GetListByFlag1(dbStr, flag)
    End Function

    Public Function GetListByFlag1(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassWuLiuStore) 
        Return Nothing 
    End Function
    Private Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassWuLiuStore) Implements InterfaceSqlCommon(Of ClassWuLiuStore).GetListByFlag
         Return GetListByFlag1(sqlConn, flag)
    End Function

End Class

''' <summary>
''' Holds one WuLiuStore row. FromStr and ToString convert it to and from seven comma-separated
''' fields.
''' </summary>
Public Class ClassWuLiuStore

    ''' <summary>
    ''' Expects fields in this order: sn, storeId, storeDesc, lng, lat, createDate as UTC
    ''' milliseconds, and other. Fewer than seven fields gives False, and any extra fields are
    ''' ignored. If a conversion fails part way through, the properties already assigned keep their
    ''' new values and False is returned.
    ''' </summary>
    Public Function FromStr(ByVal myStr() As String) As Boolean
        Try
            If myStr.Length < 7 Then
                Return False
            End If
            Dim index As Integer = 0
            With Me
                .sn = myStr(index)
                index += 1
                .storeId = myStr(index)
                index += 1
                .storeDesc = myStr(index)
                index += 1
                .lng = myStr(index)
                index += 1
                .lat = myStr(index)
                index += 1
                ' createDate arrives as a millisecond count, so it goes through CLng and then
                ' ModulePacket before being stored as a Date.
                .createDate =  ModulePacket.GetDateFromUtcMs(CLng(myStr(index)))
                index += 1
                .other = myStr(index)
                index += 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuStore_FromStr")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Writes the fields in the same order that FromStr reads them, with createDate turned back
    ''' into UTC milliseconds by ModulePacket.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return .sn & "," & .storeId & "," & .storeDesc & "," & .lng & "," & .lat & "," & ModulePacket.ConvertDateToUtcMs(.createDate) & _
            "," & .other
        End With
    End Function

    ''' <summary>
    ''' storeDesc and other start as the text 无. lng and lat start at 0. Because Date is a value
    ''' type, Nothing sets createDate to Date.MinValue. sn is left at 0 and storeId at Nothing.
    ''' </summary>
    Sub New()
        With Me
            .createDate = Nothing 
            .storeDesc = "无"
            .lng = 0
            .lat = 0
            .other = "无"
        End With
    End Sub

    Private otherValue As String
    Public Property other() As String
        Get
            Return otherValue
        End Get
        Set(ByVal value As String)
            otherValue = value
        End Set
    End Property

    Private createDateValue As Date = Nothing
    Public Property createDate() As Date
        Get
            Return createDateValue
        End Get
        Set(ByVal value As Date)
            createDateValue = value
        End Set
    End Property

    Private latValue As Double
    Public Property lat() As Double
        Get
            Return latValue
        End Get
        Set(ByVal value As Double)
            latValue = value
        End Set
    End Property

    Private lngValue As Double
    Public Property lng() As Double
        Get
            Return lngValue
        End Get
        Set(ByVal value As Double)
            lngValue = value
        End Set
    End Property

    Private storeDescValue As String
    Public Property storeDesc() As String
        Get
            Return storeDescValue
        End Get
        Set(ByVal value As String)
            storeDescValue = value
        End Set
    End Property

    Private storeIdValue As String
    Public Property storeId() As String
        Get
            Return storeIdValue
        End Get
        Set(ByVal value As String)
            storeIdValue = value
        End Set
    End Property

    Private snValue As Integer
    Public Property sn() As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property

End Class

End Namespace
