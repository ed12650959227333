' Keeps an in-memory table of taxi company records keyed by company ID, and reads and writes the
' taxiCompanyInfo table in SQL Server. Init stores the connection string, creates a
' ClassExcuteOnHours from the values 6 through 22, and loads the table once through ReInit. Each
' later TimeArrial event from that object runs ReInit again. ReInit calls GetList, which maps rows
' with GetClassFromReader, then adds or overwrites cache entries; lookups and the list snapshot
' read only the cache. The write methods touch only the database, so the cache shows their effect
' only after the next ReInit.
Imports System.Data.SqlClient
Imports System.Collections
Imports System.Collections.Concurrent
Imports System.Collections.Generic

Namespace Voice
    ''' <summary>
    ''' Most database members come in pairs: a connection-string form that opens and disposes its
    ''' own connection and delegates to a form taking an already open SqlConnection. Both forms
    ''' catch and log exceptions, then return Nothing or -1 instead of throwing. The private
    ''' GetClassByFlag overloads satisfy the interface by forwarding to the company-ID and centersn
    ''' lookups.
    ''' </summary>
    <Serializable()> Public Class ClassTaxiCompanyInfoManager
        Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo)
        ''' <summary>
        ''' Declared WithEvents so that assigning it in Init wires syncTimer_TimeArrial to its
        ''' TimeArrial event; it stays Nothing until Init runs.
        ''' </summary>
        Dim WithEvents syncTimer As ClassExcuteOnHours
        ''' <summary>
        ''' Set by Init and read by every ReInit, including the timer-driven ones, so Init has to
        ''' run before any reload can reach the database.
        ''' </summary>
        Private _dbStr As String = ""

        ''' <summary>
        ''' The cache, keyed by companyID with ClassTaxiCompanyInfo values. The synchronized wrapper
        ''' serialises writers on SyncRoot, which GetCompanyInfoList also locks while it enumerates.
        ''' </summary>
        Dim companyInfoHash As Hashtable = Hashtable.Synchronized(New Hashtable())


        ''' <summary>
        ''' Buffer reused by every GetCompanyInfoList call; it is not a second copy of the cache
        ''' between calls.
        ''' </summary>
        Dim companyInfoList As New List(Of ClassTaxiCompanyInfo)

        ''' <summary>
        ''' Reads only the cache, never the database. A company ID not yet loaded gives Nothing,
        ''' because the Hashtable indexer returns Nothing for a missing key. A Nothing companyID
        ''' throws ArgumentNullException from the Hashtable.
        ''' </summary>
        Public Function GetCompanyInfoByCompanyID(companyID As String) As ClassTaxiCompanyInfo
            Return companyInfoHash(companyID)
        End Function

        ''' <summary>
        ''' Refills the shared companyInfoList from the cache under SyncRoot, so ReInit cannot
        ''' change the table halfway through the copy. Every caller gets the same List instance,
        ''' which the next call clears and refills. A caller that keeps or enumerates the result can
        ''' see its contents change. Order follows the Hashtable's internal bucket order, not the
        ''' database order.
        ''' </summary>
        Public Function GetCompanyInfoList() As List(Of ClassTaxiCompanyInfo)
            SyncLock companyInfoHash.SyncRoot
                companyInfoList.Clear()
                Dim enumerator As IEnumerator = companyInfoHash.Values.GetEnumerator
                Do While enumerator.MoveNext
                    companyInfoList.Add(enumerator.Current)
                Loop
            End SyncLock
            Return companyInfoList

        End Function

        Public Sub Init(dbStr As String)
            Try
                '        注册定时器，定时同步公司信息
                _dbStr = dbStr
                ' Builds the list 6, 7, …, 22. The loop adds i while i is 22 or less and exits
                ' when i reaches 23, giving 17 entries.
                Dim i As Integer = 6
                Dim li As New List(Of Integer)
                Do While True
                    If i > 22 Then
                        Exit Do
                    Else
                        li.Add(i)
                        i += 1
                        Continue Do
                    End If
                Loop
                ' The second constructor argument is passed as Nothing; the event this object
                ' raises drives the periodic ReInit.
                syncTimer = New ClassExcuteOnHours(li, Nothing)

                ' Loads the cache right away, so lookups work before the first TimeArrial event.
                ReInit()
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_ init")
            End Try
        End Sub
        ''' <summary>
        ''' Works as an upsert: every row returned adds or replaces its cache entry. A company that
        ''' no longer comes back from the database stays cached with its last values, because
        ''' nothing is removed. If GetList fails and returns Nothing, the cache is left exactly as
        ''' it was. An exception part-way through, such as a row whose companyID is Nothing, stops
        ''' the loop and leaves earlier rows applied.
        ''' </summary>
        Public Sub ReInit()
            Try
                Dim tciList As List(Of ClassTaxiCompanyInfo) = GetList(_dbStr)
                If tciList IsNot Nothing Then
                    My.Application.Log.WriteEntry("tciList count:" & tciList.Count)
                    For Each tci As ClassTaxiCompanyInfo In tciList
                        ' Reading a missing key yields Nothing, which decides between Add and
                        ' overwrite. Hashtable.Add would throw on a key that is already present.
                        Dim tmpTCI As ClassTaxiCompanyInfo = companyInfoHash(tci.companyID)
                        If tmpTCI Is Nothing Then
                            companyInfoHash.Add(tci.companyID, tci)
                        Else
                            companyInfoHash(tci.companyID) = tci
                        End If
                    Next


                Else
                    My.Application.Log.WriteEntry("tciList is nothing")
                End If

            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_ init")
            End Try
        End Sub
        ''' <summary>
        ''' Returns Nothing when the connection cannot be opened or the query fails, and an empty
        ''' list when the table has no rows. ReInit relies on that difference to leave the cache
        ''' untouched on failure.
        ''' </summary>
        Public Function GetList(dbStr As String) As List(Of ClassTaxiCompanyInfo)
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetList(sqlConn)
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetList")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' The reader comes from SqlGetReader with a tag for logging. Rows for which
        ''' GetClassFromReader returns Nothing are skipped silently. For example, 10 rows with one
        ''' unmappable row give a list of 9.
        ''' </summary>
        Public Function GetList(sqlConn As SqlConnection) As List(Of ClassTaxiCompanyInfo)
            Try
                Dim Sql As String = "select * from taxiCompanyInfo"
                Dim list As New List(Of ClassTaxiCompanyInfo)
                Using reader As SqlDataReader = SqlGetReader(sqlConn, Sql, "ClassTaxiCompanyInfoManager_GetList")
                    Do While reader.Read
                        Dim t As ClassTaxiCompanyInfo = GetClassFromReader(reader)
                        If t IsNot Nothing Then
                            list.Add(t)
                        End If
                    Loop
                End Using
                Return list
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetList")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the ExecuteNonQuery row count, so 0 when no row matches, and -1 when opening the
        ''' connection fails.
        ''' </summary>
        Public Function Delete(dbStr As String, t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Delete
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return Delete(sqlConn, t)
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_delete")
            End Try
            Return -1
        End Function
        ''' <summary>
        ''' A Nothing companyID is sent as an empty string, so only rows with an empty ID could
        ''' match. A Nothing t raises NullReferenceException, which is logged and yields -1. The
        ''' cache entry is not removed; ReInit does not remove it either.
        ''' </summary>
        Public Function Delete(sqlConn As SqlConnection, t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Delete
            Try
                Dim Sql As String = "DELETE FROM taxiCompanyInfo WHERE  (companyID = @companyID)"
                Using cmd As New SqlCommand(Sql, sqlConn)
                    cmd.Parameters.AddWithValue("@companyID", If(t.companyID, ""))
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_delete")
            End Try
            Return -1
        End Function

        Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).DeleteByFlag

        End Function


        Public Function DeleteByFlag(sqlConn As SqlConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).DeleteByFlag

        End Function
        ''' <summary>
        ''' The integer argument is treated as a centersn and resolved through the UserInfo join in
        ''' GetClassByCentersn, not as a company ID.
        ''' </summary>
        Public Function GetClassByFlag(dbStr As String, centersn As Integer) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassByFlag
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetClassByCentersn(sqlConn, centersn)
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "taxiCompanyInfo_ GetClassByCentersn")
            End Try
            Return Nothing
        End Function

        Public Function GetClassByCompanyID(dbStr As String, companyID As String) As ClassTaxiCompanyInfo
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetClassByCompanyID(sqlConn, companyID)
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetClassByCompanyID")
            End Try
            Return Nothing
        End Function
        Private Function GetClassByFlag(dbStr As String, companyID As String) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassByFlag
            Return GetClassByCompanyID(dbStr, companyID)
        End Function

        ''' <summary>
        ''' A Nothing companyID is sent as an empty string. The Return inside the loop means only
        ''' the first matching row is mapped. No row, or a mapping failure in GetClassFromReader,
        ''' gives Nothing.
        ''' </summary>
        Public Function GetClassByCompanyID(sqlConn As SqlConnection, companyID As String) As ClassTaxiCompanyInfo
            Try
                Dim Sql As String = "select * FROM taxiCompanyInfo WHERE  (companyID = @companyID)"
                Using cmd As New SqlCommand(Sql, sqlConn)
                    cmd.Parameters.AddWithValue("@companyID", If(companyID, ""))
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        Do While reader.Read
                            Return GetClassFromReader(reader)
                        Loop
                    End Using
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetClassByCompanyID")
            End Try
            Return Nothing
        End Function
        Private Function GetClassByFlag(sqlConn As SqlConnection, companyID As String) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassByFlag
            Return GetClassByCompanyID(sqlConn, companyID)
        End Function
        Public Function GetClassByAddr(dbStr As String, addr As String) As ClassTaxiCompanyInfo
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetClassByAddr(sqlConn, addr)
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_ GetClassByAddr")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Matches addr exactly as stored, with Nothing sent as an empty string. When several
        ''' companies share an address, the first row the server returns is used.
        ''' </summary>
        Public Function GetClassByAddr(sqlConn As SqlConnection, addr As String) As ClassTaxiCompanyInfo
            Try
                Dim Sql As String = "select * FROM taxiCompanyInfo WHERE  (addr = @addr)"
                Using cmd As New SqlCommand(Sql, sqlConn)
                    cmd.Parameters.AddWithValue("@addr", If(addr, ""))
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        Do While reader.Read
                            Return GetClassFromReader(reader)
                        Loop
                    End Using
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_ GetClassByAddr")
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' Finds the company whose companyID equals UserInfo.ContactUser for the given Centersn.
        ''' Because centersn is an Integer, concatenation produces only digits; centersn 12 ends the
        ''' query with "where UserInfo.Centersn=12". Only the first joined row is mapped.
        ''' </summary>
        Public Function GetClassByCentersn(sqlConn As SqlConnection, centersn As Integer) As ClassTaxiCompanyInfo
            Try
                Dim Sql As String = "SELECT     taxiCompanyInfo.*  FROM         taxiCompanyInfo INNER JOIN  UserInfo ON taxiCompanyInfo.companyID = UserInfo.ContactUser  where UserInfo.Centersn=" & centersn
                Using reader As SqlDataReader = SqlGetReader(sqlConn, Sql, "taxiCompanyInfo_ GetClassByCentersn")
                    Do While reader.Read
                        Return GetClassFromReader(reader)
                    Loop
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "taxiCompanyInfo_ GetClassByCentersn")
            End Try
            Return Nothing
        End Function
        Private Function GetClassByFlag(sqlConn As SqlConnection, centersn As Integer) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassByFlag
            Return GetClassByCentersn(sqlConn, centersn)
        End Function

        ''' <summary>
        ''' Maps columns by name. Any DBNull column or a value of an incompatible type throws inside
        ''' the With block. The exception is logged and Nothing is returned, so one bad column drops
        ''' the whole row from GetList. taxiCallMode and payMode are read as Byte.
        ''' </summary>
        Public Function GetClassFromReader(r As SqlDataReader) As ClassTaxiCompanyInfo Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetClassFromReader
            Try
                Dim t As New ClassTaxiCompanyInfo
                With t
                    .addr = CType(r("addr"), String)
                    .beginDate = CType(r("beginDate"), DateTime)
                    .companyID = CType(r("companyID"), String)
                    .companyName = CType(r("companyName"), String)
                    .contactMan = CType(r("contactMan"), String)
                    .contactManPhone = CType(r("contactManPhone"), String)
                    .createDate = CType(r("createDate"), DateTime)
                    .endDate = CType(r("endDate"), DateTime)
                    .fei = CType(r("fei"), Double)
                    .isEnable = CType(r("isEnable"), Boolean)
                    .servicePhone = CType(r("servicePhone"), String)
                    .servicePhone2 = CType(r("servicePhone2"), String)
                    .shortName = CType(r("shortName"), String)
                    .updateDate = CType(r("updateDate"), DateTime)
                    .isSendSms = CType(r("isSendSms"), Boolean)
                    .taxiCallMode = CType(r("taxiCallMode"), Byte)
                    .payMode = CType(r("payMode"), Byte)
                    .aliPayLink = CType(r("aliPayLink"), String)
                    .microMsgLink = CType(r("microMsgLink"), String)
                    .isEnableLoadOffAccept = CType(r("isEnableLoadOffAccept"), Boolean)
                    .isLoadOnReverse = CType(r("isLoadOnReverse"), Boolean)
                End With
                Return t
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_GetClassFromReader")
            End Try
            Return Nothing
        End Function


        Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassTaxiCompanyInfo) Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetListByFlag
            Return Nothing

        End Function
        Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassTaxiCompanyInfo) Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetListByFlag
            Return Nothing

        End Function
        Public Function GetListByFlag(sqlConn As SqlConnection, flag As Integer) As List(Of ClassTaxiCompanyInfo) Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetListByFlag
            Return Nothing

        End Function
        Public Function GetListByFlag(sqlConn As SqlConnection, flag As String) As List(Of ClassTaxiCompanyInfo) Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).GetListByFlag

            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the inserted row count, normally 1, or -1 when the connection or command fails,
        ''' for example on a duplicate key if the table enforces one.
        ''' </summary>
        Public Function Insert(dbStr As String, t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Insert
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return Insert(sqlConn, t)
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_Insert")
            End Try
            Return -1
        End Function
        ''' <summary>
        ''' String fields go through VB Trim, which turns Nothing into an empty string. The two link
        ''' fields are only null-coalesced, so they are stored untrimmed. createDate is not in the
        ''' column list, so t.createDate is never written here.
        ''' </summary>
        Public Function Insert(sqlConn As SqlConnection, t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Insert
            Try
                With t
                    ' Column and parameter lists must stay in the same order and count; a
                    ' parameter added below without its column here fails the command, and the
                    ' failure surfaces as -1.
                    Dim Sql As String = "INSERT INTO taxiCompanyInfo (companyName, shortName, companyID, servicePhone, servicePhone2, addr, contactMan, contactManPhone, fei, isEnable, beginDate, endDate, updateDate, isSendSms, taxiCallMode,	payMode,	microMsgLink,	aliPayLink, isEnableLoadOffAccept, isLoadOnReverse) " & _
               " VALUES (@companyName, @shortName, @companyID, @servicePhone, @servicePhone2, @addr, @contactMan, @contactManPhone, @fei, @isEnable, @beginDate, @endDate, @updateDate, @isSendSms, @taxiCallMode, @payMode, @microMsgLink, @aliPayLink, @isEnableLoadOffAccept, @isLoadOnReverse)"
                    Using cmd As New SqlCommand(Sql, sqlConn)
                        cmd.Parameters.AddWithValue("@companyName", Trim(.companyName))
                        cmd.Parameters.AddWithValue("@shortName", Trim(.shortName))
                        cmd.Parameters.AddWithValue("@companyID", Trim(.companyID))
                        cmd.Parameters.AddWithValue("@servicePhone", Trim(.servicePhone))
                        cmd.Parameters.AddWithValue("@servicePhone2", Trim(.servicePhone2))
                        cmd.Parameters.AddWithValue("@addr", Trim(.addr))
                        cmd.Parameters.AddWithValue("@contactMan", Trim(.contactMan))
                        cmd.Parameters.AddWithValue("@contactManPhone", Trim(.contactManPhone))
                        cmd.Parameters.AddWithValue("@fei", .fei)
                        cmd.Parameters.AddWithValue("@isEnable", .isEnable)
                        cmd.Parameters.AddWithValue("@beginDate", .beginDate)
                        cmd.Parameters.AddWithValue("@endDate", .endDate)
                        cmd.Parameters.AddWithValue("@updateDate", .updateDate)
                        cmd.Parameters.AddWithValue("@isSendSms", .isSendSms)
                        cmd.Parameters.AddWithValue("@taxiCallMode", CType(.taxiCallMode, Byte))
                        cmd.Parameters.AddWithValue("@payMode", CType(.payMode, Byte))
                        cmd.Parameters.AddWithValue("@microMsgLink", If(.microMsgLink, ""))
                        cmd.Parameters.AddWithValue("@aliPayLink", If(.aliPayLink, ""))
                        cmd.Parameters.AddWithValue("@isEnableLoadOffAccept", .isEnableLoadOffAccept)
                        cmd.Parameters.AddWithValue("@isLoadOnReverse", .isLoadOnReverse)
                        Return cmd.ExecuteNonQuery()
                    End Using
                End With
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_Insert")
            End Try
            Return -1
        End Function

        Public Function Update(dbStr As String, t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Update
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return Update(sqlConn, t)
                End Using
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_Update")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Rows are matched by the trimmed companyID, so no match returns 0. beginDate and
        ''' createDate are not in the SET list and keep their stored values. Unlike Insert, the link
        ''' fields are trimmed here. The cache keeps the old values until the next ReInit.
        ''' </summary>
        Public Function Update(sqlConn As SqlConnection, t As ClassTaxiCompanyInfo) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCompanyInfo).Update
            Try
                With t
                    Dim Sql As String = "UPDATE    taxiCompanyInfo  SET companyName =@companyName" & _
                    ", shortName =@shortName" & _
                    ", servicePhone =@servicePhone" & _
                    ", servicePhone2 =@servicePhone2" & _
                    ", addr =@addr" & _
                    ", contactMan =@contactMan" & _
                    ", contactManPhone =@contactManPhone" & _
                    ", fei =@fei" & _
                    ", isEnable =@isEnable," & _
                    "  endDate =@endDate" & _
                    ", updateDate =@updateDate" & _
                    ", isSendSms=@isSendSms" & _
                    " ,taxiCallMode=@taxiCallMode,	" &
                    "payMode=@payMode,	" &
                    "microMsgLink=@microMsgLink,	" &
                    "aliPayLink=@aliPayLink, " &
                    "isEnableLoadOffAccept=@isEnableLoadOffAccept, " &
                    "isLoadOnReverse=@isLoadOnReverse" &
                    " where companyID=@companyID"
                    Using cmd As New SqlCommand(Sql, sqlConn)
                        cmd.Parameters.AddWithValue("@companyName", Trim(.companyName))
                        cmd.Parameters.AddWithValue("@shortName", Trim(.shortName))
                        cmd.Parameters.AddWithValue("@servicePhone", Trim(.servicePhone))
                        cmd.Parameters.AddWithValue("@servicePhone2", Trim(.servicePhone2))
                        cmd.Parameters.AddWithValue("@addr", Trim(.addr))
                        cmd.Parameters.AddWithValue("@contactMan", Trim(.contactMan))
                        cmd.Parameters.AddWithValue("@contactManPhone", Trim(.contactManPhone))
                        cmd.Parameters.AddWithValue("@fei", .fei)
                        cmd.Parameters.AddWithValue("@isEnable", .isEnable)
                        cmd.Parameters.AddWithValue("@endDate", .endDate)
                        cmd.Parameters.AddWithValue("@updateDate", .updateDate)
                        cmd.Parameters.AddWithValue("@isSendSms", .isSendSms)
                        cmd.Parameters.AddWithValue("@taxiCallMode", CType(t.taxiCallMode, Byte))
                        cmd.Parameters.AddWithValue("@payMode", CType(t.payMode, Byte))
                        cmd.Parameters.AddWithValue("@microMsgLink", Trim(t.microMsgLink))
                        cmd.Parameters.AddWithValue("@aliPayLink", Trim(t.aliPayLink))
                        cmd.Parameters.AddWithValue("@isEnableLoadOffAccept", .isEnableLoadOffAccept)
                        cmd.Parameters.AddWithValue("@isLoadOnReverse", .isLoadOnReverse)
                        cmd.Parameters.AddWithValue("@companyID", Trim(.companyID))
                        Return cmd.ExecuteNonQuery()
                    End Using
                End With
            Catch exp As Exception
                My.Application.Log.WriteException(exp, TraceEventType.Critical, "ClassTaxiCompanyInfoManager_Update")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Each TimeArrial event from syncTimer reloads the cache from the connection string saved
        ''' in Init.
        ''' </summary>
        Private Sub syncTimer_TimeArrial(o As Object, tag As Object) Handles syncTimer.TimeArrial
            ReInit()

        End Sub


    End Class


End Namespace
