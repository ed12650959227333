' Keeps an in-memory table of dispatchers from ZenrirenDD, keyed by login name, and runs insert,
' update, lookup and truncate as SQL text. Each operation with a body has two overloads: the
' connection-string form opens and disposes a SqlConnection, then delegates to the SqlConnection
' form, which builds and runs the statement. Init must be called first, because it stores the
' connection string that the hourly timer reuses, starts that timer and loads the table. All reads
' go through GetClassFromReader, so every cached or returned item has a non-empty trimmed login
' name. Caught failures are logged and turned into a return of Nothing, -1 or 0 instead of being
' thrown.
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Timers

Namespace ZenriRen
Public Class ClassZenrirenDDManager
    Implements InterfaceSqlCommon(Of ClassZenrirenDD)

    ''' <summary>
    ''' Callers and the timer thread share this table, so it is wrapped for synchronized access.
    ''' Keys are login names, values are the items, and a missing key reads back as Nothing.
    ''' </summary>
    Dim ddHash As Collections.Hashtable = Collections.Hashtable.Synchronized(New Collections.Hashtable())
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread. With AutoReset left at its
    ''' default, it keeps firing every interval until it is stopped.
    ''' </summary>
    Private WithEvents syncTimer As New System.Timers.Timer()
    Dim dataBaseStr As String
    Public Sub New()


    End Sub

    Public Overloads Sub Init(dbStr As String)
        Try
            With syncTimer
                ' 1000 * 60 * 60 = 3,600,000 ms, so the table reloads once an hour.
                .Interval = 1000 * 60 * 60
                .Start()
            End With
            dataBaseStr = dbStr
            Dim mylist As List(Of ClassZenrirenDD) = Me.GetList(dbStr)
            ' If the load fails, GetList returns Nothing and the existing entries are kept. On
            ' success the shared table is cleared and refilled in place, so a lookup made during
            ' this loop can miss names that the timer's swap-in reload would still show.
            If Not mylist Is Nothing Then
                ddHash.Clear()
                For Each myitem As ClassZenrirenDD In mylist
                    Dim myitemtmp As ClassZenrirenDD = ddHash(myitem.DISPATCHER_LONGIN_NAME)
                    ' The check before Add keeps the first row for a repeated login name.
                    ' Hashtable.Add would throw ArgumentException on the second one and send the
                    ' whole loop to the catch.
                    If myitemtmp Is Nothing Then
                        ddHash.Add(myitem.DISPATCHER_LONGIN_NAME, myitem)
                    End If

                Next
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "dd_init")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the cached item for the exact login name, or Nothing when the name is absent. It
    ''' never queries the database, so changes show up only after Init or the next hourly reload. A
    ''' Nothing name makes the Hashtable throw ArgumentNullException.
    ''' </summary>
    Public Function IsContainsDD(ddName As String) As ClassZenrirenDD
        Return ddHash(ddName)
    End Function

    ''' <summary>
    ''' If opening or truncating fails, the error is logged and the function ends without a Return,
    ''' so the caller gets 0, the Integer default.
    ''' </summary>
    Public Overloads Function TruncateAll(dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return TruncateAll(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_TruncateAll")
        End Try
    End Function
    ''' <summary>
    ''' The cached table is not cleared here, so the cached names stay until the next reload
    ''' replaces them.
    ''' </summary>
    Public Overloads Function TruncateAll(sqlConn As SqlConnection) As Integer
        Try
            Dim sqlstr As String = "truncate table zenrirenDD"
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_TruncateAll")
        End Try
    End Function
    Public Overloads Function GetList(dbStr As String) As List(Of ClassZenrirenDD)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetList(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_GetList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A row for which GetClassFromReader returns Nothing, because a column failed to convert or
    ''' the name trimmed to empty, is skipped and reading continues. An empty table gives an empty
    ''' list, and an exception gives Nothing.
    ''' </summary>
    Public Overloads Function GetList(sqlconn As SqlConnection) As List(Of ClassZenrirenDD)
        Try
            Dim sqlstr As String = "select * from zenrirenDD"
            Dim mylist As New List(Of ClassZenrirenDD)
            Using r As SqlDataReader = SqlGetReader(sqlconn, sqlstr, "ClassZenrirenDDManager_GetList1")

                While r.Read()
                    Dim myitem As ClassZenrirenDD = Me.GetClassFromReader(r)
                    If Not myitem Is Nothing Then
                        mylist.Add(myitem)
                    End If

                End While

                Return mylist
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_GetList")

        End Try
        Return Nothing

    End Function
    Public Overloads Function Delete(dbStr As String, t As ClassZenrirenDD) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenDD).Delete

    End Function

    Public Overloads Function Delete(sqlConn As SqlConnection, t As ClassZenrirenDD) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenDD).Delete

    End Function


    Public Overloads Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenDD).DeleteByFlag

    End Function

    Public Overloads Function DeleteByFlag(sqlConn As SqlConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenDD).DeleteByFlag

    End Function

    Public Overloads Function GetClassByFlag(dbStr As String, flag As Integer) As ClassZenrirenDD Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetClassByFlag
        Return Nothing
    End Function

    Public Overloads Function GetClassByDDName(dbStr As String, ddName As String) As ClassZenrirenDD Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetClassByFlag
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetClassByDDName(sqlconn, ddName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_")
        End Try
        Return Nothing
    End Function

    Public Overloads Function GetClassByFlag(sqlConn As SqlConnection, flag As Integer) As ClassZenrirenDD Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetClassByFlag
        Return Nothing
    End Function

    Public Overloads Function GetClassByDDName(sqlConn As SqlConnection, ddName As String) As ClassZenrirenDD Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetClassByFlag
        Try
            ' Single quotes in the name are doubled before it goes inside the literal, so a'b
            ' becomes 'a''b'. The comparison uses the name exactly as given, without trimming.
            Dim sqlstr As String = "SELECT * FROM  ZenrirenDD where DISPATCHER_LONGIN_NAME='" + Replace(ddName, "'", "''") + "'"
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetClassByDDName")

                While r.Read()
                    ' Only the first matching row is mapped, and returning from inside Using still
                    ' disposes the reader. When no row matches, the code falls through to Nothing.
                    Return Me.GetClassFromReader(r)
                End While

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByDDName")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' An exception leaves the function without an explicit Return, so it yields Nothing, just as
    ''' it does for an empty name.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlDataReader) As ClassZenrirenDD Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetClassFromReader
        Try
            Dim myitem As New ClassZenrirenDD
            With myitem
                .createDate = r.Item("createDate")
                ' Trimming here keeps cache keys and returned names free of surrounding spaces,
                ' and Update trims the same way before it writes.
                .DISPATCHER_LONGIN_NAME = Trim(r.Item("DISPATCHER_LONGIN_NAME"))
                .sn = r.Item("sn")
                ' The stored number is converted straight to the enum, with no check that it is a
                ' defined member.
                .DISPATCHER_TYPE = r.Item("dispatcher_Type")

            End With
            If myitem.DISPATCHER_LONGIN_NAME.Length > 0 Then
                Return myitem
            Else
                Return Nothing
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassZenrirenDDFromReader")

        End Try
    End Function
    Public Overloads Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassZenrirenDD) Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetListByFlag
        Return Nothing
    End Function

    Public Overloads Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassZenrirenDD) Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetListByFlag
        Return Nothing
    End Function

    Public Overloads Function GetListByFlag(sqlConn As SqlConnection, flag As Integer) As List(Of ClassZenrirenDD) Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetListByFlag
        Return Nothing
    End Function

    Public Overloads Function GetListByFlag(sqlConn As SqlConnection, flag As String) As List(Of ClassZenrirenDD) Implements InterfaceSqlCommon(Of ClassZenrirenDD).GetListByFlag
        Return Nothing
    End Function

    Public Overloads Function Insert(dbStr As String, t As ClassZenrirenDD) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenDD).Insert
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Insert(sqlconn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_insert")
        End Try
        Return -1
    End Function

    Public Overloads Function Insert(sqlConn As SqlConnection, t As ClassZenrirenDD) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenDD).Insert
        Try
            ' Narrowing the enum to Byte throws OverflowException for any value outside 0 to 255,
            ' and the catch then returns -1. For example, type 2 with name a'b makes the statement
            ' end in VALUES ('a''b',2).
            Dim type As Byte = t.DISPATCHER_TYPE
            ' Only the name and type are written, and sn and createDate are not in the column
            ' list. The new row is not added to the cached table.
            Dim sqlstr As String = "INSERT INTO ZenrirenDD  (DISPATCHER_LONGIN_NAME, dispatcher_Type) VALUES ('" + Replace(t.DISPATCHER_LONGIN_NAME, "'", "''") + "'," & type & ")"
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_insert")

        End Try
        Return -1
    End Function
    Public Overloads Function Update(dbStr As String, t As ClassZenrirenDD) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenDD).Update
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Update(sqlconn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites the name and type of the row identified by t.sn. It sets createDate to the
    ''' current time rather than to t.createDate.
    ''' </summary>
    Public Overloads Function Update(sqlConn As SqlConnection, t As ClassZenrirenDD) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenDD).Update
        Try

            ' Now is written as invariant ISO 8601 text, which the server reads under any client
            ' culture; a failed update returns -1. The row is matched by sn, so an
            ' item still holding sn = -1 from its constructor matches no loaded row.
            Dim sqlstr As String = "UPDATE ZenrirenDD SET " &
            " DISPATCHER_LONGIN_NAME ='" & Replace(Trim(t.DISPATCHER_LONGIN_NAME), "'", "''") & "',dispatcher_Type=" & t.DISPATCHER_TYPE & _
            " , createDate ='" & ToSqlDateText(Now) & "'" & _
              " where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sqlstr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenDDManager_Update")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs each hour on a thread-pool thread and uses the connection string that Init saved.
    ''' </summary>
    Private Sub syncTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles syncTimer.Elapsed
        Try
            ' A new table is filled after a successful load and then swapped in, so lookups
            ' during the reload see the old entries. If the load fails, the previous entries stay.
            Dim mylist As List(Of ClassZenrirenDD) = Me.GetList(dataBaseStr)
            If Not mylist Is Nothing Then
                Dim newHash As Collections.Hashtable = Collections.Hashtable.Synchronized(New Collections.Hashtable())
                For Each myitem As ClassZenrirenDD In mylist
                    Dim myitemtmp As ClassZenrirenDD = newHash(myitem.DISPATCHER_LONGIN_NAME)
                    If myitemtmp Is Nothing Then
                        newHash.Add(myitem.DISPATCHER_LONGIN_NAME, myitem)
                    End If

                Next
                ddHash = newHash
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "syncTimer_Elapsed")
        End Try
    End Sub

End Class
End Namespace
