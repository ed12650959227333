' Wraps SQL Server access to the ZenrirenTransitStore table and caches its rows in two
' synchronized hashtables. InitDb stores the connection string, starts an hourly timer and loads
' the caches. ReinitHash runs again on every timer tick and reads the whole table through
' GetListByProjectName with an empty name. Most connection-string overloads open a connection and
' pass it to a SqlConnection overload that holds the SQL, and each row becomes an object through
' GetClassFromReader. Insert, Update and Delete do not touch the caches, so their changes reach
' the lookups only at the next reload.
Imports System.Data.SqlClient
Imports System.Timers

Namespace ZenriRen
''' <summary>
''' Reads and writes ZenrirenTransitStore rows and keeps two in-memory lookups, one by yard name and
''' one by project name. Overloads taking a connection string open and dispose their own connection.
''' Overloads taking a SqlConnection need it already open and leave it open. Most methods log
''' failures and return -1 or Nothing instead of throwing.
''' </summary>
Public Class ClassZenriRenTransitStoreManager
    Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore)

    ''' <summary>
    ''' Keyed by transitStoreName as stored in the table. The default comparer makes lookups exact
    ''' and case-sensitive, with no trimming of the key. The table is synchronized because the timer
    ''' reloads it on a thread-pool thread while other threads may be reading it.
    ''' </summary>
    Private transitStoreHashByStoreName As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Keyed by projectName, with the same rules as the yard-name table.
    ''' </summary>
    Private transitStoreHashByProjectName As Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Holds the connection string that InitDb saves for the timed reloads. No reload is attempted
    ''' before InitDb runs, because the timer is only started there.
    ''' </summary>
    Private _dbStr As String = ""

    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread. Because AutoReset keeps its
    ''' default, the event repeats at every interval instead of firing once.
    ''' </summary>
    Private WithEvents syncTimer As New System.Timers.Timer

    ''' <summary>
    ''' Must be called before the lookup methods can return anything. The timer starts before the
    ''' first load, so the next reload comes one full hour after this call.
    ''' </summary>
    Public Sub InitDb(ByVal dbStr As String)
        Try
            Me._dbStr = dbStr

            With syncTimer
                ' 60 * 60 * 1000 ms = 3,600,000 ms, one hour between reloads.
                .Interval = 60 * 60 * 1000
                .Start()
            End With
            ' ReinitHash catches and logs its own errors. A failed first load therefore leaves
            ' both tables empty until the next tick.
            ReinitHash()
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_InitDb")
        End Try
    End Sub

    Private Sub ReinitHash()
        Try
            ' The full list is read before the tables are cleared, so lookups keep the old entries
            ' while the query runs. An empty name makes the pattern '%%', which matches every row
            ' with a non-null projectName. If the query fails it returns Nothing and the tables
            ' keep their entries.
            Dim storeList = Me.GetListByProjectName(Me._dbStr, "")
            If storeList Is Nothing Then Return
            transitStoreHashByStoreName.Clear()
            transitStoreHashByProjectName.Clear()
            ' Every store here came through GetClassFromReader, whose CStr calls throw on DBNull.
            ' Its names are therefore never Nothing, and ContainsKey never receives a null key.
            For Each store In storeList
                ' A repeated yard name or project name keeps the first row read.
                If Not transitStoreHashByStoreName.ContainsKey(store.transitStoreName) Then transitStoreHashByStoreName.Add(store.transitStoreName, store)
                If Not transitStoreHashByProjectName.ContainsKey(store.projectName) Then transitStoreHashByProjectName.Add(store.projectName, store)
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ReinitHash")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the timer's thread, so a reload can overlap calls to the lookup methods.
    ''' </summary>
    Private Sub syncTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles syncTimer.Elapsed
        ReinitHash()
    End Sub

    ''' <summary>
    ''' Reads only the cache and makes no database call. An unknown name gives Nothing. A Nothing
    ''' name makes the Hashtable indexer throw ArgumentNullException, which is not caught here.
    ''' </summary>
    Public Function GetTransitStoreByStoreName(ByVal storeName As String) As ClassZenrirenTransitStore
        Return transitStoreHashByStoreName(storeName)
    End Function

    ''' <summary>
    ''' Behaves like GetTransitStoreByStoreName but on the project-name table. When several rows
    ''' share a project name, it returns the first one the reload read.
    ''' </summary>
    Public Function GetTransitStoreByProjectName(ByVal projectName As String) As ClassZenrirenTransitStore
        Return transitStoreHashByProjectName(projectName)
    End Function

    ''' <summary>
    ''' Opens and disposes its own connection. The -1 below is reached only when creating or opening
    ''' the connection fails, because the inner Delete catches its own errors and returns -1 itself.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenrirenTransitStore) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).Delete
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Me.Delete(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassZenrirenTransitStore) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).Delete
        Try
            Dim sqlstr = "delete from ZenrirenTransitStore where transitStoreName=@transitStoreName"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' The name is trimmed before matching, the same way Insert and Update trim it
                ' before storing, and Trim turns Nothing into an empty string. Every row with that
                ' name is removed, and ExecuteNonQuery returns how many, which is 0 when none
                ' match.
                cmd.Parameters.AddWithValue("@transitStoreName", Trim(t.transitStoreName))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection-string form of the interface's DeleteByFlag, which treats the flag as the row's
    ''' sn.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).DeleteByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Me.DeleteBySn(conn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ DeleteBySn")
        End Try
    End Function

    Public Function DeleteBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As Integer
        Try
            ' sn is an Integer, so the concatenated text holds only digits and possibly a minus
            ' sign. For example, sn 42 gives "delete from ZenrirenTransitStore where sn=42".
            Dim sqlstr = "delete from ZenrirenTransitStore where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Private member that maps the interface's connection overload of DeleteByFlag onto
    ''' DeleteBySn. It is reachable only through the interface.
    ''' </summary>
    Private Function DeleteByFlag1(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).DeleteByFlag
        Return Me.DeleteBySn(sqlConn, sn)
    End Function

    ''' <summary>
    ''' The interface's GetClassByFlag overload that takes a connection string and an Integer looks
    ''' the row up by sn.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassZenrirenTransitStore Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetClassByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Me.GetClassBySn(conn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByTransitStoreName(ByVal dbStr As String, ByVal transitStoreName As String) As ClassZenrirenTransitStore
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Me.GetClassByTransitStoreName(conn, transitStoreName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetClassByTransitStoreName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the string-keyed, connection-string overload of GetClassByFlag to a lookup by yard
    ''' name.
    ''' </summary>
    Private Function GetClassByFlag1(ByVal dbStr As String, ByVal transitStoreName As String) As ClassZenrirenTransitStore Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetClassByFlag
        Return Me.GetClassByTransitStoreName(dbStr, transitStoreName)
    End Function

    Public Function GetClassBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassZenrirenTransitStore
        Try
            Dim sqlstr As String = "select * from ZenrirenTransitStore where sn=" & sn
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetClassBySn")
                ' The loop returns on the first row, so at most one row is read. When nothing
                ' matches, the loop never runs and Nothing is returned.
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the connection-and-Integer overload of GetClassByFlag to the sn lookup.
    ''' </summary>
    Private Function GetClassByFlag1(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassZenrirenTransitStore Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetClassByFlag
        Return Me.GetClassBySn(sqlConn, sn)
    End Function

    Public Function GetClassByTransitStoreName(ByVal sqlConn As SqlConnection, ByVal TransitStoreName As String) As ClassZenrirenTransitStore
        Try
            Dim sqlstr As String = "select * from ZenrirenTransitStore where TransitStoreName=@TransitStoreName"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' Trimmed to match how names are stored. If several rows share the name, the first
                ' row the server returns wins, and there is no ORDER BY to fix which one that is.
                cmd.Parameters.AddWithValue("@TransitStoreName", Trim(TransitStoreName))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read
                        Return GetClassFromReader(reader)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetClassByTransitStoreName")
        End Try
        Return Nothing
    End Function

    Private Function GetClassByFlag1(ByVal sqlConn As SqlConnection, ByVal TransitStoreName As String) As ClassZenrirenTransitStore Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetClassByFlag
        Return Me.GetClassByTransitStoreName(sqlConn, TransitStoreName)
    End Function

    ''' <summary>
    ''' Every listed column must be present and non-null. A DBNull value makes CStr, CDec or CInt
    ''' throw, the exception is logged and Nothing comes back. The list methods skip such rows, and
    ''' the single-row methods return Nothing for them.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassZenrirenTransitStore Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetClassFromReader
        Try
            Dim transitStore As New ClassZenrirenTransitStore
            With transitStore
                .lat = CDec(r("lat"))
                .lng = CDec(r("lng"))
                .projectName = CStr(r("projectName"))
                .sn = CInt(r("sn"))
                .transitStoreName = CStr(r("transitStoreName"))
                .transitStoreSP = CStr(r("transitStoreSP"))
                .unloadType = CStr(r("unloadType"))
            End With
            Return transitStore
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ Update")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassZenrirenTransitStore) Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As List(Of ClassZenrirenTransitStore)
        Return Nothing
    End Function

    Private Function GetListByFlag1(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As List(Of ClassZenrirenTransitStore) Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetListByFlag
        Return Me.GetListByFlagNotUse(sqlConn, flag)
    End Function

    ''' <summary>
    ''' Opens and disposes its own connection around the exact-match lookup below.
    ''' </summary>
    Public Function GetClassByProjectName(ByVal dbStr As String, ByVal projName As String) As ClassZenrirenTransitStore
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Me.GetClassByProjectName(conn, projName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetClassByProjectName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches the trimmed project name exactly, unlike GetListByProjectName, which matches any
    ''' part of it.
    ''' </summary>
    Public Function GetClassByProjectName(ByVal sqlConn As SqlConnection, ByVal projName As String) As ClassZenrirenTransitStore
        Try
            Dim sqlstr As String = "select * from zenrirenTransitStore where projectName =@projName"
            ' Writes the SQL text to the application log on every call. The parameter value is not
            ' part of that text.
            My.Application.Log.WriteEntry(sqlstr)
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@projName", Trim(projName))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read
                        Return GetClassFromReader(reader)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetClassByProjectName")
        End Try
        Return Nothing
    End Function


    Public Function GetListByProjectNameExists(ByVal dbStr As String, ByVal projName As String) As List(Of ClassZenrirenTransitStore)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Me.GetListByProjectNameExists(conn, projName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetListByProjectNameExists")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns only stores that also have a matching category, found by substring search on the
    ''' project name.
    ''' </summary>
    Public Function GetListByProjectNameExists(ByVal sqlConn As SqlConnection, ByVal projName As String) As List(Of ClassZenrirenTransitStore)
        Try
            Dim sqlstr As String = "SELECT  distinct   ZenrirenTransitStore.*  " _
                       & "FROM         ZenrirenTransitStore INNER JOIN  ZenriRenTransitCategory ON ZenrirenTransitStore.projectName = ZenriRenTransitCategory.rec_Name " _
                       & " WHERE     (ZenrirenTransitStore.projectName LIKE '%' + @projName + '%')"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@projName", Trim(projName))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    ' An empty list means the query ran and nothing matched. Nothing, returned
                    ' below, means the query failed.
                    Dim list As New List(Of ClassZenrirenTransitStore)
                    While reader.Read
                        Dim t = GetClassFromReader(reader)
                        If t IsNot Nothing Then
                            list.Add(t)
                        End If
                    End While
                    Return list
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetListByProjectNameExists")
        End Try
        Return Nothing
    End Function

    Public Function GetListByProjectName(ByVal dbStr As String, ByVal projName As String) As List(Of ClassZenrirenTransitStore)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Me.GetListByProjectName(conn, projName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetListByProjectName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the string overload of the interface's GetListByFlag to the substring search by project
    ''' name.
    ''' </summary>
    Private Function GetListByFlag2(ByVal dbStr As String, ByVal projName As String) As List(Of ClassZenrirenTransitStore) Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetListByFlag
        Return Me.GetListByProjectName(dbStr, projName)
    End Function

    Public Function GetListByProjectName(ByVal sqlConn As SqlConnection, ByVal projName As String) As List(Of ClassZenrirenTransitStore)
        Try
            ' The same substring match as GetListByProjectNameExists, but without the category
            ' join. ReinitHash calls this with an empty name to load the whole table.
            Dim sqlstr As String = "select * from zenrirenTransitStore where projectName like '%' + @projName + '%'"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@projName", Trim(projName))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    Dim list As New List(Of ClassZenrirenTransitStore)
                    While reader.Read
                        Dim t = GetClassFromReader(reader)
                        If t IsNot Nothing Then
                            list.Add(t)
                        End If
                    End While
                    Return list
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetListByProjectName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the connection-and-string overload of GetListByFlag to the substring search.
    ''' </summary>
    Private Function GetListByFlag3(ByVal sqlConn As SqlConnection, ByVal projName As String) As List(Of ClassZenrirenTransitStore) Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).GetListByFlag
        Return Me.GetListByProjectName(sqlConn, projName)
    End Function

    Public Function GetListByUsername(ByVal dbStr As String, ByVal userName As String) As List(Of ClassZenrirenTransitStore)
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return GetListByUsername(conn, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetListByUsername")
        End Try
        Return Nothing
    End Function

    Public Function GetListByUsername(ByVal sqlConn As SqlConnection, ByVal userName As String) As List(Of ClassZenrirenTransitStore)
        Try
            ' There is no DISTINCT here. A store appears once per matching ZenrirenTransitAccount
            ' row, so an account linked twice to the same projectName gets each of its stores
            ' twice.
            Dim sqlstr As String = "SELECT     ZenrirenTransitStore.*  " _
                       & "FROM         ZenrirenTransitStore INNER JOIN  ZenrirenTransitAccount ON ZenrirenTransitStore.projectName = ZenrirenTransitAccount.projectName " _
                       & " where ZenrirenTransitAccount.account=@userName"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' Compared with = after trimming, so the account must match exactly under the
                ' column's collation.
                cmd.Parameters.AddWithValue("@userName", Trim(userName))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    Dim list As New List(Of ClassZenrirenTransitStore)
                    While reader.Read
                        Dim t = GetClassFromReader(reader)
                        If t IsNot Nothing Then
                            list.Add(t)
                        End If
                    End While
                    Return list
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ GetListByUsername")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens and disposes its own connection around the connection overload below.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenrirenTransitStore) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).Insert
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Insert(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ ")
        End Try
        Return Nothing
    End Function
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassZenrirenTransitStore) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).Insert
        Try
            With t
                ' sn is left out of the column list, so its value comes from the table definition
                ' rather than from t.sn.
                Dim sqlstr = "INSERT INTO ZenrirenTransitStore(projectName, transitStoreName, lng, lat, unloadType, transitStoreSP) " _
                           & "VALUES     (@projectName,@transitStoreName," _
                           & "@lng,@lat,@unloadType,@transitStoreSP)"
                Using cmd As New SqlCommand(sqlstr, sqlConn)
                    ' String fields are trimmed before storing, which is why the lookups and
                    ' deletes trim their input too. Trim turns Nothing into an empty string, so
                    ' these columns are never written as DBNull.
                    cmd.Parameters.AddWithValue("@projectName", Trim(.projectName))
                    cmd.Parameters.AddWithValue("@transitStoreName", Trim(.transitStoreName))
                    cmd.Parameters.AddWithValue("@lng", .lng)
                    cmd.Parameters.AddWithValue("@lat", .lat)
                    cmd.Parameters.AddWithValue("@unloadType", Trim(.unloadType))
                    cmd.Parameters.AddWithValue("@transitStoreSP", Trim(.transitStoreSP))
                    ' Returns the affected-row count, 1 for the inserted row. Any error is logged
                    ' and -1 is returned below.
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens and disposes its own connection around the connection overload below. The inner Update
    ''' returns -1 on its own errors.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassZenrirenTransitStore) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).Update
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Me.Update(conn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassZenrirenTransitStore) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitStore).Update
        Try
            With t
                ' All six data columns are overwritten, so t must carry every current value, not
                ' just the changed ones. The target row is chosen by t.sn, an Integer concatenated
                ' into the text.
                Dim sqlstr = "UPDATE    ZenrirenTransitStore SET  projectName =@projectName" _
                    & ", transitStoreName =@transitStoreName" _
                    & ", lng =@lng" _
                    & ", lat =@lat" _
                    & ", unloadType =@unloadType" _
                    & ", transitStoreSP =@transitStoreSP" _
                    & " where sn=" & t.sn
                Using cmd As New SqlCommand(sqlstr, sqlConn)
                    ' Values are trimmed the same way Insert trims them, so a later name lookup
                    ' still finds the updated row.
                    cmd.Parameters.AddWithValue("@projectName", Trim(.projectName))
                    cmd.Parameters.AddWithValue("@transitStoreName", Trim(.transitStoreName))
                    cmd.Parameters.AddWithValue("@lng", .lng)
                    cmd.Parameters.AddWithValue("@lat", .lat)
                    cmd.Parameters.AddWithValue("@unloadType", Trim(.unloadType))
                    cmd.Parameters.AddWithValue("@transitStoreSP", Trim(.transitStoreSP))
                    ' Returns 0 when no row has that sn. The caches keep the old values until the
                    ' next timed reload.
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitStoreManager_ Update")
        End Try
        Return -1
    End Function
End Class
End Namespace
