' Reads and writes rows of the ZenrirenWeatherAlertUser table and maps them to
' ClassZenrirenWeatherAlertUser objects. Most operations come in pairs. An overload taking a
' connection string opens its own SqlConnection, disposes it afterwards, and hands it to the
' overload that builds and runs the SQL, so a caller with an open connection can run several calls
' on it. Every SELECT joins UserInfo by account name to fill the contact name and phone, and
' GetClassFromReader turns each row into an entity. Exceptions are logged and turned into -1 for
' writes or Nothing for reads rather than rethrown, and private members satisfy InterfaceSqlCommon
' by forwarding to the public methods.
Imports System.Data.SqlClient
Namespace ZenriRen
''' <summary>
''' 预警推送用户管理
''' </summary>
Public Class ClassZenrirenWeatherAlertUserManager
    Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser)

    ''' <summary>
    ''' 删除一个类的记录
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="t">要删除的类</param>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenrirenWeatherAlertUser) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).Delete
        ' An Open failure, or any exception the connection overload does not catch itself, ends
        ' here and yields -1; the Using block closes the connection even though Return leaves it
        ' early.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除一个类的记录
    ''' </summary>
    ''' <param name="sqlConn">一个有效的数据库连接</param>
    ''' <param name="t">要删除的类</param>
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassZenrirenWeatherAlertUser) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).Delete
        Try
            Dim sqlstr As String
            ' sn is concatenated as a number. An entity still holding the constructor's default sn
            ' of -1 matches no row unless a row actually has sn -1.
            sqlstr = "delete FROM  ZenrirenWeatherAlertUser where sn=" & (t.sn)
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 从ZenrirenWeatherAlertUser 中删除一个类
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="sn">删除的唯一标识</param>
    ''' <remarks>-1执行错误</remarks>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).DeleteByFlag
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                ' The interface's string-based delete goes straight to DeleteBySn, so both entry
                ' points run the same statement and report errors the same way.
                Return DeleteBySn(sqlconn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 从ZenrirenWeatherAlertUser 中删除一个类
    ''' </summary>
    ''' <param name="sqlConn">有效的数据库连接</param>
    ''' <param name="sn">删除的标识</param>
    ''' <returns> -1表示执行错误</returns>
    Public Function DeleteBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As Integer
        Try
            ' Same statement as Delete(sqlConn, t), built from the bare key, so callers need no
            ' entity to remove a row.
            Dim s As String = "delete FROM  ZenrirenWeatherAlertUser where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, s)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Implements the connection overload of DeleteByFlag privately, so it is reachable only
    ''' through an InterfaceSqlCommon reference; code using the class directly calls DeleteBySn.
    ''' </summary>
    Private Function DeleteByFlag(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).DeleteByFlag
        Return DeleteBySn(sqlConn, sn)
    End Function

    ''' <summary>
    ''' The public GetClassByFlag takes a String and looks up by account name; the Integer overload
    ''' further down, reachable only through the interface, looks up by sn instead.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal account As String) As ClassZenrirenWeatherAlertUser Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByAccount(sqlConn, account)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ GetClassByAccount")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据sn 获得ClassZenrirenWeatherAlertUser
    ''' </summary>
    Public Function GetClassBySn(ByVal dbStr As String, ByVal sn As Integer) As ClassZenrirenWeatherAlertUser
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' Exceptions inside GetClassBySn(sqlConn, sn) are caught there, so this catch
                ' mainly sees connection-string and Open failures; both paths return Nothing.
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Private interface member for lookup by sn on a connection string; it only forwards to the
    ''' public GetClassBySn.
    ''' </summary>
    Private Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassZenrirenWeatherAlertUser Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetClassByFlag
        Return GetClassBySn(dbStr, sn)
    End Function

    ''' <summary>
    ''' 根据Sn 获得类
    ''' </summary>
    ''' <param name="sqlConn">有效的数据库连接</param>
    ''' <param name="sn">唯一标识</param>
    ''' <returns>ClassZenrirenWeatherAlertUser 如果没有返回Nothing</returns>
    Public Function GetClassBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassZenrirenWeatherAlertUser
        Try
            ' The INNER JOIN means a row whose accountName has no matching UserInfo.UserName is
            ' not returned, so the result is Nothing even when the sn exists in
            ' ZenrirenWeatherAlertUser.
            Dim sqlstr As String = "SELECT     ZenrirenWeatherAlertUser.*, UserInfo.ContactUser, UserInfo.Phone  FROM  ZenrirenWeatherAlertUser INNER JOIN  UserInfo ON ZenrirenWeatherAlertUser.accountName = UserInfo.UserName  where ZenrirenWeatherAlertUser.sn=" & sn
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetClassBySn")
                ' Returns on the first row read; if the query yields no rows the loop body never
                ' runs and control falls through to Return Nothing.
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface lookup by sn on an existing connection, forwarded unchanged to the public method.
    ''' </summary>
    Private Function GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassZenrirenWeatherAlertUser Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetClassByFlag
        Return GetClassBySn(sqlConn, sn)
    End Function

    ''' <summary>
    ''' 根据账号获得 ClassZenrirenWeatherAlertUser 实体
    ''' </summary>
    ''' <param name="sqlConn">有效的数据库连接</param>
    ''' <param name="account">账号</param>
    ''' <returns>ClassZenrirenWeatherAlertUser 如果没有返回Nothing</returns>
    Public Function GetClassByAccount(ByVal sqlConn As SqlConnection, ByVal account As String) As ClassZenrirenWeatherAlertUser
        Try
            Dim sqlstr As String = "SELECT     ZenrirenWeatherAlertUser.*, UserInfo.ContactUser, UserInfo.Phone  FROM  ZenrirenWeatherAlertUser INNER JOIN  UserInfo ON ZenrirenWeatherAlertUser.accountName = UserInfo.UserName  where ZenrirenWeatherAlertUser.accountName=@account"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' A null account is bound as an empty string, so the query runs and matches only
                ' rows whose accountName is empty instead of failing on a null parameter.
                cmd.Parameters.AddWithValue("@account", If(account, ""))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    ' If several rows share the account name, only the first one the server
                    ' returns is mapped.
                    While reader.Read
                        Return GetClassFromReader(reader)
                    End While
                End Using
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ GetClassByAccount")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface lookup by account on an existing connection; the String parameter type is what
    ''' separates it from the sn overload.
    ''' </summary>
    Private Function GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal account As String) As ClassZenrirenWeatherAlertUser Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetClassByFlag
        Return GetClassByAccount(sqlConn, account)
    End Function

    ''' <summary>
    ''' 从SqlDataReader中创建一个类,使用前必须调用Read方法
    ''' </summary>
    ''' <param name="r">SqlDataReader</param>
    ''' <returns>一个实例,如果发生错误返回Nothing</returns>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassZenrirenWeatherAlertUser Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetClassFromReader
        ' Columns are read by name, so every caller's query must supply accountName, phone, sn,
        ' ContactUser and userRole; ContactUser from UserInfo ends up in the userName property.
        Try
            Dim item As New ClassZenrirenWeatherAlertUser
            With item
                ' A DBNull, a missing column or an unconvertible value throws on these
                ' assignments; the catch logs it and returns Nothing, which the list methods skip
                ' without adding an entry.
                .accountName = r.Item("accountName")
                .phone = r.Item("phone")
                .sn = r.Item("sn")
                .userName = r.Item("ContactUser")
                .userRole = r.Item("userRole")
            End With
            Return item
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获得所有角色中的账号
    ''' </summary>
    ''' <param name="userRole">用户角色</param>
    ''' <param name="account">账号 可以为空 查询所有</param>
    Public Function GetListByUserRoleAccount(ByVal dbStr As String, ByVal userRole As EnumZenriRenUserRole, ByVal account As String) As List(Of ClassZenrirenWeatherAlertUser)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' Both outcomes from the inner call pass through: an empty list for no matches, or
                ' Nothing when that method caught an exception.
                Return GetListByUserRoleAccount(sqlConn, userRole, account)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ GetListByUserRoleAccount")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 按用户角色获得所有账号
    ''' </summary>
    ''' <param name="userRole">用户角色 为0时获得所有账号</param>
    ''' <param name="account">账号 可以为空 查询所有</param>
    Public Function GetListByUserRoleAccount(ByVal sqlConn As SqlConnection, ByVal userRole As EnumZenriRenUserRole, ByVal account As String) As List(Of ClassZenrirenWeatherAlertUser)
        Try
            ' Starts from the role filter; when userRole is EnumZenriRenUserRole.所有角色 the
            ' statement is replaced with the same SELECT without a WHERE clause. The enum is
            ' concatenated as its numeric value.
            Dim sqlstr As String = "SELECT     ZenrirenWeatherAlertUser.*, UserInfo.ContactUser, UserInfo.Phone  FROM  ZenrirenWeatherAlertUser INNER JOIN  UserInfo ON ZenrirenWeatherAlertUser.accountName = UserInfo.UserName  where ZenrirenWeatherAlertUser.userRole=" & userRole
            If (userRole = EnumZenriRenUserRole.所有角色) Then
                sqlstr = "SELECT     ZenrirenWeatherAlertUser.*, UserInfo.ContactUser, UserInfo.Phone  FROM  ZenrirenWeatherAlertUser INNER JOIN  UserInfo ON ZenrirenWeatherAlertUser.accountName = UserInfo.UserName  "
            End If

            ' VB's Trim returns an empty string for Nothing, so a null or blank account means no
            ' account filter, and the Length checks below cannot throw.
            account = Trim(account)
            If (account.Length > 0) Then
                ' Picks the connector by whether a role filter is already present. Example: role
                ' 所有角色 with account " bob " gives "... where ZenrirenWeatherAlertUser.accountName
                ' =@account" with @account = "bob"; any other role gives "...userRole=n and
                ' ...accountName =@account".
                If (sqlstr.Contains("where")) Then
                    sqlstr = sqlstr & " and ZenrirenWeatherAlertUser.accountName =@account"
                Else
                    sqlstr = sqlstr & " where ZenrirenWeatherAlertUser.accountName =@account"
                End If
            End If
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' The parameter is added under the same condition that put @account into the SQL,
                ' so the text and the parameter list stay in step.
                If (account.Length > 0) Then cmd.Parameters.AddWithValue("@account", account)
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    Dim result As New List(Of ClassZenrirenWeatherAlertUser)
                    Dim item As ClassZenrirenWeatherAlertUser
                    While reader.Read
                        item = GetClassFromReader(reader)
                        If (IsNothing(item) = False) Then result.Add(item)
                    End While
                    ' No matching rows give an empty list, while Nothing comes only from the
                    ' catch, letting callers tell "no users" apart from "query failed".
                    Return result
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ GetListByUserRoleAccount")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' 按用户角色获得所有账号
    ''' </summary>
    ''' <param name="userRole">用户角色 为0时获得所有</param>
    Public Function GetListByFlag(ByVal dbStr As String, ByVal userRole As Integer) As List(Of ClassZenrirenWeatherAlertUser) Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' The interface's integer flag is treated as a role value and passed unchanged to
                ' GetListByUserRole.
                Return GetListByUserRole(sqlConn, userRole)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ GetListByUserRole")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 按用户角色获得所有账号
    ''' </summary>
    ''' <param name="userRole">用户角色</param>
    Public Function GetListByUserRole(ByVal sqlConn As SqlConnection, ByVal userRole As Integer) As List(Of ClassZenrirenWeatherAlertUser)
        Try
            ' This query has no branch for 所有角色: the role value is always used as an equality
            ' filter on userRole.
            Dim sqlstr As String = "SELECT     ZenrirenWeatherAlertUser.*, UserInfo.ContactUser, UserInfo.Phone  FROM  ZenrirenWeatherAlertUser INNER JOIN  UserInfo ON ZenrirenWeatherAlertUser.accountName = UserInfo.UserName  where ZenrirenWeatherAlertUser.userRole=" & userRole
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetListByUserRole")
                Dim result As New List(Of ClassZenrirenWeatherAlertUser)
                Dim item As ClassZenrirenWeatherAlertUser
                While reader.Read
                    item = GetClassFromReader(reader)
                    ' Rows that GetClassFromReader could not map are dropped, so the list can be
                    ' shorter than the number of rows read.
                    If (IsNothing(item) = False) Then result.Add(item)
                End While
                Return result
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ GetListByUserRole")
        End Try

        Return Nothing
    End Function

    Private Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal userRole As Integer) As List(Of ClassZenrirenWeatherAlertUser) Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetListByFlag
        ' Interface list by integer flag on an existing connection, forwarded to
        ' GetListByUserRole.
        Return GetListByUserRole(sqlConn, userRole)
    End Function

    ''' <summary>
    ''' 根据标识获得一组实体 能唯一标识的用
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="flag">标识</param>
    ''' <returns>未使用 返回Nothing</returns>
    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassZenrirenWeatherAlertUser)
        Return Nothing
    End Function

    Private Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassZenrirenWeatherAlertUser) Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetListByFlag
        Return GetListByFlagNotUse(dbStr, flag)
    End Function
    ''' <summary>
    '''  根据标识获得一组实体 能唯一标识的用
    ''' </summary>
    ''' <param name="sqlConn">有效的数据库连接</param>
    ''' <param name="flag">标识</param>
    ''' <returns>未使用 返回Nothing</returns>
    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As String) As List(Of ClassZenrirenWeatherAlertUser)
        Return Nothing
    End Function

    Private Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal flag As String) As List(Of ClassZenrirenWeatherAlertUser) Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).GetListByFlag
        Return GetListByFlagNotUse(sqlConn, flag)
    End Function

    ''' <summary>
    ''' 向数据库中添加一个类
    ''' </summary>
    ''' <param name="dbStr">数据库连接字符串</param>
    ''' <param name="t">要添加的类</param>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenrirenWeatherAlertUser) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                ' The connection is opened before the call because the connection overload runs
                ' its command directly and does not open it.
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 向数据库中添加一个类
    ''' </summary>
    ''' <param name="sqlConn">有效的数据库连接</param>
    ''' <param name="t">要添加的类</param>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassZenrirenWeatherAlertUser) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).Insert
        Try
            Dim sqlstr As String
            ' Only accountName and userRole are written, with userRole as its numeric value. sn is
            ' not part of the statement and t.sn is left unchanged, so reload the row if its key
            ' is needed.
            sqlstr = "INSERT INTO ZenrirenWeatherAlertUser  (accountName, userRole)  VALUES     (@accountName," & t.userRole & ")"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' A null accountName is stored as an empty string.
                cmd.Parameters.AddWithValue("@accountName", If(t.accountName, ""))
                ' Returns ExecuteNonQuery's affected-row count; -1 in this method comes from the
                ' catch.
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 更新一个类
    ''' </summary>
    ''' <param name="dbStr">连接数据库字符串</param>
    ''' <param name="t">更新的类</param>
    ''' <returns>-1失败</returns>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassZenrirenWeatherAlertUser) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' 更新一个类
    ''' </summary>
    ''' <param name="sqlConn">有效的数据库连接</param>
    ''' <param name="t">更新的类</param>
    ''' <returns>-1失败</returns>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassZenrirenWeatherAlertUser) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenWeatherAlertUser).Update
        Try
            Dim sqlstr As String
            ' The row is matched by sn, so an entity not loaded from the table (sn -1 from the
            ' constructor) normally updates nothing and returns 0, not -1.
            sqlstr = "UPDATE    ZenrirenWeatherAlertUser SET accountName =@accountName, userRole =" & t.userRole & " where sn=" & (t.sn)
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' As in Insert, a null accountName becomes an empty string; userName and phone are
                ' not written because they belong to UserInfo.
                cmd.Parameters.AddWithValue("@accountName", If(t.accountName, ""))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherAlertUserManager_ Update")
        End Try
        Return -1
    End Function

End Class
''' <summary>
''' Plain data holder filled by GetClassFromReader; userName and phone hold UserInfo.ContactUser and
''' UserInfo.Phone, while Insert and Update write back only accountName and userRole, plus sn for
''' matching.
''' </summary>
Public Class ClassZenrirenWeatherAlertUser
    Private userNameValue As String
    Private phoneValue As String
    Private userRoleValue As EnumZenriRenUserRole
    Private accountNameValue As String
    Private snValue As Integer

    ''' <summary>
    ''' Strings start empty rather than Nothing and sn starts at -1, marking an entity not yet read
    ''' from the table; userRole keeps the enum's zero value.
    ''' </summary>
    Public Sub New()
        With Me
            .accountName = ""
            .phone = ""
            .sn = -1
            .userName = ""
        End With
    End Sub
    ''' <summary>
    ''' Filled from UserInfo.ContactUser, not from a column of ZenrirenWeatherAlertUser.
    ''' </summary>
    Public Property userName As String
        Get
            Return userNameValue
        End Get
        Set(ByVal value As String)
            userNameValue = value
        End Set
    End Property
    Public Property phone As String
        Get
            Return phoneValue
        End Get
        Set(ByVal value As String)
            phoneValue = value
        End Set
    End Property
    Public Property userRole As EnumZenriRenUserRole
        Get
            Return userRoleValue
        End Get
        Set(ByVal value As EnumZenriRenUserRole)
            userRoleValue = value
        End Set
    End Property

    Public Property accountName As String
        Get
            Return accountNameValue
        End Get
        Set(ByVal value As String)
            accountNameValue = value
        End Set
    End Property

    ''' <summary>
    ''' Row key used by Delete and Update to find the row; it is never written by Insert or Update.
    ''' </summary>
    Public Property sn As Integer
        Get
            Return snValue
        End Get
        Set(ByVal value As Integer)
            snValue = value
        End Set
    End Property

End Class

End Namespace
