' Maps rows of the ZenrirenTransitCarrier table to ClassZenrirenTransitCarrier objects and back,
' using SQL text built by hand. Each connection-string overload that does work opens a connection
' in a Using block and hands it to the matching connection overload. The connection closes when
' that call returns. The connection overloads build a statement and run it through
' SqlExecuteNonQuery or SqlGetReader, and every reader row goes through GetClassFromReader.
' Private InterfaceSqlCommon_ methods route the interface's Flag-named members to the sn or
' project-name lookups. Exceptions are logged at Critical level and become -1 or Nothing instead
' of reaching the caller.
Imports System.Data.SqlClient
Namespace ZenriRen
''' <summary>
''' Reads and writes ZenrirenTransitCarrier rows. Every operation has two overloads: one opens and
''' closes its own connection from a connection string, and the other works on a connection the
''' caller has already opened.
''' </summary>
Public Class ClassZenrirenTransitCarrierManager

    Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier)
#Region "Delete"
    ''' <summary>
    ''' The inner Delete catches and logs its own exceptions and returns -1, so this catch mostly
    ''' sees failures to create or open the connection. Both paths give -1. Returning from inside
    ''' Using still disposes the connection.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenrirenTransitCarrier) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).Delete
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassZenrirenTransitCarrier) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).Delete
        Try
            ' Only t.Sn selects the row, and the other fields are ignored. Sn is an Integer, so it
            ' is appended without quotes: Sn 42 gives "where sn=42". If t is Nothing, reading t.Sn
            ' throws, which is logged and gives -1.
            Dim sqlStr As String = "delete from ZenrirenTransitCarrier where sn=" & t.Sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ Delete")
        End Try
        Return -1
    End Function


#End Region
#Region "DeleteBySn"
    ''' <summary>
    ''' Implements the interface's DeleteByFlag by treating the flag as the sn. It then deletes
    ''' through DeleteBySn on its own connection.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).DeleteByFlag
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Runs the same statement as Delete(sqlConn, t) but takes the sn directly, so the caller needs
    ''' no loaded object.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As Integer
        Try
            Dim sqlStr As String = "delete from ZenrirenTransitCarrier where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ DeleteBySn")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Maps the connection form of the interface's DeleteByFlag onto the sn-based delete.
    ''' </summary>
    Private Function InterfaceSqlCommon_DeleteByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).DeleteByFlag
        Return DeleteBySn(sqlConn, sn)
    End Function
#End Region
#Region "GetClassBySn"
    ''' <summary>
    ''' The interface's GetClassByFlag with a connection string treats the integer flag as the sn.
    ''' It returns Nothing both when no row matches and on failure.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassZenrirenTransitCarrier Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetClassByFlag
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function

    Public Function GetClassBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassZenrirenTransitCarrier
        Try
            Dim sqlStr As String = "select * from ZenrirenTransitCarrier where sn=" & sn
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "ClassZenrirenTransitCarrierManager_ GetClassBySn")
                ' The body returns on the first row, so at most one object comes back even if
                ' several rows share an sn. With zero rows the loop falls through to Nothing.
                ' Leaving by Return still disposes the reader.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection form of GetClassByFlag with an integer flag, routed to the sn lookup.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As ClassZenrirenTransitCarrier Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetClassByFlag
        Return GetClassBySn(sqlConn, sn)
    End Function

#End Region
#Region "GetClassByProjectNameCarrier"
    Public Function GetClassByProjectNameCarrier(ByVal dbStr As String, ByVal projName As String, ByVal carrier As String) As ClassZenrirenTransitCarrier
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByProjectNameCarrier(sqlConn, projName, carrier)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetClassByProjectNameCarrier")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByProjectNameCarrier(ByVal sqlConn As SqlConnection, ByVal projectName As String, ByVal carrier As String) As ClassZenrirenTransitCarrier
        Try
            ' Both inputs are trimmed and their single quotes doubled so the text stays inside the
            ' quoted literals: carrier "O'Neil " becomes 'O''Neil'. VB Trim turns Nothing into an
            ' empty string, so a missing argument searches for empty column values. Both columns
            ' must match exactly.
            Dim sqlStr As String = "select * from ZenrirenTransitCarrier where projectName ='" & Trim(projectName).Replace("'", "''") & "' and carrier='" & Trim(carrier).Replace("'", "''") & "'"
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "ClassZenrirenTransitCarrierManager_ GetClassByProjectNameCarrier")
                ' Only the first matching row is returned, in whatever order the server yields
                ' rows.
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetClassByProjectNameCarrier")
        End Try
        Return Nothing
    End Function

#End Region

#Region "GetClassByProjectName"
    Public Function GetClassByProjectName(ByVal dbStr As String, ByVal projName As String) As ClassZenrirenTransitCarrier
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByProjectName(sqlConn, projName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetClassByProjectName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Routes the (String, String) interface overload to the project-name lookup. Through the
    ''' interface, an integer flag therefore selects by sn and a string flag selects by exact
    ''' project name.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal dbStr As String, ByVal projName As String) As ClassZenrirenTransitCarrier Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetClassByFlag
        Return GetClassByProjectName(dbStr, projName)
    End Function

    Public Function GetClassByProjectName(ByVal sqlConn As SqlConnection, ByVal projectName As String) As ClassZenrirenTransitCarrier
        Try
            ' Matches the project name exactly and returns the first row only.
            ' GetListByProjectName returns every row and matches by substring instead.
            Dim sqlStr As String = "select * from ZenrirenTransitCarrier where projectName ='" & Trim(projectName).Replace("'", "''") & "'"
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "ClassZenrirenTransitCarrierManager_ GetClassByProjectName")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetClassByProjectName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection form of GetClassByFlag with a string flag, routed to the exact project-name
    ''' lookup.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal projectName As String) As ClassZenrirenTransitCarrier Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetClassByFlag
        Return GetClassByProjectName(sqlConn, projectName)
    End Function
#End Region
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassZenrirenTransitCarrier Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetClassFromReader
        Try
            ' The text columns are trimmed so padding stored in the database does not reach
            ' callers. A DBNull in any of the four columns cannot convert to String, Date or
            ' Integer, so it lands in the catch and the method returns Nothing. The list builder
            ' then skips that row.
            Dim item As New ClassZenrirenTransitCarrier With {.Carrier = Trim(r.Item("carrier")), .CreateDate = r.Item("createDate"), .ProjectName = Trim(r.Item("projectName")), .Sn = r.Item("sn")}
            Return item
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassZenrirenTransitCarrier) Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection for the substring search. Nothing here means opening or reading
    ''' failed, not that no rows matched.
    ''' </summary>
    Public Function GetListByProjectName(ByVal dbStr As String, ByVal projectName As String) As List(Of ClassZenrirenTransitCarrier)
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProjectName(sqlConn, projectName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetListByProjectName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the string-flag, connection-string form of the interface's GetListByFlag onto the
    ''' substring search.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal dbStr As String, ByVal projectName As String) As System.Collections.Generic.List(Of ClassZenrirenTransitCarrier) Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetListByFlag
        Return GetListByProjectName(dbStr, projectName)
    End Function
    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As List(Of ClassZenrirenTransitCarrier)
        Return Nothing
    End Function

    Private Function InterfaceSqlCommon_GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As List(Of ClassZenrirenTransitCarrier) Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetListByFlag
        Return GetListByFlagNotUse(sqlConn, flag)
    End Function
    ''' <summary>
    ''' 根据工程号得到列表
    ''' </summary>
    Public Function GetListByProjectName(ByVal sqlConn As SqlConnection, ByVal projectName As String) As List(Of ClassZenrirenTransitCarrier)
        Try
            ' Wrapping the name in % on both sides gives a substring match, so "A1" finds "A1" and
            ' "XA12". An empty or Nothing name yields '%%', which matches every row with a
            ' non-null projectName. Only quotes are escaped, so % or _ typed in the name also act
            ' as LIKE wildcards.
            Dim sqlStr As String = "select * from ZenrirenTransitCarrier where projectName like '%" & Trim(projectName).Replace("'", "''") & "%'"
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetListByProjectName")
                ' The list is created before reading, so a query with no rows returns an empty
                ' list. The caller can tell that apart from Nothing, which signals an exception.
                Dim list As List(Of ClassZenrirenTransitCarrier) = New List(Of ClassZenrirenTransitCarrier)
                While r.Read
                    Dim item As ClassZenrirenTransitCarrier = GetClassFromReader(r)
                    ' Rows that failed conversion are dropped one by one instead of abandoning the
                    ' whole list.
                    If item IsNot Nothing Then list.Add(item)
                End While
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ GetListByProjectName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection form of the string-flag GetListByFlag, routed to the substring search.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal projectName As String) As System.Collections.Generic.List(Of ClassZenrirenTransitCarrier) Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).GetListByFlag
        Return GetListByProjectName(sqlConn, projectName)
    End Function

#Region "insert/update"
    ''' <summary>
    ''' Opens a connection for one insert and returns -1 if opening it fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenrirenTransitCarrier) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).Insert
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenrirenTransitCarrier) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).Insert
        Try
            With t
                ' sn is not in the column list, so t.Sn is not written. createDate is always the
                ' current time through ToSqlDateText(Now), so t.CreateDate is ignored. Both text
                ' fields are trimmed and quote-doubled as in the lookups.
                Dim sqlStr As String = "INSERT INTO ZenrirenTransitCarrier " & _
                    " (projectName, carrier, createDate) " & _
                    " VALUES " & _
                    " ('" & Trim(.ProjectName).Replace("'", "''") & "','" & Trim(.Carrier).Replace("'", "''") & "','" & ToSqlDateText(Now) & "')"
                ' Whatever SqlExecuteNonQuery returns is passed straight back. -1 is also what
                ' this method returns after catching an exception.
                Return SqlExecuteNonQuery(sqlConn, sqlStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Opens a connection for one update and returns -1 if opening it fails.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassZenrirenTransitCarrier) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).Update
        Try
            Using sqlConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ Update")
        End Try
        Return -1
    End Function
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenrirenTransitCarrier) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitCarrier).Update
        Try
            With t
                ' Overwrites projectName, carrier and createDate on the row whose sn equals t.Sn,
                ' and resets createDate to now. createDate therefore records the last write, not
                ' the first. If no row has that sn, the statement updates zero rows.
                Dim sqlStr As String = "UPDATE    ZenrirenTransitCarrier " & _
                                        " SET projectName ='" & Trim(.ProjectName).Replace("'", "''") & "', " & _
                                                "carrier ='" & Trim(.Carrier).Replace("'", "''") & "', " & _
                                                "createDate ='" & ToSqlDateText(Now) & "' where sn=" & t.Sn
                Return SqlExecuteNonQuery(sqlConn, sqlStr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitCarrierManager_ Update")
        End Try
        Return -1
    End Function

#End Region
End Class

''' <summary>
''' One row of ZenrirenTransitCarrier: a project name, its carrier, the time the row was last
''' written, and sn, the record number.
''' </summary>
Public Class ClassZenrirenTransitCarrier

    Public Overrides Function ToString() As String
        With Me
            Return String.Format("", _
                                 .Carrier, _
                                 .CreateDate, _
                                 .ProjectName, _
                                 .Sn)
        End With
    End Function

    ''' <summary>
    ''' A new object starts with empty strings and the current time, so Trim and Replace in Insert
    ''' and Update get non-null text. sn keeps the Integer default 0 until set, for example by
    ''' GetClassFromReader.
    ''' </summary>
    Public Sub New()
        With Me
            .Carrier = ""
            .CreateDate = Now
            .ProjectName = ""
        End With
    End Sub
    ''' <summary>
    ''' VB names are case-insensitive, so this lowercase property is the same member the manager
    ''' uses as .CreateDate. carrier, projectName and sn work the same way.
    ''' </summary>
    Public Property createDate() As Date
        Get
            Return Me.createDateValue
        End Get
        Set(ByVal value As Date)
            Me.createDateValue = value
        End Set
    End Property

    Private createDateValue As Date

    Public Property carrier() As String
        Get
            Return Me.carrierValue
        End Get
        Set(ByVal value As String)
            Me.carrierValue = value
        End Set
    End Property

    Private carrierValue As String

    Public Property projectName() As String
        Get
            Return Me.projectNameValue
        End Get
        Set(ByVal value As String)
            Me.projectNameValue = value
        End Set
    End Property

    Private projectNameValue As String

    Public Property sn() As Integer
        Get
            Return Me.snValue
        End Get
        Set(ByVal value As Integer)
            Me.snValue = value
        End Set
    End Property

    Private snValue As Integer


End Class
End Namespace
