''' <summary>
''' Keeps group records (ClassGroup) in step between a SQL GroupInfo table and an in-memory list.
''' Most database operations come as pairs: an overload taking a connection string opens its own
''' connection, passes it to the overload taking an open SqlConnection, and disposes it afterwards.
''' Every row read goes through GetGroupInfoFromReader, and rows it cannot map are skipped. Most
''' methods log exceptions through My.Application.Log and return Nothing, 0 or -1 rather than
''' throwing. The in-memory side holds one list, exposed as GroupList, in which Add, Remove and the
''' lookup methods match entries by groupID or GroupName.
''' </summary>
Public Class ClassGroupManager
    Public Sub New()
        ' Creating the list here means Clear, Add and the lookups work on a new instance before
        ' GroupList is ever assigned.
        groupListValue = New List(Of ClassGroup)
    End Sub
    ''' <summary>
    ''' Like the other connection-string overloads, this creates and opens a connection, returns the
    ''' inner call's result, and disposes the connection when the Using block exits. The list is
    ''' fully built before that, so it stays usable afterwards. An open failure is logged and yields
    ''' Nothing.
    ''' </summary>
    Public Function GetPublicGroup(ByVal csn As Integer, ByVal dbStr As String) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetPublicGroup(csn, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPublicGroup")
        End Try
        Return Nothing
    End Function
    Public Function GetPublicGroup(ByVal csn As Integer, ByVal myConn As SqlClient.SqlConnection) As List(Of ClassGroup)
        Try
            ' Reads every row with isshare=1; the query has no other condition.
            Dim str As String = "select * from groupinfo where isshare=1"
            Dim list As New List(Of ClassGroup)
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoByGroupID")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    ' GetGroupInfoFromReader returns Nothing for a row whose columns fail to
                    ' convert, so such rows are dropped rather than added as Nothing.
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
            End Using
            ' No shared rows gives an empty list; Nothing means an exception was logged.
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPublicGroup")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first row that maps to a ClassGroup, or Nothing if none does. The Return inside
    ''' the Using closes the reader before control leaves.
    ''' </summary>
    Public Function GetGroupInfoByGroupID(ByVal groupID As Integer, ByVal myConn As SqlClient.SqlConnection) As ClassGroup
        Try
            ' groupID is an Integer, so the concatenation always produces a bare number in the
            ' WHERE clause.
            Dim str As String = "SELECT  * FROM GroupInfo WHERE    GroupID=" & groupID
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoByGroupID")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        Return g
                    End If
                End While
            End Using
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupID")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByGroupID(ByVal groupID As Integer, ByVal dbStr As String) As ClassGroup
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoByGroupID(groupID, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' If an exception is logged, the function ends without a Return and yields 0, the Integer
    ''' default, which reads the same as no rows deleted.
    ''' </summary>
    Public Function DeleteGroupInfoByCenterSNGroupID(ByVal g As ClassGroup, ByVal centersn As Integer, ByVal dbStr As String) As Integer
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return DeleteGroupInfoByCenterSNGroupID(g, centersn, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSNGroupID")
        End Try
    End Function
    Public Function DeleteGroupInfoByCenterSNGroupID(ByVal g As ClassGroup, ByVal centersn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' A row is removed only when both its groupid and its centersn match. A g of Nothing
            ' raises an exception here, which is logged, and the result is 0.
            Dim str As String = String.Format("delete from groupInfo where groupid={0} and centersn={1}", g.groupID, centersn)
            ' Returns whatever count SqlExecuteNonQuery reports for the statement.
            Return SqlExecuteNonQuery(sqlConn, str)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSNGroupID")
        End Try
    End Function

    Public Function DeleteGroupInfoByCenterSN(ByVal centersn As Integer, ByVal dbStr As String) As Integer
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return DeleteGroupInfoByCenterSN(centersn, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSN")
        End Try
    End Function
    Public Function DeleteGroupInfoByCenterSN(ByVal centersn As Integer, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' Removes every group of that center in one statement, whatever its belongto value.
            ' This statement does not touch _Grouping rows.
            Dim str As String = String.Format("delete from groupInfo where  centersn={0}", centersn)
            Return SqlExecuteNonQuery(sqlConn, str)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByCenterSN")
        End Try
    End Function
    Public Function DeleteGroupInfoByGroupName(ByVal groupName As String, dbStr As String) As Integer
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return DeleteGroupInfoByGroupName(groupName, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByGroupName")
        End Try
    End Function
    Public Function DeleteGroupInfoByGroupName(ByVal groupName As String, sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' Doubling each apostrophe lets a name such as O'Neil match as written. Every row with
            ' that exact name is deleted, in every center.
            Dim str As String = String.Format("delete from groupInfo where groupName='{0}'", Replace(groupName, "'", "''"))
            Return SqlExecuteNonQuery(sqlConn, str)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteGroupInfoByGroupName")
        End Try
    End Function
    ''' <summary>
    ''' There is no Try here, so a failure to open the connection reaches the caller instead of
    ''' being logged.
    ''' </summary>
    Public Function InsertGroupInfo(ByVal g As ClassGroup, ByVal dbstr As String) As Integer
        Using myconn As New SqlClient.SqlConnection(dbstr)
            myconn.Open()
            Return InsertGroupInfo(g, myconn)
        End Using
    End Function
    Public Function InsertGroupInfo(ByVal g As ClassGroup, ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            ' Text fields are stored exactly as given, without trimming, unlike UpdateGroupInfo.
            ' IsShare is concatenated as the text True or False inside quotes, while Centersn and
            ' belongto go in as bare numbers. GroupID and CreateDate are not supplied here.
            Dim str As String = "INSERT INTO GroupInfo ([CenterSN], [GroupName], [GroupManager], [GroupAddress], [GroupPhone], [belongto], [isShare]) VALUES (" & g.Centersn & ",'" & Replace(g.GroupName, "'", "''") & "', '" & Replace(g.GroupManager, "'", "''") & "', '" & Replace(g.GroupAddress, "'", "''") & "', '" & Replace(g.GroupPhone, "'", "''") & "'," & g.belongto & ",'" & g.IsShare & "')"
            Return SqlExecuteNonQuery(sqlConn, str)
        Catch ex As Exception
            ' A logged failure leaves the function without a Return, so the result is 0.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertGroupInfo")
        End Try

    End Function
    ''' <summary>
    ''' -1 marks a logged failure, so callers can tell it apart from an update that matched 0 rows.
    ''' </summary>
    Public Function UpdateGroupInfo(ByVal g As ClassGroup, ByVal dbStr As String) As Integer
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return UpdateGroupInfo(g, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateGroupInfo")
        End Try
        Return -1
    End Function
    Public Function UpdateGroupInfo(ByVal g As ClassGroup, ByVal sqlCon As SqlClient.SqlConnection) As Integer
        Try
            ' Only name, manager, address, phone, share flag and belongto are written; CenterSN
            ' and CreateDate keep their stored values. Text is trimmed before the apostrophes are
            ' doubled, and the row is chosen by GroupID alone.
            Dim str As String = "UPDATE GroupInfo SET GroupName = '" & Replace(Trim(g.GroupName), "'", "''") & "', GroupManager = '" & Replace(Trim(g.GroupManager), "'", "''") & "', GroupAddress = '" & Replace(Trim(g.GroupAddress), "'", "''") & "', GroupPhone = '" & Replace(Trim(g.GroupPhone), "'", "''") & "' , isShare='" & g.IsShare & "',belongto=" & g.belongto & "   WHERE  GroupID = " & g.groupID
            Return SqlExecuteNonQuery(sqlCon, str)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateGroupInfo")
        End Try
        Return -1
    End Function
    Public Function GetEmptyGroupList(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetEmptyGroupList(myConn, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEmptyGroupList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists the groups of a center that have no row in _Grouping. For example, if center 2 owns
    ''' groups 10 and 11 and _Grouping holds only group 10, the result is just group 11.
    ''' </summary>
    Public Function GetEmptyGroupList(ByVal sqlConn As SqlClient.SqlConnection, ByVal centersn As Integer) As List(Of ClassGroup)
        Try
            ' The subquery collects the GroupIDs of this center that join to _Grouping, and the
            ' outer query keeps this center's groups that are not among them.
            Dim str As String = " select * from GroupInfo where GroupID not in " & " (SELECT     GroupInfo.groupid " & " FROM         GroupInfo INNER JOIN " & "                       _Grouping ON GroupInfo.GroupID = _Grouping.GroupID where groupinfo.CenterSN =" & centersn & ")" & "                       and groupinfo.CenterSN=" & centersn
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, str, "GetEmptyGroupList")
                Dim list As New List(Of ClassGroup)
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
                ' The list is returned from inside the Using, so the reader is closed by then; an
                ' empty list means every group of the center is in _Grouping.
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetEmptyGroupList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the current reader row to a new ClassGroup. Any conversion error is logged and gives
    ''' Nothing, which every caller in this class checks for before using the result.
    ''' </summary>
    Public Overloads Function GetGroupInfoFromReader(ByVal r As SqlClient.SqlDataReader) As ClassGroup
        Try
            Dim g As New ClassGroup()
            With g
                ' CInt and CBool throw on a DBNull value, so a row with a null GroupID, belongto,
                ' Centersn or IsShare ends up as Nothing.
                .groupID = CInt(r("GroupID"))
                ' The text columns go through isStrDbNull before Trim, unlike the numeric columns,
                ' so stored padding never reaches GroupName and the other strings.
                .GroupName = Trim(isStrDbNull(r, "GroupName"))
                .GroupManager = Trim(isStrDbNull(r, "GroupManager"))
                .GroupAddress = Trim(isStrDbNull(r, "GroupAddress"))
                .GroupPhone = Trim(isStrDbNull(r, "GroupPhone"))
                .belongto = CInt(r("belongto"))
                .Centersn = CInt(r("Centersn"))
                .IsShare = CBool(r("IsShare"))
                ' CreateDate is kept as text, converted with CStr, rather than as a date.
                .CreateDate = CStr(r("CreateDate"))
            End With
            Return g
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoFromReader")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' With no Try, connection errors propagate to the caller, unlike most other connection-string
    ''' overloads.
    ''' </summary>
    Public Function GetGroupInfoList(ByVal dbStr As String) As List(Of ClassGroup)
        Using myConn As New SqlClient.SqlConnection(dbStr)
            myConn.Open()
            Return GetGroupInfoList(myConn)
        End Using
    End Function
    ''' <summary>
    ''' Returns all groups of every center, unfiltered and in no stated order.
    ''' </summary>
    Public Function GetGroupInfoList(ByVal myConn As SqlClient.SqlConnection) As List(Of ClassGroup)
        Try
            Dim list As New List(Of ClassGroup)
            Dim str As String = "select * from groupinfo "
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoList")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoList")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByCentersnGroupName(ByVal centersn As Integer, ByVal groupName As String, ByVal myConn As SqlClient.SqlConnection) As ClassGroup
        Try
            ' Both values must match; groupName is trimmed before comparison, and the first
            ' mappable row is returned.
            Dim str As String = "SELECT    * FROM GroupInfo WHERE   CenterSN = " & centersn & " and GroupName='" & Replace(Trim(groupName), "'", "''") & "'"
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoByCentersnGroupName")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        Return g
                    End If
                End While
            End Using
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByCentersnGroupName(ByVal centersn As Integer, ByVal groupName As String, ByVal dbStr As String) As ClassGroup
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoByCentersnGroupName(centersn, groupName, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' When several groups share a manager, the first row the database returns wins, since the
    ''' query sets no order.
    ''' </summary>
    Public Function GetGroupInfoByGroupManager(ByVal GroupManager As String, ByVal myConn As SqlClient.SqlConnection) As ClassGroup
        Try
            Dim str As String = "SELECT    * FROM GroupInfo WHERE    GroupManager='" & Replace(Trim(GroupManager), "'", "''") & "'"
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoByGroupManager")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        Return g
                    End If
                End While
            End Using
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupManager")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByGroupManager(ByVal GroupManager As String, ByVal dbStr As String) As ClassGroup
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoByGroupManager(GroupManager, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupManager")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Unlike the other list readers, this returns Nothing, not an empty list, when no group
    ''' matches. Callers must test for Nothing before using the result.
    ''' </summary>
    Public Function GetGroupInfoByGroupName(ByVal groupName As String, ByVal myConn As SqlClient.SqlConnection, Optional ByVal isShare As EnumYesNoAll = EnumYesNoAll.无) As List(Of ClassGroup)
        Try
            Dim str As String = "SELECT * FROM GroupInfo WHERE    GroupName='" & Replace(Trim(groupName), "'", "''") & "' "
            ' EnumYesNoAll.否 adds isShare='False' and EnumYesNoAll.是 adds isShare='True'. Any
            ' other value, including the default EnumYesNoAll.无, adds no share filter.
            Select Case isShare
                Case EnumYesNoAll.否
                    str = str & " and isShare='" & False & "'"
                Case EnumYesNoAll.是
                    str = str & " and isShare='" & True & "'"
            End Select
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoByGroupName")
                Dim list As New List(Of ClassGroup)
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
                ' An empty list falls through to Return Nothing after the reader closes.
                If list.Count > 0 Then
                    Return list
                End If
            End Using
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByGroupName(ByVal groupName As String, ByVal dbStr As String, Optional ByVal isShare As EnumYesNoAll = EnumYesNoAll.无) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoByGroupName(groupName, myConn, isShare)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByCentersnGroupID(ByVal csn As Integer, ByVal groupID As Integer, ByVal myConn As SqlClient.SqlConnection) As ClassGroup
        Try
            ' Both groupID and CenterSN must match, so a GroupID from another center gives
            ' Nothing.
            Dim str As String = "SELECT  * FROM GroupInfo WHERE GroupID=" & groupID & "  and  CenterSN = " & csn
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoByCentersnGroupID")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        Return g
                    End If
                End While
            End Using
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupID")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoByCentersnGroupID(ByVal csn As Integer, ByVal groupID As Integer, ByVal dbStr As String) As ClassGroup
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoByCentersnGroupID(csn, groupID, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersnGroupID")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupNameGroupPhone(ByVal dbStr As String, ByVal groupName As String, ByVal groupPhone As String) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoListByGroupNameGroupPhone(myConn, groupName, groupPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupNameGroupPhone")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupNameGroupPhone(ByVal myConn As SqlClient.SqlConnection, ByVal groupName As String, ByVal groupPhone As String) As List(Of ClassGroup)
        Try
            Dim list As New List(Of ClassGroup)
            ' Name and phone must both match exactly after trimming; both are compared across all
            ' centers.
            Dim str As String = "select * from groupinfo where groupName='" & Replace(Trim(groupName), "'", "''") & "' and groupPhone='" & Replace(Trim(groupPhone), "'", "''") & "'"
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoListByGroupNameGroupPhone")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupNameGroupPhone")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupNameLike(ByVal dbStr As String, ByVal groupName As String, ByVal centersn As Integer) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoListByGroupNameLike(myConn, groupName, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupNameLike")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupNameLike(ByVal myConn As SqlClient.SqlConnection, ByVal groupName As String, ByVal centersn As Integer) As List(Of ClassGroup)
        Try
            Dim list As New List(Of ClassGroup)
            ' A substring match within one center: a search for "abc" finds "xabcy". A % or _ in
            ' groupName is passed through unchanged and acts as a LIKE wildcard.
            Dim str As String = "select * from groupinfo where groupName like '%" & Replace(Trim(groupName), "'", "''") & "%' and centersn=" & centersn
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoListByGroupNameLike")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupNameLike")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupName(ByVal dbStr As String, ByVal groupName As String) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoListByGroupName(myConn, groupName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByGroupName(ByVal myConn As SqlClient.SqlConnection, ByVal groupName As String) As List(Of ClassGroup)
        Try
            Dim list As New List(Of ClassGroup)
            Dim str As String = "select * from groupinfo where groupName='" & Replace(Trim(groupName), "'", "''") & "'"
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoListByGroupName")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByGroupName")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByCentersnBelongTo(ByVal centersn As Integer, ByVal dbStr As String, ByVal gid As Integer) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoListByCentersnBelongTo(centersn, myConn, gid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByCentersnBelongTo")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByCentersnBelongTo(ByVal centersn As Integer, ByVal myConn As SqlClient.SqlConnection, ByVal gid As Integer) As List(Of ClassGroup)
        Try
            Dim list As New List(Of ClassGroup)
            ' Returns only the direct children of gid in this center; GetAllSubGroupsByGroupID
            ' follows the chain to deeper levels.
            Dim str As String = "select * from groupinfo where centersn=" & centersn & " and belongto=" & gid
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoListByCentersnBelongTo")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoListByCentersnBelongTo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    '''     获取分组及其所有下属分组
    ''' </summary>
    Public Function GetAllSubGroupsByGroupID(ByVal centersn As Integer, ByVal dbStr As String, ByVal gid As Integer) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetAllSubGroupsByGroupID(centersn, myConn, gid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllSubGroupsByGroupID")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the group gid and every group below it through belongto links, in one recursive
    ''' query.
    ''' </summary>
    Public Function GetAllSubGroupsByGroupID(ByVal centersn As Integer, ByVal myConn As SqlClient.SqlConnection, ByVal gid As Integer) As List(Of ClassGroup)
        Try
            ' The anchor part picks gid within centersn. The recursive part then adds each group
            ' whose belongto equals a groupid already found, matching on belongto alone. For
            ' example, with rows 7 (belongto 5) and 9 (belongto 7), gid 5 gives 5, 7 and 9. A
            ' belongto chain that loops back raises an error at SQL Server's recursion limit, and
            ' this method then returns Nothing.
            Dim str As String = "with temp_groups as( " & _
                " select * from groupinfo where centersn=" & centersn & " and groupid=" & gid & _
                " union all " & _
                " select  a.* from groupinfo A,temp_groups B where b.groupid=a.belongto" & _
                ") " & _
                " select * from temp_groups "
            Dim list As New List(Of ClassGroup)
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllSubGroupsByGroupID")
        End Try
        Return Nothing
    End Function
    Public Function GetGroupInfoListByCentersn(ByVal centersn As Integer, ByVal dbStr As String) As List(Of ClassGroup)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetGroupInfoListByCentersn(centersn, myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the groups that belong to a center through any of three routes, each group once and
    ''' sorted by name.
    ''' </summary>
    Public Function GetGroupInfoListByCentersn(ByVal centersn As Integer, ByVal myConn As SqlClient.SqlConnection) As List(Of ClassGroup)
        Try
            Dim list As New List(Of ClassGroup)
            ' The three unioned ID sets are: groups of this center whose belongto names an
            ' existing GroupID; groups of this center with belongto -1; and groups linked to this
            ' center through _Grouping. A group of this center whose belongto points to an ID that
            ' no longer exists is left out unless _Grouping links it.
            Dim str As String = "SELECT  *  FROM GroupInfo as c  WHERE     (c.GroupID IN " & _
                " (SELECT b.groupid FROM GroupInfo as b,GroupInfo as a where  (b.centersn=" & centersn & " and a.GroupID=b.belongto )" & _
                " union " & _
                " select b.groupid from groupinfo as b where (b.centersn=" & centersn & " and b.belongto=-1)" & _
                " union " & _
                " SELECT d.GroupID FROM  GroupInfo as d INNER JOIN" & _
                " _Grouping ON d.GroupID = _Grouping.GroupID" & _
                " WHERE (_Grouping.CenterSN = " & centersn & ")" & _
                ")) order by groupName asc"
            Using r As SqlClient.SqlDataReader = SqlGetReader(myConn, str, "GetGroupInfoListByCentersn")
                While r.Read
                    Dim g As ClassGroup = GetGroupInfoFromReader(r)
                    If Not g Is Nothing Then
                        list.Add(g)
                    End If
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoByCentersn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a ClassGroup from a string array whose fields start at an offset that depends on the
    ''' side. EnumIsClient.客户端 uses 4, EnumIsClient.服务器端 uses 3, and any other value keeps 3.
    ''' </summary>
    Public Function GetGroupFromStr(ByVal mystr() As String, ByVal isClient As EnumIsClient) As ClassGroup
        Try
            Dim startIndex As Integer = 3
            Select Case isClient
                Case WindowsControlLibrary.EnumIsClient.客户端
                    startIndex = 4
                Case WindowsControlLibrary.EnumIsClient.服务器端
                    startIndex = 3
            End Select
            Dim g As New ClassGroup()
            ' An array shorter than 7 entries returns a fresh ClassGroup with nothing read into
            ' it, not Nothing, so Add will still store it.
            If mystr.Length < 7 Then Return g
            ' FromStr receives the whole array together with the offset chosen above.
            g.FromStr(mystr, startIndex)
            Return g
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupInfoFromStr")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The setter stores the given list reference itself, so later changes made through this class
    ''' show up in the caller's list. Assigning Nothing makes Clear and Add throw.
    ''' </summary>
    Public Property GroupList() As List(Of ClassGroup)
        Get
            Return groupListValue
        End Get
        Set(ByVal value As List(Of ClassGroup))
            groupListValue = value
        End Set
    End Property
    Private groupListValue As List(Of ClassGroup)
    ''' <summary>
    ''' Empties the current list object, which is also seen by any holder of the same reference.
    ''' </summary>
    Public Sub Clear()
        GroupList.Clear()
    End Sub
    Public Sub Add(ByVal mystr() As String, ByVal isClient As EnumIsClient)
        Add(GetGroupFromStr(mystr, isClient))
    End Sub
    ''' <summary>
    ''' Works as an insert-or-replace keyed on groupID. For example, adding a group with ID 4 when
    ''' the list already holds ID 4 overwrites that slot in place, keeping its position; an unknown
    ''' ID is appended. Nothing is ignored.
    ''' </summary>
    Public Sub Add(ByVal g As ClassGroup)
        If Not g Is Nothing Then
            Dim g1 As ClassGroup = IsContainsGroup(g)
            If g1 Is Nothing Then
                GroupList.Add(g)
            Else
                ' IsContainsGroup has just found a match, so the index is normally valid. The
                ' check for -1 guards the case where no index comes back.
                Dim i As Integer = GetGroupIndex(g)
                If i <> -1 Then
                    GroupList(i) = g
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The stored instance found by groupID is removed, so a different object carrying the same ID
    ''' still removes the entry.
    ''' </summary>
    Public Sub Remove(ByVal g As ClassGroup)
        If Not g Is Nothing Then
            Dim g1 As ClassGroup = IsContainsGroup(g)
            If Not g1 Is Nothing Then
                GroupList.Remove(g1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' A linear scan that returns the first stored group with the same groupID, or Nothing. A g of
    ''' Nothing throws inside the Try, which is logged, and the result is Nothing.
    ''' </summary>
    Public Function IsContainsGroup(ByVal g As ClassGroup) As ClassGroup
        Try
            For i As Integer = 0 To GroupList.Count - 1
                If GroupList.Item(i).groupID = g.groupID Then
                    Return GroupList.Item(i)
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsGroup")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Gives the position of the first entry with the same groupID, or -1 when none matches or an
    ''' exception is logged.
    ''' </summary>
    Public Function GetGroupIndex(ByVal g As ClassGroup) As Integer
        Try
            For i As Integer = 0 To GroupList.Count - 1
                If GroupList.Item(i).groupID = g.groupID Then
                    Return i
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupIndex")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the first entry whose GroupName equals gname using =. Names loaded through
    ''' GetGroupInfoFromReader are trimmed, so pass a trimmed name.
    ''' </summary>
    Public Function GetGroupByGroupName(ByVal gname As String) As ClassGroup
        Try
            For i As Integer = 0 To GroupList.Count - 1
                If GroupList.Item(i).GroupName = gname Then
                    Return GroupList.Item(i)
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupByGroupName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the first entry with that groupID, or Nothing.
    ''' </summary>
    Public Function GetGroupByGroupId(ByVal gid As Integer) As ClassGroup
        Try
            For i As Integer = 0 To GroupList.Count - 1
                If GroupList.Item(i).groupID = gid Then
                    Return GroupList.Item(i)
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetGroupByGroupId")
        End Try
        Return Nothing
    End Function
End Class
