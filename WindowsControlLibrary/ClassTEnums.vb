''' <summary>
''' Maps rows of the tenums table to ClassTEnums objects and back, implementing InterfaceSqlCommon
''' with SQL text built by string concatenation. Operations come in pairs: an overload taking a
''' connection string opens a connection in a Using block and hands it to the overload taking an
''' open SqlConnection, which builds the statement and runs it through SqlExecuteNonQuery or
''' SqlGetReader. Reads turn each reader row into an object through GetClassFromReader. The methods
''' that touch the database catch exceptions, log them as Critical and return -1 for writes or
''' Nothing for reads instead of throwing. Private members ending in 1 only forward to public
''' methods so that each interface overload has an implementation.
''' </summary>
Public Class ClassTEnumsManager
    Implements InterfaceSqlCommon(Of ClassTEnums)


#Region "SqlCRUD"
    ''' <summary>
    ''' Because Return sits inside Using, the connection is closed before the value reaches the
    ''' caller; the connection overload catches its own errors, so this catch only sees failures to
    ''' create or open the connection.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTEnums) As Integer Implements InterfaceSqlCommon(Of ClassTEnums).Delete
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTEnums) As Integer Implements InterfaceSqlCommon(Of ClassTEnums).Delete
        Try
            ' Rows are matched only on sn, so every other field of t is ignored; a t of Nothing
            ' throws here, which is logged and gives -1.
            Dim sqlStr As String = "delete from tenums where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The interface's integer argument is treated as an sn and passed to DeleteBySn, so this
    ''' deletes by key rather than by any flag column.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTEnums).DeleteByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    Public Function DeleteBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As Integer
        Try
            ' The integer is concatenated directly, e.g. sn 5 gives "delete from tenums where
            ' sn=5".
            Dim sqlStr As String = "delete from tenums where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Lets DeleteBySn serve as the connection-based DeleteByFlag of the interface.
    ''' </summary>
    Private Function DeleteByFlag1(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTEnums).DeleteByFlag
        Return DeleteBySn(sqlConn, sn)
    End Function

    ''' <summary>
    ''' The integer is used as an sn; Nothing comes back both when no row matches and when opening
    ''' the connection fails.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassTEnums Implements InterfaceSqlCommon(Of ClassTEnums).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassTEnums
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Delete")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills the string-flag overload of the interface's GetClassByFlag by forwarding to
    ''' GetClassByFlagNotUse.
    ''' </summary>
    Private Function GetClassByFlagNotUse1(ByVal dbStr As String, ByVal flag As String) As ClassTEnums Implements InterfaceSqlCommon(Of ClassTEnums).GetClassByFlag
        Return GetClassByFlagNotUse(dbStr, flag)
    End Function

    Public Function GetClassBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As ClassTEnums
        Try
            Dim sqlStr As String = "select * from tenums where sn=" & sn
            ' Only the first row is used: the Return inside the loop exits on the first successful
            ' Read and the Using disposes the reader; with no row the loop is skipped and the
            ' method falls through to Nothing.
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassBySn")
                Do While r.Read()
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Private Function GetClassByFlag1(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As ClassTEnums Implements InterfaceSqlCommon(Of ClassTEnums).GetClassByFlag
        Return GetClassBySn(sqlConn, sn)
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As ClassTEnums
        Return Nothing
    End Function
    Private Function GetClassByFlagNotUse1(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As ClassTEnums Implements InterfaceSqlCommon(Of ClassTEnums).GetClassByFlag
        Return GetClassByFlagNotUse(sqlConn, flag)
    End Function

    ''' <summary>
    ''' Reads columns by name from the reader's current row, so the caller must already have called
    ''' Read and the query must return all eight columns; a DBNull in any of them makes the
    ''' conversion throw, which is logged and yields Nothing.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassTEnums Implements InterfaceSqlCommon(Of ClassTEnums).GetClassFromReader
        Try

            Dim p As New ClassTEnums
            With p
                .createDate = r("createDate")
                .data = r("data")
                ' Trim strips surrounding spaces, such as the padding a fixed-width column would
                ' add.
                .label = Trim(r("label"))
                .name = Trim(r("name"))
                .selected = r("selected")
                .sn = r("sn")
                .value = r("value")
                .enumType = r("enumType")
            End With
            Return p
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

#Region "list"
    ''' <summary>
    ''' The integer is treated as an enumType filter; passing -1 returns every row of the table.
    ''' </summary>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal enumType As Integer) As List(Of ClassTEnums) Implements InterfaceSqlCommon(Of ClassTEnums).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByEnumType(sqlConn, enumType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ GetListByEnumType")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTEnums)
        Return Nothing
    End Function
    Private Function GetListByFlagNotUse1(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTEnums) Implements InterfaceSqlCommon(Of ClassTEnums).GetListByFlag
        Return GetListByFlagNotUse(dbStr, flag)
    End Function

    Public Function GetListByEnumType(ByVal sqlConn As SqlClient.SqlConnection, ByVal enumType As Integer) As List(Of ClassTEnums)
        Try


            ' For example enumType 3 gives "SELECT * FROM tenums where enumType=3"; -1 is the only
            ' value that drops the filter and reads the whole table.
            Dim sqlStr As String = "SELECT * FROM tenums where enumType=" & enumType
            If enumType = -1 Then
                sqlStr = "SELECT * FROM tenums "
            End If
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetListByEnumType")
                Dim p As ClassTEnums
                Dim ls As New List(Of ClassTEnums)
                Do While r.Read
                    p = GetClassFromReader(r)
                    ' Rows that GetClassFromReader cannot convert come back as Nothing and are
                    ' skipped, so the list can be shorter than the row count; an empty result
                    ' gives an empty list, not Nothing.
                    If Not p Is Nothing Then ls.Add(p)
                Loop
                Return ls
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ GetListByEnumType")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lets GetListByEnumType serve as the connection-based GetListByFlag of the interface.
    ''' </summary>
    Private Function GetListByFlag1(ByVal sqlConn As SqlClient.SqlConnection, ByVal enumType As Integer) As List(Of ClassTEnums) Implements InterfaceSqlCommon(Of ClassTEnums).GetListByFlag
        Return GetListByEnumType(sqlConn, enumType)
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As List(Of ClassTEnums)
        Return Nothing
    End Function
    Private Function GetListByFlagNotUse1(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As List(Of ClassTEnums) Implements InterfaceSqlCommon(Of ClassTEnums).GetListByFlag
        Return GetListByFlagNotUse(sqlConn, flag)
    End Function
#End Region

    ''' <summary>
    ''' Returns whatever the connection overload returns, or -1 if the connection cannot be opened.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTEnums) As Integer Implements InterfaceSqlCommon(Of ClassTEnums).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTEnums) As Integer Implements InterfaceSqlCommon(Of ClassTEnums).Insert
        Try
            With t
                ' sn is not written, so the table must supply it, and createDate is always the
                ' current time rather than t.createDate. Strings are trimmed and single quotes
                ' doubled so they stay inside the SQL literal, e.g. O'Neil becomes 'O''Neil'.
                ' selected is a Boolean concatenated into quotes, so it is sent as the text True
                ' or False.
                Dim sqlStr As String = "INSERT INTO tEnums " & _
                    " (label, data, name, value, selected, enumType, createDate) " & _
                    " VALUES ('" & _
                    Trim(.label).Replace("'", "''") & "'," & _
                    .data & ",'" & _
                    Trim(.name).Replace("'", "''") & "'," & _
                    .value & ",'" & _
                    .selected & "'," & _
                    .enumType & ",'" & _
                    ToSqlDateText(Now) & "')"
                Return SqlExecuteNonQuery(sqlConn, sqlStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassTEnums) As Integer Implements InterfaceSqlCommon(Of ClassTEnums).Update
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                ' VB names are case-insensitive, so update here resolves to the connection
                ' overload of Update.
                Return update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTEnums) As Integer Implements InterfaceSqlCommon(Of ClassTEnums).Update
        Try
            With t
                ' Overwrites every column of the row whose sn equals t.sn and replaces the stored
                ' createDate with the current time; an sn with no matching row updates nothing.
                Dim sqlStr As String = "UPDATE    tEnums  " & _
                   "SET  label ='" & Trim(.label).Replace("'", "''") & "', " & _
                   "data =" & .data & ", " & _
                   "name ='" & Trim(.name).Replace("'", "''") & "', " & _
                   "value =" & .value & ", " & _
                   "selected ='" & .selected & "', " & _
                   "enumType =" & .enumType & ", " & _
                   "createDate ='" & ToSqlDateText(Now) & "' where sn=" & t.sn
                Return SqlExecuteNonQuery(sqlConn, sqlStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTEnumsManager_ Update")
        End Try
        Return -1
    End Function


#End Region

End Class

''' <summary>
''' Holds one tenums row; the constructor sets createDate to the current time and label and name to
''' empty strings, so a new object never has Nothing strings.
''' </summary>
Public Class ClassTEnums
    Public Sub New()
        With Me
            .createDate = Now
            .label = ""
            .name = ""
        End With
    End Sub
    ''' <summary>
    ''' Get converts the DateTime to text with the current culture's format. Set passes createDate
    ''' by reference into TryParse, so an unparsable string sets createDate to DateTime.MinValue
    ''' rather than leaving it unchanged.
    ''' </summary>
    Public Property createDateStr() As String
        Get
            Return createDate
        End Get
        Set(ByVal Value As String)
            DateTime.TryParse(Value, createDate)
        End Set
    End Property
    Public Property createDate() As DateTime
    Public Property enumType() As Integer
    Public Property selected() As Boolean
    Public Property value() As Integer
    Public Property name() As String
    Public Property data() As Integer
    Public Property label() As String
    Public Property sn() As Integer


    ''' <summary>
    ''' Joins the fields with commas in a fixed order (createDate, data, label, name, selected,
    ''' value, sn, enumType), which is not the column order used by Insert.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return String.Format("{0},{1},{2},{3},{4},{5},{6},{7}", .createDate, .data, .label, .name, .selected, .value, .sn, .enumType)
        End With
    End Function

End Class
