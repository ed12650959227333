' Stores taxi-call user records in the taxiCallUserinfo SQL Server table and keeps an in-memory,
' phone-keyed cache of the approved users whose type is 司机. Nearly every data operation comes as a
' pair of overloads. The one taking a connection string opens a connection, disposes it, and
' delegates to the one taking an already-open SqlConnection. That second overload builds a SQL
' text command, quotes string values through SqlText, and maps each row through
' GetClassFromReader. Failures are logged and returned as -1 for writes or Nothing for reads
' instead of being thrown. InitDB must run first, because it stores the connection string that the
' timer handler reuses to rebuild the cache that GetDriverInfoByPhone reads.
Imports System.Data.SqlClient

Namespace Voice
Public Class ClassTaxiCallUserinfoManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo)

    ''' <summary>
    ''' Overwritten by every InitDB call, so each scheduled refresh reuses the most recent
    ''' connection string passed to InitDB.
    ''' </summary>
    Private _dbStr As String = ""
    ''' <summary>
    ''' Raises TimeArrial, which the handler below answers by rerunning InitDB to refresh the driver
    ''' cache from the database.
    ''' </summary>
    Private WithEvents syncTimer As New ClassExcuteOnTime(23, Nothing)
    ''' <summary>
    ''' The Synchronized wrapper serialises single reads and writes between the timer-driven refresh
    ''' and callers of GetDriverInfoByPhone. Enumerating it is not covered by that lock, which is
    ''' why InitDB copies the keys before removing entries.
    ''' </summary>
    Private driverPhoneHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    ''' <summary>
    ''' Reads only the cache built by InitDB and never queries the database. The Hashtable indexer
    ''' returns Nothing for an unknown phone and raises ArgumentNullException for a Nothing key.
    ''' Keys are phones trimmed by GetClassFromReader, so a number with surrounding spaces is not
    ''' found.
    ''' </summary>
    Public Function GetDriverInfoByPhone(phone As String) As ClassTaxiCallUserinfo
        Return Me.driverPhoneHash.Item(phone)
    End Function

    ''' <summary>
    ''' Runs on each timer tick and rebuilds the cache by calling InitDB again with the connection
    ''' string stored by the last explicit call.
    ''' </summary>
    Private Sub syncTimer_TimeArrial(o As Object, tag As Object) Handles syncTimer.TimeArrial
        Me.InitDB(Me._dbStr)
    End Sub

    ''' <summary>
    ''' Loads every user of type 司机, keeps only those with status 审核通过, and merges them into
    ''' driverPhoneHash. Readers keep seeing the old entries during the refresh. Exceptions are
    ''' logged rather than thrown.
    ''' </summary>
    Public Sub InitDB(dbStr As String)
        Me._dbStr = dbStr
        Try
            ' GetListByUserType swallows its own errors and returns Nothing. That case takes the
            ' Else branch, which leaves the cache exactly as it was, so a failed database read
            ' keeps serving the previous driver set.
            Dim tcuList As List(Of ClassTaxiCallUserinfo) = Me.GetListByUserType(dbStr, EnumTaxiUserType.司机)
            If tcuList Is Nothing = False Then
                My.Application.Log.WriteEntry(String.Format("全部的tcuList.Count:{0}", tcuList.Count))

                ' Filtering happens in memory after loading all users of this type. The count
                ' logged just above covers every status, while the count logged after the merge
                ' covers only approved users.
                tcuList = (From tcu As ClassTaxiCallUserinfo In tcuList Where tcu.reviewStatus = EnumReviewStatus.审核通过).ToList

                ' Entries are added or replaced here, and those no longer approved are removed
                ' after the loop. An exception partway through leaves earlier drivers refreshed
                ' and later ones as they were.
                For Each tcu As ClassTaxiCallUserinfo In tcuList
                    ' If two approved rows share a phone, the later one in the list replaces the
                    ' earlier, so only one record per phone survives in the cache.
                    Dim otcu As ClassTaxiCallUserinfo = Me.driverPhoneHash.Item(tcu.phone)
                    If otcu Is Nothing Then
                        Me.driverPhoneHash.Add(tcu.phone, tcu)
                    Else
                        Me.driverPhoneHash.Item(tcu.phone) = tcu
                    End If
                Next
                ' Eviction runs only after the merge, so a driver who is still approved is never
                ' briefly missing. For example, a cache holding A, B and C, refreshed with
                ' approved B, C and D, ends with D added, B and C replaced, and A removed.
                Dim approvedPhones As New HashSet(Of String)(From tcu As ClassTaxiCallUserinfo In tcuList Select tcu.phone)
                ' The keys are copied into a new ArrayList first, because removing entries while
                ' enumerating the live Keys collection would invalidate the enumerator.
                For Each key As Object In New ArrayList(Me.driverPhoneHash.Keys)
                    If Not approvedPhones.Contains(CStr(key)) Then
                        Me.driverPhoneHash.Remove(key)
                    End If
                Next
                My.Application.Log.WriteEntry(String.Format("审核通过的tcuList.Count:{0}", tcuList.Count))
            Else
                My.Application.Log.WriteEntry(String.Format("tcuList is nothing"))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ InitDB")
        End Try
    End Sub

    ''' <summary>
    ''' drop dbo.taxiCallUserinfo
    ''' go
    ''' /*==============================================================*/
    ''' /* Table: taxiCallUserinfo                                      */
    ''' /*==============================================================*/
    ''' create table dbo.taxiCallUserinfo (
    '''    userID               int                  identity(1000, 1),
    '''    userType             tinyint              default 1 not null,
    '''    userName             nvarchar(60)         collate Chinese_PRC_CI_AS default '' null,
    '''    phone                nvarchar(20)         collate Chinese_PRC_CI_AS default '' null,
    '''    cardID               nvarchar(30)         collate Chinese_PRC_CI_AS default '' null,
    '''    sex                  tinyint              default 0 not null,
    '''    vno                  nvarchar(20)         collate Chinese_PRC_CI_AS default '' null,
    '''    openID               nvarchar(30)         collate Chinese_PRC_CI_AS default '' null,
    '''    famiLng              float(8)             default 0 not null,
    '''    famiLat              float(8)             default 0 not null,
    '''    famiAddr             nvarchar(255)        collate Chinese_PRC_CI_AS default '' null,
    '''    companyID            nvarchar(255)        collate Chinese_PRC_CI_AS default '' null,
    '''    compLng              float(8)             default 0 not null,
    '''    compLat              float(8)             default 0 not null,
    '''    compAddr             nvarchar(255)        collate Chinese_PRC_CI_AS default '' null,
    '''    memo                 nvarchar(255)        collate Chinese_PRC_CI_AS default '' null,
    '''    regLng               float(8)             default 0 not null,
    '''    regLat               float(8)             default 0 not null,
    '''    regAddr              nvarchar(255)        collate Chinese_PRC_CI_AS default '' null,
    '''    regSrc               tinyint              default 0 not null,
    '''    zhiGeZheng           nvarchar(100)         collate Chinese_PRC_CI_AS default '' null,
    '''    jiaShiZhengDir       nvarchar(100)         collate Chinese_PRC_CI_AS default '' null,
    '''    xingShiZhengDir      nvarchar(100)         collate Chinese_PRC_CI_AS default '' null,
    '''    heYingDir            nvarchar(100)         collate Chinese_PRC_CI_AS default '' null,
    '''    yuYueZhengDir        nvarchar(100)         collate Chinese_PRC_CI_AS default '' null,
    '''    reviewDate           nvarchar(50)         collate Chinese_PRC_CI_AS default '' null,
    '''    submitDate           nvarchar(50)         collate Chinese_PRC_CI_AS default '' null,
    '''    reviewMan            nvarchar(50)         collate Chinese_PRC_CI_AS default '' null,
    '''    reviewStatus         tinyint              default 0 not null,
    '''    reviewSuggestions    nvarchar(255)        collate Chinese_PRC_CI_AS default '' null,
    '''    createDate           nvarchar(50)         collate Chinese_PRC_CI_AS default '' null,
    '''    constraint PK_TAXICALLUSERINFO primary key (userID),
    '''    constraint AK_K_UN_TAXICALL unique (phone)
    ''')
    '''go
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Delete
        ' Only the userID of t is used to pick the row. Returns -1 if opening the connection or
        ' the delete fails, otherwise whatever SqlExecuteNonQuery reports.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Expects sqlConn to be open already and leaves it open for the caller, so several calls can
    ''' share one connection.
    ''' </summary>
    Public Function Delete(sqlConn As SqlClient.SqlConnection, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Delete
        Try
            With t
                Dim cmdStr As String = "delete from taxiCallUserinfo where userID=" & t.userID
                Return SqlExecuteNonQuery(sqlConn, cmdStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' 根据用户ID删除用户信息
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, userID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).DeleteByFlag
        ' Same delete as Delete, but it takes the id directly, so callers need no populated
        ' record.
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.DeleteByUserID(sqlConn, userID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ DeleteByUserID")
        End Try
        Return -1
    End Function

    Public Function DeleteByUserID(sqlConn As SqlClient.SqlConnection, userID As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).DeleteByFlag
        Try
            Dim cmdStr As String = "delete from taxiCallUserinfo where userID=" & userID
            Return SqlExecuteNonQuery(sqlConn, cmdStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ DeleteByUserID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing both when no row has this userID and when the connection or query fails, so
    ''' callers cannot tell the two apart.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, userID As Integer) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByUserID(sqlConn, userID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByUserID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The Return inside the loop ends it at the first row, so the body runs at most once. The
    ''' Using block still disposes the reader on that early return.
    ''' </summary>
    Public Function GetClassByUserID(sqlConn As SqlClient.SqlConnection, UserID As Integer) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassByFlag
        Try
            Dim cmdStr As String = "select * from taxiCallUserinfo where UserID=" & UserID
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetClassByUserID")
                Do While reader.Read
                    Return Me.GetClassFromReader(reader)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByUserID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Phone counterpart of GetClassByFlag; it opens its own connection for a single lookup.
    ''' </summary>
    Public Function GetClassByPhone(dbStr As String, phone As String) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByPhone(sqlConn, phone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByPhone")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByPhone(sqlConn As SqlClient.SqlConnection, phone As String) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassByFlag
        Try
            ' The phone is trimmed before quoting, matching the trimmed form that Insert and
            ' Update write, so " 123 " and "123" find the same row.
            Dim cmdStr As String = "select * from taxiCallUserinfo where phone='" & SqlText(Trim(phone)) & "'"
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetClassByUserID")
                Do While reader.Read
                    Return Me.GetClassFromReader(reader)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByPhone")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up a user by openID using its own connection. This lookup is not part of the interface
    ''' and is not cached, unlike the phone lookup.
    ''' </summary>
    Public Function GetClassByOpenID(dbStr As String, openID As String) As ClassTaxiCallUserinfo
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByOpenID(sqlConn, openID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByOpenID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByOpenID(sqlConn As SqlClient.SqlConnection, openID As String) As ClassTaxiCallUserinfo
        Try
            ' Returns the first matching row only. The openID is trimmed like the phone, so spaces
            ' around the argument do not prevent a match.
            Dim cmdStr As String = "select * from taxiCallUserinfo where openID='" & SqlText(Trim(openID)) & "'"
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetClassByUserID")
                Do While reader.Read
                    Return Me.GetClassFromReader(reader)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassByOpenID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads each column by name and assigns it to the matching property. If any value fails to
    ''' convert to its property's type, the exception is logged and Nothing is returned. The list
    ''' methods then skip that row, and single lookups report it as not found.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlClient.SqlDataReader) As ClassTaxiCallUserinfo Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetClassFromReader
        Try
            Dim tcu As New ClassTaxiCallUserinfo
            With tcu
                ' Only some text columns are trimmed on read; vno, companyID, cardID and the
                ' review and directory fields keep the stored text as is.
                .compAddr = Trim(r("compAddr"))
                .compLat = r("compLat")
                .compLng = r("compLng")
                .famiAddr = Trim(r("famiAddr"))
                .famiLat = r("famiLat")
                .famiLng = r("famiLng")
                .memo = Trim(r("memo"))
                .openID = Trim(r("openID"))
                .phone = Trim(r("phone"))
                .regAddr = Trim(r("regAddr"))
                .regLat = r("regLat")
                .regLng = r("regLng")
                ' regSrc is stored as a number and cast to EnumAccessDeviceType, so a stored value
                ' outside the enum still converts and comes back as an unnamed member value.
                .regSrc = CType(r("regSrc"), EnumAccessDeviceType)
                .sex = r("sex")
                .userID = r("userID")
                .userName = Trim(r("userName"))
                .createDate = r("createDate")
                .userType = r("userType")
                .vno = r("vno")
                .companyID = r("companyID")
                .cardID = r("cardID")
                .zhiGeZheng = r("zhiGeZheng")
                .jiaShiZhengDir = r("jiaShiZhengDir")
                .xingShiZhengDir = r("xingShiZhengDir")
                .heYingDir = r("heYingDir")
                .yuYueZhengDir = r("yuYueZhengDir")
                .reviewDate = r("reviewDate")
                .reviewMan = r("reviewMan")
                .reviewStatus = r("reviewStatus")
                .reviewSuggestions = r("reviewSuggestions")
                .submitDate = r("submitDate")
            End With
            Return tcu
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns users whose vehicle terminal matches tid, opening and disposing its own connection.
    ''' </summary>
    Public Function GetListByTid(dbStr As String, tid As String) As List(Of ClassTaxiCallUserinfo)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByTid(sqlConn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByTid")
        End Try
        Return Nothing
    End Function

    Public Function GetListByTid(sqlConn As SqlClient.SqlConnection, tid As String) As List(Of ClassTaxiCallUserinfo)
        Try
            ' CHARINDEX(TerminalID, tid) > 0 keeps vehicles whose TerminalID appears anywhere
            ' inside tid. For example, tid "T100,T200" matches terminals T100 and T200, and also
            ' T10. Only users whose vno equals a Vehicle.VehicleNO are returned.
            Dim cmdStr As String = "SELECT    taxiCallUserinfo.*" & _
             "  FROM         taxiCallUserinfo INNER JOIN " & _
             " Vehicle ON taxiCallUserinfo.vno = Vehicle.VehicleNO" & _
             " where charindex(vehicle.TerminalID,'" & SqlText(tid) & "')>0"
            Dim lstTCU As New List(Of ClassTaxiCallUserinfo)
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetListByTid")
                Do While reader.Read
                    Dim tcu As ClassTaxiCallUserinfo = Me.GetClassFromReader(reader)
                    If tcu Is Nothing = False Then
                        lstTCU.Add(tcu)
                    End If
                Loop
            End Using
            ' An empty list means no match. Nothing is returned only after an exception, including
            ' a failure inside the reader loop.
            Return lstTCU
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Interface entry for the list-by-flag lookup, where the flag is a vehicle number. It
    ''' delegates to GetListByVno on a fresh connection.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, vno As String) As List(Of ClassTaxiCallUserinfo) Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByVno(sqlConn, vno)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByVno")
        End Try
        Return Nothing
    End Function

    Public Function GetListByVno(sqlConn As SqlClient.SqlConnection, vno As String) As List(Of ClassTaxiCallUserinfo) Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetListByFlag
        Try
            ' Exact match on vno, and unlike the phone and openID lookups the argument is not
            ' trimmed, so trailing spaces change the result.
            Dim cmdStr As String = "select * from taxicalluserinfo where vno='" & SqlText(vno) & "'"
            Dim lstTCU As New List(Of ClassTaxiCallUserinfo)
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetListByVno")
                Do While reader.Read
                    Dim tcu As ClassTaxiCallUserinfo = Me.GetClassFromReader(reader)
                    If tcu Is Nothing = False Then
                        lstTCU.Add(tcu)
                    End If
                Loop
            End Using
            Return lstTCU
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByVno")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string overload of the filtered list query; it returns Nothing on any failure.
    ''' </summary>
    Public Function GetList(dbStr As String, userType As EnumTaxiUserType, reviewStatus As EnumReviewStatus, companyID As String, driverName As String) As List(Of ClassTaxiCallUserinfo)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetList(sqlConn, userType, reviewStatus, companyID, driverName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetList")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' companyID is always a filter after trimming. The userType, name and reviewStatus filters are
    ''' appended only when they are not the 所有, empty and 所有状态 values respectively, so passing those
    ''' returns the whole company.
    ''' </summary>
    Public Function GetList(sqlConn As SqlClient.SqlConnection, userType As EnumTaxiUserType, reviewStatus As EnumReviewStatus, companyID As String, driverName As String) As List(Of ClassTaxiCallUserinfo)
        Try
            Dim cmdStr As String = "SELECT    *" & _
             "  FROM         taxiCallUserinfo  where  companyID='" & SqlText(Trim(companyID)) & "'"
            If userType <> EnumTaxiUserType.所有 Then
                ' Concatenating an enum with & writes its numeric value, so the SQL compares
                ' against the stored tinyint.
                cmdStr &= " and userType=" & userType
            End If
            driverName = Trim(driverName)
            If driverName.Length > 0 Then
                ' The name is wrapped in % for a substring match. For example, "Li" becomes
                ' userName like '%Li%'. SqlText only doubles quotes, so % or _ typed in the name
                ' still act as LIKE wildcards.
                cmdStr &= " and userName like '%" & SqlText(driverName) & "%' "
            End If
            If reviewStatus <> EnumReviewStatus.所有状态 Then
                cmdStr &= " and  reviewStatus=" & reviewStatus
            End If

            Dim lstTCU As New List(Of ClassTaxiCallUserinfo)
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetList")
                Do While reader.Read
                    Dim tcu As ClassTaxiCallUserinfo = Me.GetClassFromReader(reader)
                    If tcu Is Nothing = False Then
                        lstTCU.Add(tcu)
                    End If
                Loop
            End Using
            Return lstTCU
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Used by InitDB to load every user of one type; it opens and disposes its own connection.
    ''' </summary>
    Public Function GetListByUserType(dbStr As String, userType As Integer) As List(Of ClassTaxiCallUserinfo) Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByUserType(sqlConn, userType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByUserType")
        End Try
        Return Nothing
    End Function

    Public Function GetListByUserType(sqlConn As SqlClient.SqlConnection, userType As Integer) As List(Of ClassTaxiCallUserinfo) Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).GetListByFlag
        Try
            ' The integer is passed through the enum variable but still concatenates as its
            ' numeric value, for example "where usertype=" followed by the number behind 司机.
            Dim userTypeTmp As EnumTaxiUserType = userType
            Dim cmdStr As String = "select * from taxicalluserinfo where usertype=" & userTypeTmp
            Dim lstTCU As New List(Of ClassTaxiCallUserinfo)
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, cmdStr, "GetListByUserType")
                Do While reader.Read
                    Dim tcu As ClassTaxiCallUserinfo = Me.GetClassFromReader(reader)
                    If tcu Is Nothing = False Then
                        lstTCU.Add(tcu)
                    End If
                Loop
            End Using
            Return lstTCU
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ GetListByUserType")
        End Try
        Return Nothing
    End Function

    Public Function Insert(dbStr As String, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' userID and createDate are not in the column list, so the database supplies them. The
    ''' generated id is not read back into t.
    ''' </summary>
    Public Function Insert(sqlConn As SqlClient.SqlConnection, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Insert
        Try
            With t
                ' Doubles go through InvariantCulture so the decimal separator is always a dot.
                ' Under a comma culture, 120.5 would otherwise become "120,5" and split into two
                ' SQL values. CByte raises OverflowException for values above 255, which ends in
                ' the Catch block and a -1 return. heYingDir, reviewDate and submitDate are quoted
                ' without trimming.
                Dim cmdStr As String = "INSERT INTO taxiCallUserinfo " & _
                           " (phone, openID, userName, sex, famiAddr, compAddr, famiLng, famiLat, compLng, compLat, memo, regLng, regLat, " & _
                           "regAddr, regSrc, userType, vno,  companyID, cardID, zhiGeZheng, jiaShiZhengDir, xingShiZhengDir, heYingDir, yuYueZhengDir, reviewDate, " & _
                           "submitDate, reviewMan, reviewStatus, reviewSuggestions)  " & _
                           "VALUES     ('" & SqlText(Trim(.phone)) & "','" & SqlText(Trim(.openID)) & "','" & SqlText(Trim(.userName)) & "'," & CByte(.sex) & ",'" & SqlText(Trim(.famiAddr)) & _
                           "','" & SqlText(Trim(.compAddr)) & "'," & .famiLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .famiLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .compLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .compLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & SqlText(Trim(.memo)) & "'," & _
                           .regLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .regLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & SqlText(Trim(.regAddr)) & "'," & CByte(.regSrc) & "," & CByte(.userType) & ",'" & SqlText(Trim(.vno)) & "','" & SqlText(Trim(.companyID)) & "' ,'" & SqlText(Trim(.cardID)) & "' , '" & SqlText(Trim(.zhiGeZheng)) & "' ," & _
                           "'" & SqlText(Trim(.jiaShiZhengDir)) & "' ,'" & SqlText(Trim(.xingShiZhengDir)) & "' ,'" & SqlText(.heYingDir) & "' ,'" & SqlText(Trim(.yuYueZhengDir)) & "' ,'" & SqlText(.reviewDate) & "' ,'" & SqlText(.submitDate) & "' ,'" & SqlText(Trim(.reviewMan)) & "' ," & CByte(.reviewStatus) & " ,'" & SqlText(Trim(.reviewSuggestions)) & "')"
                Return SqlExecuteNonQuery(sqlConn, cmdStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens its own connection and returns -1 on any failure, including a failed Open.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Update
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Overwrites every listed column of the row with this userID, so t must be fully populated,
    ''' for example a record loaded through GetClassByUserID. Empty properties would blank the
    ''' stored values. userID and createDate are never changed.
    ''' </summary>
    Public Function Update(sqlConn As SqlClient.SqlConnection, t As ClassTaxiCallUserinfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallUserinfo).Update
        Try
            With t
                ' As in Insert, doubles use InvariantCulture and the enum and sex fields go
                ' through CByte. Here heYingDir is trimmed, while reviewDate and submitDate are
                ' still written untrimmed.
                Dim cmdStr As String = "UPDATE    taxiCallUserinfo " & _
              " SET phone ='" & SqlText(Trim(t.phone)) & "', openID ='" & SqlText(Trim(t.openID)) & "', userName ='" & SqlText(Trim(t.userName)) & "', sex =" & CByte(t.sex) & ", famiAddr ='" & SqlText(Trim(t.famiAddr)) & "', " & _
              "compAddr ='" & SqlText(Trim(t.compAddr)) & "', famiLng =" & t.famiLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", famiLat =" & t.famiLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", compLng =" & t.compLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", compLat =" & t.compLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", memo ='" & SqlText(Trim(.memo)) & "', " & _
              "regLng =" & t.regLng.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", regLat =" & t.regLat.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", regAddr ='" & SqlText(Trim(.regAddr)) & "', regSrc =" & CByte(t.regSrc) & ",vno='" & SqlText(Trim(.vno)) & "' " & _
              ",userType=" & CByte(.userType) & ",companyID='" & SqlText(Trim(.companyID)) & "', cardID='" & SqlText(Trim(.cardID)) & "', zhiGeZheng='" & SqlText(Trim(.zhiGeZheng)) & "', jiaShiZhengDir='" & SqlText(Trim(.jiaShiZhengDir)) & _
              "', xingShiZhengDir='" & SqlText(Trim(.xingShiZhengDir)) & "', heYingDir='" & SqlText(Trim(.heYingDir)) & "', yuYueZhengDir='" & SqlText(Trim(.yuYueZhengDir)) & "', reviewDate='" & SqlText(.reviewDate) & "', submitDate='" & SqlText(.submitDate) & _
              "', reviewMan='" & SqlText(Trim(.reviewMan)) & "', reviewStatus=" & CByte(.reviewStatus) & ", reviewSuggestions='" & SqlText(Trim(.reviewSuggestions)) & "' where userID=" & t.userID
                Return SqlExecuteNonQuery(sqlConn, cmdStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallUserinfoManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the single-column path update; it returns -1 on any failure.
    ''' </summary>
    Public Function UpdateDirByUserID(dbStr As String, userID As Integer, objDir As String, updateType As EnumTaxiZhengShuUpdateType) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateDirByUserID(sqlConn, userID, objDir, updateType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDirByUserID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Updates only the one path column chosen by updateType and leaves the rest of the row
    ''' untouched, so it suits uploads of a single certificate image.
    ''' </summary>
    Public Function UpdateDirByUserID(sqlConn As SqlClient.SqlConnection, userID As Integer, objDir As String, updateType As EnumTaxiZhengShuUpdateType) As Integer
        Try
            Dim cmdStr As String = ""
            Select Case updateType
                Case EnumTaxiZhengShuUpdateType.行驶证
                    cmdStr = "UPDATE    taxiCallUserinfo " &
                    " SET xingShiZhengDir='" & SqlText(Trim(objDir)) & "' where userID=" & userID
                Case EnumTaxiZhengShuUpdateType.驾驶证
                    cmdStr = "UPDATE    taxiCallUserinfo " &
                   " SET  jiaShiZhengDir='" & SqlText(Trim(objDir)) & "' where userID=" & userID
                Case EnumTaxiZhengShuUpdateType.人车合影照
                    cmdStr = "UPDATE    taxiCallUserinfo " &
                   " SET  heYingDir='" & SqlText(Trim(objDir)) & "' where userID=" & userID
                Case EnumTaxiZhengShuUpdateType.网络预约出租车证
                    cmdStr = "UPDATE    taxiCallUserinfo " &
                   " SET  yuYueZhengDir='" & SqlText(Trim(objDir)) & "' where userID=" & userID
                Case Else
                    ' Any other update type returns -1 without touching the database, the same
                    ' value used for failures.
                    Return -1
            End Select
            Return SqlExecuteNonQuery(sqlConn, cmdStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateDirByUserID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Doubles each single quote so a value stays inside its '...' literal. For example, it's
    ''' becomes it''s, which SQL Server reads back as it's. Every string column value concatenated
    ''' into this class's commands passes through here.
    ''' </summary>
    Private Shared Function SqlText(value As String) As String
        Return Replace(value, "'", "''")
    End Function
End Class
End Namespace
