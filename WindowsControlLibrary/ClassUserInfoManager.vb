Imports WindowsControlLibrary.ModuleSql
Imports System.Data.SqlClient

Public Class ClassUserInfoManager

    ''' <summary>
    ''' Integer-backed, so a login mode can be stored or compared as 0 or 1. No method in this class
    ''' takes or returns it.
    ''' </summary>
    Public Enum EnumLoginMode As Integer
        用户名登陆 = 0
        车牌号登陆 = 1
    End Enum

    ''' <summary>
    ''' This overload takes a connection string. It opens its own SqlConnection, passes it to the
    ''' overload that takes an open connection, and closes it when the Using block exits, including
    ''' on the Return inside it. If either overload fails, the error is logged and Nothing is
    ''' returned, so callers must test for Nothing. An empty list means the query ran but matched no
    ''' users.
    ''' </summary>
    Public Function GetUserinfoByCarrier_NumForZenrirenWeather(ByVal dbStr As String, ByVal carrierNum As String) As List(Of ClassUserInfo)
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                ' The list is fully built before this Return, so disposing the connection
                ' afterwards does not affect what the caller receives.
                Return GetUserinfoByCarrier_NumForZenrirenWeather(myConn, carrierNum)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByCarrier_NumForZenrirenWeather")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the users tied to a carrier number. The joins go from carrier to carrier users, then
    ''' from carrier users to weather-alert accounts by user name, then from those accounts to
    ''' UserInfo by UserName. There is no DISTINCT, so a user reached through more than one matching
    ''' join row appears once per row. The caller's connection is used as is and left open.
    ''' </summary>
    Public Function GetUserinfoByCarrier_NumForZenrirenWeather(ByVal sqlConn As SqlClient.SqlConnection, ByVal carrierNum As String) As List(Of ClassUserInfo)
        Dim sql As String
        Dim r As SqlDataReader = Nothing
        Try
            sql = "SELECT     userinfo.*  " & _
                  "FROM         ZenrirenCarrier INNER JOIN " & _
                  "                       ZenrirenCarrierUser ON ZenrirenCarrier.carrier_id = ZenrirenCarrierUser.Carrier_Id INNER JOIN " & _
                  "                      ZenrirenWeatherAlertUser ON ZenrirenCarrierUser.User_Name = ZenrirenWeatherAlertUser.accountName INNER JOIN " & _
                  "                      UserInfo ON ZenrirenWeatherAlertUser.accountName = UserInfo.UserName " & _
                  " WHERE     (ZenrirenCarrier.carrier_num = @p0)"

            ' carrierNum is trimmed before it is bound as @p0, so "  A123 " is searched as "A123".
            ' The vehicle-number and terminal lookups below bind their argument without trimming.
            r = CreateTextCommand(sqlConn, sql, Trim(carrierNum)).ExecuteReader()

            Dim list = New List(Of ClassUserInfo)

            While r.Read

                Dim u = GetUserInfoFromReader(r)
                ' GetUserInfoFromReader returns Nothing for a row it cannot convert. Such rows are
                ' dropped instead of failing the whole list.
                If u IsNot Nothing Then list.Add(u)

            End While

            Return list

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByCarrier_NumForZenrirenWeather")
        Finally
            ' Finally runs after the Return, after a caught exception and on normal exit. The
            ' reader is released each time, which leaves the caller's connection free for its next
            ' command.
            If r IsNot Nothing Then r.Dispose()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for the vehicle-number lookup. It opens and closes its own connection and returns
    ''' Nothing on failure, the same as the other wrappers.
    ''' </summary>
    Public Function GetUserinfoListByVehicleNo(ByVal dbStr As String, ByVal VehicleNO As String) As List(Of ClassUserInfo)
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return GetUserinfoListByVehicleNo(myConn, VehicleNO)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByVehicleNo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds users whose Centersn has a _Grouping row for the vehicle with this VehicleNO. Results
    ''' are ordered by Centersn ascending, so lower-numbered users come first. VehicleNO is bound as
    ''' given, with no trimming, and there is no EnableState or EndDate filter.
    ''' </summary>
    Public Function GetUserinfoListByVehicleNo(ByVal sqlConn As SqlClient.SqlConnection, ByVal VehicleNO As String) As List(Of ClassUserInfo)
        Dim sql As String
        Dim r As SqlDataReader = Nothing
        Try
            sql = "SELECT UserInfo.* FROM   UserInfo INNER JOIN " & _
                  " _Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN " & _
                  "Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN " & _
                  " WHERE     (Vehicle.VehicleNO=@p0) ORDER BY UserInfo.Centersn asc"

            r = CreateTextCommand(sqlConn, sql, VehicleNO).ExecuteReader()

            Dim list = New List(Of ClassUserInfo)

            While r.Read

                Dim u = GetUserInfoFromReader(r)
                If u IsNot Nothing Then list.Add(u)

            End While

            Return list

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByVehicleNo")
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for the terminal-ID lookup. It behaves like the vehicle-number wrapper.
    ''' </summary>
    Public Function GetUserinfoListByTerminalID(ByVal dbStr As String, ByVal terminalID As String) As List(Of ClassUserInfo)
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return GetUserinfoListByTerminalID(myConn, terminalID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByTerminalID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same joins and ordering as GetUserinfoListByVehicleNo but matches
    ''' Vehicle.TerminalID. The ID goes in as a string parameter, untrimmed.
    ''' </summary>
    Public Function GetUserinfoListByTerminalID(ByVal sqlConn As SqlClient.SqlConnection, ByVal terminalID As String) As List(Of ClassUserInfo)
        Dim sql As String
        Dim r As SqlDataReader = Nothing
        Try
            sql = "SELECT UserInfo.* FROM   UserInfo INNER JOIN " & _
                  " _Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN " & _
                  "Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN " & _
                  " WHERE     (Vehicle.TerminalID = @p0) ORDER BY UserInfo.Centersn asc"

            r = CreateTextCommand(sqlConn, sql, terminalID).ExecuteReader()

            Dim list = New List(Of ClassUserInfo)

            While r.Read

                Dim u = GetUserInfoFromReader(r)
                If u IsNot Nothing Then list.Add(u)

            End While

            Return list

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByTerminalID")
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Wrapper for the contact-name lookup. It opens and closes its own connection and returns
    ''' Nothing on failure.
    ''' </summary>
    Public Function GetUserinfoByContactUser(ByVal dbStr As String, ByVal contactUser As String) As List(Of ClassUserInfo)
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return GetUserinfoByContactUser(myConn, contactUser)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByContactUser")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Every user whose contactUser equals the trimmed argument is returned, so several users
    ''' sharing one contact name all come back. No enabled or expiry filter is applied.
    ''' </summary>
    Public Function GetUserinfoByContactUser(ByVal sqlConn As SqlClient.SqlConnection, ByVal contactUser As String) As List(Of ClassUserInfo)
        Dim sql As String
        Dim r As SqlDataReader = Nothing
        Try
            sql = "select * from userinfo where contactUser=@p0"
            r = CreateTextCommand(sqlConn, sql, Trim(contactUser)).ExecuteReader()

            Dim list = New List(Of ClassUserInfo)

            While r.Read

                Dim u = GetUserInfoFromReader(r)
                If u IsNot Nothing Then list.Add(u)

            End While

            Return list

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByContactUser")
        Finally
            If r IsNot Nothing Then r.Dispose()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for the single-user WeiXin lookup. A result of Nothing covers three
    ''' cases: no match, a row that could not be converted, or a logged failure.
    ''' </summary>
    Function GetUserinfoByWeiXin(dbStr As String, weiXin As String, Optional isContainsOverDate As Boolean = False) As ClassUserInfo
        Try

            Using myConn = New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetUserinfoByWeiXin(myConn, weiXin, isContainsOverDate)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByWeiXin")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first UserInfo row whose weiXin equals the argument. There is no ORDER BY, so if
    ''' several users share a WeiXin value, which one comes back depends on the order the database
    ''' returns rows.
    ''' </summary>
    Function GetUserinfoByWeiXin(myConn As SqlClient.SqlConnection, weiXin As String, Optional isContainsOverDate As Boolean = False) As ClassUserInfo
        Dim myData As SqlDataReader = Nothing
        Try
            Dim strSql As String = "SELECT * FROM UserInfo WHERE weiXin = @p0"

            myData = CreateTextCommand(myConn, strSql, weiXin).ExecuteReader()
            ' The loop body returns on the first row, so the loop acts as an If. With no rows,
            ' control falls through to Return Nothing after Finally has disposed the reader.
            While (myData.Read())
                Return GetUserInfoFromReader(myData)
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByWeiXin")
        Finally
            If myData IsNot Nothing Then myData.Dispose()
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取指定centersn（用户）的所有上级用户
    ''' </summary>
    ''' <param name="topParentName">最上级用户名</param>
    Public Function GetAllParentUsersByCentersn(dbstr As String, centerSn As Integer, topParentName As String) As List(Of ClassUserInfo)
        ' Wrapper for the parent-user stored procedure. It opens a connection, closes it after the
        ' list comes back, and returns Nothing on failure.
        Try
            Using myConn = New SqlClient.SqlConnection(dbstr)
                myConn.Open()
                Return GetAllParentUsersByCentersn(myConn, centerSn, topParentName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllParentUsersByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取指定centersn（用户）的所有上级用户
    ''' </summary>
    ''' <param name="topParentName">最上级用户名</param>
    Public Function GetAllParentUsersByCentersn(myConn As SqlClient.SqlConnection, centerSn As Integer, topParentName As String) As List(Of ClassUserInfo)
        ' Calls the stored procedure getAllParentUsersByCentersn. The procedure itself decides
        ' which users count as parents and how topParentName limits the result; this method only
        ' converts the rows it yields. The nested Using blocks dispose the reader first and then
        ' the command.
        Dim myCmd As SqlCommand
        Dim myData As SqlDataReader
        Try
            myCmd = New SqlCommand("getAllParentUsersByCentersn", myConn)
            Using myCmd
                With myCmd
                    .CommandType = CommandType.StoredProcedure
                    ' The names @csn and @parentUsername must match the procedure's declared
                    ' parameters. AddWithValue infers the SQL type from the .NET value, so
                    ' centerSn is sent as an int and topParentName as a string.
                    .Parameters.AddWithValue("@csn", centerSn)
                    .Parameters.AddWithValue("@parentUsername", topParentName)

                    myData = .ExecuteReader()
                    Using myData
                        Dim l = New List(Of ClassUserInfo)
                        While myData.Read()
                            Dim u = GetUserInfoFromReader(myData)
                            If u IsNot Nothing Then l.Add(u)
                        End While

                        Return l
                    End Using

                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "getAllParentUsersByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 查询centersn（csn）下所有子集用户（包含自己）
    ''' </summary>
    Public Function GetAllUserinfoListInCentersn(dbstr As String, centerSn As Integer, Optional isContainsOverdate As Boolean = False) As List(Of ClassUserInfo)
        ' Wrapper for the subordinate-user stored procedure. It opens a connection, closes it
        ' afterwards, and returns Nothing on failure.
        Try
            Using myConn = New SqlClient.SqlConnection(dbstr)
                myConn.Open()
                Return GetAllUserinfoListInCentersn(myConn, centerSn, isContainsOverdate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUserinfoListInCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 查询centersn（csn）下所有子集用户（包含自己和下下级孙子用户）
    ''' </summary>
    Public Function GetAllUserinfoListInCentersn(myConn As SqlClient.SqlConnection, centerSn As Integer, Optional isContainsOverdate As Boolean = False) As List(Of ClassUserInfo)
        ' Calls getAllSubUsersByCentersn with @centersn. The procedure determines which users are
        ' returned and in what order. Rows that fail conversion are skipped like everywhere else.
        Dim myCmd As SqlCommand
        Dim myData As SqlDataReader
        Try
            myCmd = New SqlCommand("getAllSubUsersByCentersn", myConn)
            Using myCmd
                With myCmd
                    .CommandType = CommandType.StoredProcedure
                    .Parameters.AddWithValue("@centersn", centerSn)

                    myData = .ExecuteReader()
                    Using myData
                        Dim l = New List(Of ClassUserInfo)

                        While myData.Read
                            Dim u = GetUserInfoFromReader(myData)
                            If u IsNot Nothing Then l.Add(u)
                        End While

                        Return l
                    End Using

                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllUserinfoListInCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取所有用户列表
    ''' </summary>
    ''' <param name="dbStr">连接字符串</param>
    ''' <param name="isContainsOverDate">是否获取已到期用户，默认为不包含</param>
    Public Function GetUserinfoList(ByVal dbStr As String, Optional isContainsOverDate As Boolean = False) As List(Of ClassUserInfo)
        ' Wrapper for the full user list. The flag is passed through unchanged, and Nothing is
        ' returned on failure.
        Try
            Using myConn = New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetUserinfoList(myConn, isContainsOverDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取所有用户列表
    ''' </summary>
    ''' <param name="sqlCon">sql连接</param>
    ''' <param name="isContainsOverDate">是否获取已到期用户，默认为不包含</param>
    Public Function GetUserinfoList(ByVal sqlCon As SqlClient.SqlConnection, Optional isContainsOverDate As Boolean = False) As List(Of ClassUserInfo)
        ' Builds the query by appending text. Here the filter must begin with "where" because the
        ' base query has none. In the by-centersn and by-username methods it begins with AND
        ' because a WHERE is already present.
        Try
            Dim u As ClassUserInfo
            Dim userlist = New List(Of ClassUserInfo)
            Dim myQuery = "SELECT * FROM UserInfo "
            ' Keeps only users with EnableState true whose EndDate is at least one calendar day
            ' after today. An EndDate of tomorrow gives datediff -1 and is kept. An EndDate of
            ' today gives 0 and is dropped, as is any earlier day. Passing True for the flag skips
            ' this text, so disabled and expired users are returned too.
            Dim myTime = " where (EnableState = 'true') AND (datediff(day,EndDate,GETDATE())<0)"
            If isContainsOverDate = False Then myQuery = myQuery & myTime

            ' The query has no parameters, so it goes through ModuleSql.SqlGetReader instead of
            ' CreateTextCommand.
            Dim myData As SqlDataReader = ModuleSql.SqlGetReader(sqlCon, myQuery, "GetUserinfoList")
            ' The Using block closes the reader before the list is returned, and also if a
            ' conversion or read throws mid-loop.
            Using (myData)
                While (myData.Read())
                    u = GetUserInfoFromReader(myData)
                    If u IsNot Nothing Then userlist.Add(u)
                End While
            End Using
            Return userlist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取用户列表
    ''' </summary>
    ''' <param name="csn">用户ID</param>
    ''' <param name="dbStr">连接字符串</param>
    ''' <param name="isContainsOverDate">是否获取已到期用户，默认为不包含</param>
    Public Function GetUserinfoByCenterSn(ByVal csn As Integer, dbStr As String, Optional isContainsOverDate As Boolean = False) As ClassUserInfo
        ' Wrapper for the by-centersn lookup. Note that csn comes before the connection string in
        ' this overload's parameter order.
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return GetUserinfoByCenterSn(csn, myConn, isContainsOverDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByCenterSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取用户列表
    ''' </summary>
    ''' <param name="csn">用户ID</param>
    ''' <param name="sqlCon">sql连接</param>
    ''' <param name="isContainsOverDate">是否获取已到期用户，默认为不包含</param>
    Public Function GetUserinfoByCenterSn(ByVal csn As Integer, ByVal sqlCon As SqlClient.SqlConnection, Optional isContainsOverDate As Boolean = False) As ClassUserInfo
        ' csn is written into the text as a quoted literal, so csn 42 yields WHERE (Centersn =
        ' '42' ). Because csn is an Integer, only digits and a leading minus can appear. The
        ' expiry filter is appended with AND under the same rule as GetUserinfoList.
        Try
            Dim u As ClassUserInfo
            Dim myQuery = "SELECT * FROM UserInfo WHERE (Centersn = '" & csn & "' )  "
            Dim myTime = " AND (EnableState = 'true') AND (datediff(day,EndDate,GETDATE())<0) "
            If isContainsOverDate = False Then myQuery = myQuery & myTime

            Dim myData As SqlDataReader = ModuleSql.SqlGetReader(sqlCon, myQuery, "GetUserinfoByCenterSn")
            Using (myData)
                ' Returns the first row only. Nothing comes back in four cases: no row matches;
                ' the user is disabled or expired while the flag is False; the row cannot be
                ' converted; or an error was logged.
                While (myData.Read())
                    u = GetUserInfoFromReader(myData)
                    Return u
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByCenterSn1")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取用户
    ''' </summary>
    ''' <param name="userName">用户名（登录名）</param>
    ''' <param name="dbStr">连接字符串</param>
    ''' <param name="isContainsOverDate">是否获取已到期用户，默认为不包含</param>
    Public Function GetUserinfoByUsername(ByVal userName As String, dbStr As String, Optional isContainsOverDate As Boolean = False) As ClassUserInfo
        ' Wrapper for the by-username lookup. It opens and closes its own connection and returns
        ' Nothing on failure.
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return GetUserinfoByUsername(userName, myConn, isContainsOverDate)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByUsername")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取用户
    ''' </summary>
    ''' <param name="userName">用户名（登录名）</param>
    ''' <param name="sqlConn">sql连接</param>
    ''' <param name="isContainsOverDate">是否获取已到期用户，默认为不包含</param>
    Public Function GetUserinfoByUsername(ByVal userName As String, ByVal sqlConn As SqlClient.SqlConnection, Optional isContainsOverDate As Boolean = False) As ClassUserInfo
        ' userName is bound as @p0 without trimming or lowercasing. The UserName on the returned
        ' object is lowercased by GetUserInfoFromReader, so it can differ in case from the
        ' argument. The expiry filter follows the same rule as the other lookups.
        Try
            Dim u As ClassUserInfo
            Dim myQuery = "SELECT * FROM UserInfo WHERE (UserName = @p0 )  "
            Dim myTime = " AND (EnableState = 'true') AND (datediff(day,EndDate,GETDATE())<0) "
            If isContainsOverDate = False Then myQuery = myQuery & myTime

            Dim myData As SqlDataReader = CreateTextCommand(sqlConn, myQuery, userName).ExecuteReader()
            Using (myData)
                While (myData.Read())
                    u = GetUserInfoFromReader(myData)
                    Return u
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoByUsername")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the reader's current row to a new ClassUserInfo by column name, so the column order of
    ''' SELECT * does not matter but every named column must exist. A missing column or failed
    ''' conversion is logged and makes this return Nothing for the whole row. OrgCode is the
    ''' exception, because it has its own Try. The method is Shared, so any reader over UserInfo
    ''' columns can use it, including the stored-procedure results.
    ''' </summary>
    Public Shared Function GetUserInfoFromReader(r As SqlDataReader) As ClassUserInfo
        Try
            Dim u = New ClassUserInfo

            With r
                u.CenterSN = CInt(.Item("Centersn"))
                ' UserName and UserPwd are trimmed and lowercased. Anything compared with them
                ' later must lowercase the other side, so "Admin " loads as "admin". ContactUser,
                ' Phone and Address are only trimmed, and WeiXin is kept exactly as stored.
                u.UserName = Trim(CType(.Item("UserName"), String)).ToLower
                u.UserPwd = Trim(CType(.Item("UserPwd"), String)).ToLower
                u.BelongsTo = CInt(.Item("BelongsTo"))
                ' Right01 through Right20 map one-to-one, in this order, to these permission
                ' flags. InsertUserinfo and UpdateUserinfo write the same flags to the same
                ' columns, so any change to the mapping must be made in all three places.
                u.AddUser = CBool(.Item("Right01"))
                u.ModifyUser = CBool(.Item("Right02"))
                u.DeleteUser = CBool(.Item("Right03"))
                u.AddVehicle = CBool(.Item("Right04"))
                u.ArrVehicle = CBool(.Item("Right05"))
                u.DelVehicle = CBool(.Item("Right06"))
                u.SetInterval = CBool(.Item("Right07"))
                u.AllowCut = CBool(.Item("Right08"))
                u.AllowListen = CBool(.Item("Right09"))
                u.ModifyId = CBool(.Item("Right10"))
                u.ModifyIP = CBool(.Item("Right11"))
                u.ModifyEndVehicleServerDate = CBool(.Item("Right12"))
                u.ModifyEndServerDate = CBool(.Item("Right13"))
                u.ModifyVehicle = CBool(.Item("Right14"))
                u.SetOilOM = CBool(.Item("Right15"))
                u.SetDistanceTip = CBool(.Item("Right16"))
                u.BatchGpsLiXian = CBool(.Item("Right17"))
                u.BatchAlert = CBool(.Item("Right18"))
                u.ManualTakePhoto = CBool(.Item("Right19"))
                u.AutoTakePhoto = CBool(.Item("Right20"))

                u.ContactUser = Trim(CType(.Item("ContactUser"), String))
                u.Phone = Trim(CType(.Item("Phone"), String))
                u.Address = Trim(CType(.Item("Address"), String))
                u.EnableState = CBool(.Item("EnableState"))
                u.CreateDate = CDate(.Item("CreateDate"))
                u.UpdateDate = CDate(.Item("UpdateDate"))
                u.EndDate = CDate(.Item("EndDate"))
                u.LocalLevel = CInt(.Item("LocalLevel"))
                u.WeiXin = CType(.Item("WeiXin"), String)
                ' The stored RightExt value must convert to an unsigned 64-bit integer. A value
                ' that cannot be converted makes the whole row return Nothing.
                u.RightExt = CType(.Item("RightExt"), UInt64)
                ' OrgCode failures are swallowed separately. A missing or unconvertible OrgCode
                ' leaves u.OrgCode at whatever ClassUserInfo gives it by default, and the user is
                ' still returned.
                Try
                    u.OrgCode = CType(.Item("OrgCode"), Integer)
                Catch ex As Exception

                End Try
            End With

            Return u
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserInfoFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 向数据库插入用户信息
    ''' </summary>
    ''' <param name="u">用户类</param>
    ''' <param name="dbStr">连接字符串</param>
    Public Function InsertUserinfo(ByVal u As ClassUserInfo, ByVal dbStr As String) As Integer
        ' Wrapper for the insert. It returns the inner result, or -1 if opening the connection
        ' fails.
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return InsertUserinfo(u, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertUserinfo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 向数据库插入用户信息
    ''' </summary>
    ''' <param name="u">用户类</param>
    ''' <param name="myConn">sql连接</param>
    Public Function InsertUserinfo(ByVal u As ClassUserInfo, ByVal myConn As SqlClient.SqlConnection) As Integer
        ' Returns the ExecuteNonQuery count, which is 1 when the row is inserted, or -1 after a
        ' logged failure. Centersn is not in the column list, so the database supplies it.
        ' CreateDate and UpdateDate both receive Now(), so a new row starts with equal creation
        ' and update times.
        Try
            ' Only the six free-text fields go as parameters. They are @p0 to @p5 in the order
            ' passed to CreateTextCommand: UserName, UserPwd, ContactUser, Phone, Address, WeiXin.
            ' Their placeholders in VALUES must keep that order. Each Boolean is concatenated as
            ' 'True' or 'False', which SQL Server converts to 1 or 0 for a bit column.
            Dim mysql = "INSERT INTO [UserInfo]([UserName],[UserPwd],[BelongsTo],[Right01],[Right02],[Right03],[Right04],[Right05],[Right06],[Right07],[Right08],[Right09],[Right10],[Right11],[Right12],[Right13],[Right14],[Right15],[Right16],[Right17],[Right18],[Right19],[Right20],[ContactUser],[Phone],[Address],[EnableState],[CreateDate],[UpdateDate],[EndDate],[LocalLevel],[weixin],[rightext],[orgCode])" & _
                    "VALUES(@p0,@p1," & u.BelongsTo & ",'" & u.AddUser & "','" & _
                     u.ModifyUser & "','" & u.DeleteUser & "','" & _
                     u.AddVehicle & "','" & u.ArrVehicle & "','" & u.DelVehicle & "','" & u.SetInterval & "','" & u.AllowCut & "','" & _
                     u.AllowListen & "','" & u.ModifyId & "','" & u.ModifyIP & "','" & u.ModifyEndVehicleServerDate & "','" & _
                     u.ModifyEndServerDate & "','" & u.ModifyVehicle & "','" & _
                     u.SetOilOM & "','" & u.SetDistanceTip & "','" & u.BatchGpsLiXian & "','" & u.BatchAlert & "','" & u.ManualTakePhoto & "','" & u.AutoTakePhoto & _
                    "',@p2,@p3,@p4 ,'" & u.EnableState & "','" & Now() & "' ,'" & Now() & _
                    "','" & u.EndDate & "'," & u.LocalLevel & ",@p5," & u.RightExt & "," & u.OrgCode & ")"
            Using myCmd = CreateTextCommand(myConn, mysql, u.UserName, u.UserPwd, u.ContactUser, u.Phone, u.Address, u.WeiXin)
                Return myCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertUserinfo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 获取用户列表
    ''' </summary>
    ''' <param name="dbStr">连接字符串</param>
    ''' <param name="orgCode">组织机构代码</param>
    Public Function GetUserinfoListByOrgCode(ByVal dbStr As String, ByVal orgCode As Integer) As List(Of ClassUserInfo)
        ' Wrapper for the organisation-code lookup. It opens and closes its own connection and
        ' returns Nothing on failure.
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return GetUserinfoListByOrgCode(myConn, orgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取用户列表
    ''' </summary>
    ''' <param name="sqlConn">sql连接</param>
    ''' <param name="orgCode">组织机构代码</param>
    Public Function GetUserinfoListByOrgCode(ByVal sqlConn As SqlClient.SqlConnection, ByVal orgCode As Integer) As List(Of ClassUserInfo)
        ' orgCode is an Integer written straight into the text. There is no EnableState or EndDate
        ' filter, so disabled and expired users in the organisation are included.
        Try
            Dim myQuery = "select * from userinfo where orgCode=" & orgCode
            Dim ulist = New List(Of ClassUserInfo)
            Dim myData As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, myQuery, "GetUserinfoListByOrgCode")
            Using (myData)
                While (myData.Read())
                    Dim u = GetUserInfoFromReader(myData)
                    If u IsNot Nothing Then ulist.Add(u)
                End While
            End Using
            Return ulist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserinfoListByOrgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 修改用户信息
    ''' </summary>
    ''' <param name="u">用户类</param>
    ''' <param name="dbStr">连接字符串</param>
    ''' <param name="csn">用户ID</param>
    Public Function UpdateUserinfo(ByVal u As ClassUserInfo, ByVal dbStr As String, ByVal csn As Integer) As Integer
        ' Wrapper for the update. It returns the inner result, or -1 if opening the connection
        ' fails.
        Try
            Using myConn = New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return UpdateUserinfo(u, myConn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateUserinfo")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 修改用户信息
    ''' </summary>
    ''' <param name="u">用户类</param>
    ''' <param name="myConn">sql连接</param>
    ''' <param name="csn">用户ID</param>
    Public Function UpdateUserinfo(ByVal u As ClassUserInfo, ByVal myConn As SqlClient.SqlConnection, ByVal csn As Integer) As Integer
        ' The row to change is chosen by the csn argument, not by u.CenterSN, so the caller must
        ' pass the target row's id. The result is the affected-row count: 0 when no user has that
        ' centersn, or -1 after a logged failure. CreateDate is absent from SET, so it keeps its
        ' insert value, while UpdateDate is reset to Now().
        Try
            Dim mysql As String
            With u
                mysql = "UPDATE UserInfo SET  UserName =@p0, UserPwd =@p1" & _
                        ", Right01 ='" & .AddUser & "', Right02 ='" & .ModifyUser & "', Right03 ='" & _
                        .DeleteUser & "', Right04 ='" & .AddVehicle & "', Right05 ='" & .ArrVehicle & _
                        "', Right06 ='" & .DelVehicle & "', Right07 ='" & .SetInterval & "', Right08 ='" & .AllowCut & _
                        "', Right09 ='" & .AllowListen & "', Right10 ='" & .ModifyId & "', Right11 ='" & .ModifyIP & _
                        "', Right12 ='" & .ModifyEndVehicleServerDate & _
                        "', Right13 ='" & .ModifyEndServerDate & _
                        "', Right14 ='" & .ModifyVehicle & "', Right15 ='" & .SetOilOM & _
                        "', Right16='" & .SetDistanceTip & "', Right17='" & .BatchGpsLiXian & "' , Right18='" & _
                        .BatchAlert & "' ,Right19='" & .ManualTakePhoto & "' ,Right20='" & .AutoTakePhoto & _
                        "', ContactUser =@p2, Phone =@p3, Address =@p4" & _
                        ", EnableState ='" & .EnableState & "', EndDate ='" & .EndDate & "', UpdateDate ='" & Now() & _
                        "',WeiXin=@p5, RightExt=" & .RightExt & " , belongsto=" & .BelongsTo & " , locallevel=" & .LocalLevel & _
                        ", orgCode=" & .OrgCode & " where centersn=" & csn
            End With

            ' Uses the same @p0 to @p5 order as InsertUserinfo: UserName, UserPwd, ContactUser,
            ' Phone, Address, WeiXin. The placeholders in the SET clause must match it.
            Using myCmd = CreateTextCommand(myConn, mysql, u.UserName, u.UserPwd, u.ContactUser, u.Phone, u.Address, u.WeiXin)
                Return myCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateUserinfo1")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除用户信息
    ''' </summary>
    ''' <param name="centersn">用户ID</param>
    ''' <param name="dbStr">连接字符串</param>
    Public Function DeleteUserInfoByCenterSn(ByVal centersn As Integer, ByVal dbStr As String) As Integer
        ' Wrapper for the delete. It returns the inner result, or -1 if opening the connection
        ' fails.
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return DeleteUserInfoByCenterSn(centersn, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteUserInfoByCenterSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 删除用户信息
    ''' </summary>
    ''' <param name="centersn">用户ID</param>
    ''' <param name="myCon">SQL连接</param>
    Public Function DeleteUserInfoByCenterSn(ByVal centersn As Integer, ByVal myCon As SqlConnection) As Integer
        ' The statement touches only the UserInfo row with this centersn. Users whose BelongsTo
        ' points to it, and rows in other tables, are not changed by it. The result is whatever
        ' ModuleSql.SqlExecuteNonQuery returns, or -1 if it throws.
        Try
            Dim mysql As String
            mysql = "delete from userinfo where centersn=" & centersn
            Return ModuleSql.SqlExecuteNonQuery(myCon, mysql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteUserInfoByCenterSn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 获取用户列表(subs)
    ''' </summary>
    ''' <param name="myCon">sql连接</param>
    Public Function GetUserInfoListByBelongTo(ByVal centerSn As Integer, ByVal myCon As SqlConnection) As List(Of ClassUserInfo)
        ' Returns users whose BelongsTo column equals centerSn, with no enabled or expiry filter.
        ' The Return sits inside Using, so the reader is disposed before the list reaches the
        ' caller.
        Try
            Dim myData As SqlDataReader = ModuleSql.SqlGetReader(myCon, "SELECT  *  " & "FROM userInfo " & "WHERE BelongsTo = " & centerSn, "GetUserInfoListByBelongTo")
            Using myData
                Dim ulist = New List(Of ClassUserInfo)
                While (myData.Read())
                    Dim u = GetUserInfoFromReader(myData)
                    If u IsNot Nothing Then ulist.Add(u)
                End While
                Return ulist
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserInfoListByBelongTo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取用户列表(subs)
    ''' </summary>
    ''' <param name="dbStr">连接字符串</param>
    Public Function GetUserInfoListByBelongTo(ByVal centerSn As Integer, ByVal dbStr As String) As List(Of ClassUserInfo)
        ' Wrapper with the connection string as the second argument. It opens a connection for the
        ' BelongsTo lookup and returns Nothing on failure.
        Try
            Using myConn = New SqlConnection(dbStr)
                myConn.Open()
                Return GetUserInfoListByBelongTo(centerSn, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserInfoListByBelongTo")
        End Try
        Return Nothing
    End Function

    Private Shared Function CreateTextCommand(ByVal conn As SqlConnection, ByVal sql As String, ByVal ParamArray values() As String) As SqlCommand
        Dim cmd = New SqlCommand(sql, conn)
        For i = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(values(i), String.Empty))
        Next
        Return cmd
    End Function

End Class
