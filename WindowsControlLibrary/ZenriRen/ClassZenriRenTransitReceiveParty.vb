' Maps rows of the ZenriRenTransitReceiveParty table to ClassZenriRenTransitReceiveParty objects
' and back, through a manager that implements InterfaceSqlCommon. Most operations come in pairs.
' The overload taking a connection string opens its own SqlConnection, disposes it when done, and
' forwards to the overload taking an already open connection, which builds and runs the SQL. Every
' row read passes through GetClassFromReader, so lookups and lists share one column mapping.
' Errors are logged as critical through My.Application.Log and swallowed, so callers see -1 for
' writes and Nothing for reads instead of an exception, and the entity's unload_desc setter can
' change RECEIVING_TYPE, which makes the order of property assignments matter.
Imports Microsoft.SqlServer
Imports System.Data.SqlClient
Namespace ZenriRen
''' <summary>
''' ZenriRenTransitReceiveParty
''' </summary>
Public Class ClassZenriRenTransitReceivePartyManager
    Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty)

    ''' <summary>
    ''' Opens a fresh connection for one delete keyed by t.sn. The Using disposes it both on return
    ''' and on error, and -1 here means opening the connection or the delete threw.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenriRenTransitReceiveParty) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).Delete
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ delete")
        End Try
        Return -1
    End Function



    ''' <summary>
    ''' Deletes the row whose sn equals t.sn on the caller's open connection. The integer is
    ''' appended as text, so sn 42 gives "... where sn=42". The result is whatever
    ''' SqlExecuteNonQuery returns, and -1 is also returned when building or running the statement
    ''' throws.
    ''' </summary>
    Public Function Delete(sqlConn As SqlClient.SqlConnection, t As ClassZenriRenTransitReceiveParty) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).Delete
        Try
            Dim sqlstr As String = "delete from ZenriRenTransitReceiveParty where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ delete")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Interface entry for deleting by sn with its own connection. It forwards to DeleteBySn, so it
    ''' removes the same row as Delete given an object with that sn.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).DeleteByFlag
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Same statement as the connection overload of Delete, but keyed by a bare sn for callers that
    ''' have no object loaded.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlConn As SqlConnection, sn As Integer) As Integer
        Try
            Dim sqlstr As String = "delete from ZenriRenTransitReceiveParty where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ DeleteBySn")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Private, so callers reach this interface member only through InterfaceSqlCommon. The public
    ''' route to the same work is DeleteBySn.
    ''' </summary>
    Private Function InterfaceSqlCommon_DeleteByFlag(sqlConn As SqlClient.SqlConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).DeleteByFlag
        Return DeleteBySn(sqlConn, sn)
    End Function
    ''' <summary>
    ''' Looks up by sn on a new connection. Nothing can mean either no matching row or a logged
    ''' error, so callers cannot tell the two apart.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, sn As Integer) As ClassZenriRenTransitReceiveParty Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetClassByFlag
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Connection-string wrapper around the UNLOAD_DESC lookup. Its errors are logged under the tag
    ''' GetClassByTransitName.
    ''' </summary>
    Public Function GetClassByUNLOAD_DESC(ByVal dbStr As String, UNLOAD_DESC As String) As ClassZenriRenTransitReceiveParty
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByUNLOAD_DESC(sqlConn, UNLOAD_DESC)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetClassByTransitName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Fills the interface's string-keyed GetClassByFlag with the UNLOAD_DESC lookup. Through the
    ''' interface, the string overload therefore searches UNLOAD_DESC while the integer overload
    ''' searches sn.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(ByVal dbStr As String, UNLOAD_DESC As String) As ClassZenriRenTransitReceiveParty Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetClassByFlag
        Return GetClassByUNLOAD_DESC(dbStr, UNLOAD_DESC)
    End Function
    ''' <summary>
    ''' Exact-match lookup on UNLOAD_DESC with the trimmed argument sent as a parameter. The loop
    ''' returns on the first row read, so with duplicate descriptions only the row the server sends
    ''' first comes back. No rows falls through to Nothing.
    ''' </summary>
    Public Function GetClassByUNLOAD_DESC(sqlConn As SqlClient.SqlConnection, UNLOAD_DESC As String) As ClassZenriRenTransitReceiveParty
        Try
            Dim sqlstr As String = "select * from ZenriRenTransitReceiveParty where UNLOAD_DESC=@unloadDesc"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                ' Trim turns a Nothing argument into an empty string, so the parameter always has
                ' a value.
                cmd.Parameters.AddWithValue("@unloadDesc", Trim(UNLOAD_DESC))
                Using r = cmd.ExecuteReader()
                    While r.Read
                        Return GetClassFromReader(r)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetClassByUNLOAD_DESC")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Open-connection counterpart of the string-keyed interface lookup, again mapped to
    ''' UNLOAD_DESC.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlConn As SqlClient.SqlConnection, UNLOAD_DESC As String) As ClassZenriRenTransitReceiveParty Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetClassByFlag
        Return GetClassByUNLOAD_DESC(sqlConn, UNLOAD_DESC)
    End Function
    ''' <summary>
    ''' Connection-string wrapper for the lookup by the unload_id column.
    ''' </summary>
    Public Function GetClassByRcvPartyId(ByVal dbStr As String, partyId As String) As ClassZenriRenTransitReceiveParty
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByRcvPartyId(sqlConn, partyId)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetClassByRcvPartyId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches the trimmed partyId text against unload_id, which the entity holds as a Decimal.
    ''' Like the other single lookups, it returns only the first row read, or Nothing when there is
    ''' none.
    ''' </summary>
    Public Function GetClassByRcvPartyId(sqlConn As SqlClient.SqlConnection, partyId As String) As ClassZenriRenTransitReceiveParty
        Try
            Dim sqlstr As String = "select * from ZenriRenTransitReceiveParty where unload_id=@partyId"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@partyId", Trim(partyId))
                Using r = cmd.ExecuteReader()
                    While r.Read
                        Return GetClassFromReader(r)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetClassByRcvPartyId")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads through the shared sqlGetReader helper with the tag GetClassBySn instead of a command
    ''' built here. It returns the first row with that sn, or Nothing.
    ''' </summary>
    Public Function GetClassBySn(sqlConn As SqlClient.SqlConnection, sn As Integer) As ClassZenriRenTransitReceiveParty
        Try
            Dim sqlstr As String = "select * from ZenriRenTransitReceiveParty where sn=" & sn
            Using r = sqlGetReader(sqlConn, sqlstr, "GetClassBySn")
                While r.Read
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetClassBySn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Integer-keyed interface lookup on an open connection, routed to GetClassBySn.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetClassByFlag(sqlConn As SqlClient.SqlConnection, sn As Integer) As ClassZenriRenTransitReceiveParty Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetClassByFlag
        Return GetClassBySn(sqlConn, sn)
    End Function
    ''' <summary>
    ''' Copies one row's six columns into a new entity. A missing column, or a DBNull that cannot be
    ''' converted to its property type, throws. That error is logged and yields Nothing, which the
    ''' list methods skip.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlClient.SqlDataReader) As ClassZenriRenTransitReceiveParty Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetClassFromReader
        Try
            Dim c As New ClassZenriRenTransitReceiveParty
            With c
                .createDate = r("createDate")
                .sn = r("sn")
                .unload_type = r("UNLOAD_TYPE")
                ' Order matters here: assigning unload_desc may switch RECEIVING_TYPE when the
                ' text names an enum member. RECEIVING_TYPE is read on the next line so that the
                ' stored column wins.
                .unload_desc = r("UNLOAD_DESC")
                .RECEIVING_TYPE = r("RECEIVING_TYPE")
                .unload_id = r("unload_id")
            End With
            Return c
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(dbStr As String, flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty) Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Connection-string wrapper for the list search. The value passed as transitName is used as
    ''' the UNLOAD_TYPE filter.
    ''' </summary>
    Public Function GetListByTransitName(ByVal dbStr As String, transitName As String) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty)
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByTransitName(sqlConn, transitName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetListByTransitName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' String-keyed GetListByFlag of the interface, mapped to the UNLOAD_TYPE substring search on a
    ''' new connection.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(ByVal dbStr As String, transitName As String) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty) Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetListByFlag
        Return GetListByTransitName(dbStr, transitName)
    End Function
    ''' <summary>
    ''' Substring search: the trimmed argument is wrapped in % on the server, so "AB" matches
    ''' "xABy". An empty argument matches every row with a non-null UNLOAD_TYPE, and % or _ inside
    ''' the argument still act as LIKE wildcards. It returns an empty list, not Nothing, when no row
    ''' matches.
    ''' </summary>
    Public Function GetListByTransitName(sqlConn As SqlClient.SqlConnection, UNLOAD_TYPE As String) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty)
        Try
            Dim sqlstr As String = "select * from ZenriRenTransitReceiveParty where UNLOAD_TYPE like '%' + @unloadType + '%'"
            Using cmd As New SqlCommand(sqlstr, sqlConn)
                cmd.Parameters.AddWithValue("@unloadType", Trim(UNLOAD_TYPE))
                Using r = cmd.ExecuteReader()
                    Dim l = New List(Of ClassZenriRenTransitReceiveParty)
                    While r.Read
                        Dim c = GetClassFromReader(r)
                        If c IsNot Nothing Then
                            l.Add(c)
                        End If
                    End While
                    Return l
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetListByTransitName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Open-connection form of the interface's string-keyed list search, routed to the same
    ''' UNLOAD_TYPE query.
    ''' </summary>
    Private Function InterfaceSqlCommon_GetListByFlag(sqlConn As SqlClient.SqlConnection, UNLOAD_TYPE As String) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty) Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetListByFlag
        Return GetListByTransitName(sqlConn, UNLOAD_TYPE)
    End Function
    ''' <summary>
    ''' Connection-string wrapper for the fixed RECEIVING_TYPE filter below.
    ''' </summary>
    Public Function GetHarbourList(ByVal dbStr As String) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty)
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetHarbourList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetHarbourList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Lists rows whose RECEIVING_TYPE column equals 410. Rows that fail to map are dropped. An
    ''' empty list means no match, while Nothing means an error was logged.
    ''' </summary>
    Public Function GetHarbourList(sqlConn As SqlClient.SqlConnection) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty)
        Try
            Dim sqlstr As String = "select * from ZenriRenTransitReceiveParty where RECEIVING_TYPE=410"
            Using r = sqlGetReader(sqlConn, sqlstr, "GetHarbourList")
                Dim l = New List(Of ClassZenriRenTransitReceiveParty)
                While r.Read
                    Dim c = GetClassFromReader(r)
                    If c IsNot Nothing Then
                        l.Add(c)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ GetHarbourList")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlagNotUse(sqlConn As SqlClient.SqlConnection, flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty)
        Return Nothing
    End Function
    Private Function InterfaceSqlCommon_GetListByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As System.Collections.Generic.List(Of ClassZenriRenTransitReceiveParty) Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).GetListByFlag
        Return GetListByFlagNotUse(sqlConn, flag)
    End Function
    ''' <summary>
    ''' Opens a connection and forwards to the insert overload, returning its row count or -1.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, t As ClassZenriRenTransitReceiveParty) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).Insert
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Inserts five columns. sn is neither in the column list nor read back, so t.sn keeps whatever
    ''' value it had before the call.
    ''' </summary>
    Public Function Insert(sqlConn As SqlClient.SqlConnection, t As ClassZenriRenTransitReceiveParty) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).Insert
        Try
            With t
                Dim sqlstr As String = "INSERT INTO ZenriRenTransitReceiveParty " & _
                 " (unload_type, RECEIVING_TYPE, createDate, unload_id,unload_desc)" & _
                            " VALUES (@unloadType,@receivingType,@createDate,@unloadId,@unloadDesc)"
                Using cmd As New SqlCommand(sqlstr, sqlConn)
                    cmd.Parameters.AddWithValue("@unloadType", Trim(.unload_type))
                    ' The enum is stored as its integer value, the same form compared against 410
                    ' in GetHarbourList.
                    cmd.Parameters.AddWithValue("@receivingType", CInt(.RECEIVING_TYPE))
                    ' The object's createDate is not used. The row gets the client clock at insert
                    ' time.
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    cmd.Parameters.AddWithValue("@unloadId", .unload_id)
                    ' A Nothing description is sent as an empty string.
                    cmd.Parameters.AddWithValue("@unloadDesc", If(t.unload_desc, ""))
                    ' Returns the number of rows affected, 1 for a normal insert.
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ Insert")
        End Try
        Return -1

    End Function
    ''' <summary>
    ''' Connection-string wrapper for Update, returning its row count or -1.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, t As ClassZenriRenTransitReceiveParty) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).Update
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Rewrites all five data columns of the row with sn equal to t.sn. A t.sn that matches no row
    ''' returns 0 rather than -1.
    ''' </summary>
    Public Function Update(sqlConn As SqlClient.SqlConnection, t As ClassZenriRenTransitReceiveParty) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenTransitReceiveParty).Update
        Try
            With t
                Dim sqlstr As String = "UPDATE ZenriRenTransitReceiveParty " & _
                          " SET " &
                          " UNLOAD_TYPE =@unloadType, " &
                          "RECEIVING_TYPE =@receivingType, " &
                          "createDate =@createDate," &
                          "unload_id=@unloadId," &
                          "UNLOAD_DESC=@unloadDesc " &
                          " where sn=" & t.sn
                Using cmd As New SqlCommand(sqlstr, sqlConn)
                    cmd.Parameters.AddWithValue("@unloadType", Trim(.unload_type))
                    cmd.Parameters.AddWithValue("@receivingType", CInt(.RECEIVING_TYPE))
                    ' As in Insert, createDate is reset to the current time on every update, so
                    ' the column holds the time of the last write.
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    cmd.Parameters.AddWithValue("@unloadId", .unload_id)
                    ' Trim maps a Nothing description to an empty string, so this parameter is
                    ' never Nothing either.
                    cmd.Parameters.AddWithValue("@unloadDesc", Trim(t.unload_desc))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenTransitReceivePartyManager_ Update")
        End Try
        Return -1
    End Function
End Class
''' <summary>
''' ZenriRenTransitReceiveParty 发货方位信息
''' </summary>
Public Class ClassZenriRenTransitReceiveParty
    ''' <summary>
    ''' Defaults are blank texts, the current time, unload_id -1 and RECEIVING_TYPE set to the
    ''' enum's 项目机位 member. Setting unload_desc to "" leaves RECEIVING_TYPE alone, because the
    ''' setter acts only on nonempty text.
    ''' </summary>
    Public Sub New()
        With Me
            .createDate = Now
            .unload_desc = ""
            .unload_type = ""
            .RECEIVING_TYPE = Mapx.EnumMapxZoneType.项目机位
            .unload_id = -1
        End With

    End Sub
    ''' <summary>
    ''' Insert and Update both write Now instead of this value, so a set value survives only on the
    ''' object until it is read back.
    ''' </summary>
    Public Property createDate As Date
    Public Property RECEIVING_TYPE As Mapx.EnumMapxZoneType
    ''' <summary>
    ''' Stores the trimmed text. When that text equals the name of a Mapx.EnumMapxZoneType member,
    ''' the setter also sets RECEIVING_TYPE to that member.
    ''' </summary>
    Public Property unload_desc As String
        Get
            Return _unload_desc
        End Get
        Set(value As String)
            ' Trim maps Nothing to an empty string, so the backing field never holds Nothing after
            ' a set and the Length check below never meets Nothing.
            value = Trim(value)
            _unload_desc = value
            If Not value Is Nothing And value.Length > 0 Then
                ' IsDefined with a string compares against member names, case-sensitively, so
                ' numeric text such as "410" does not match. Setting " name " stores "name" and,
                ' if name is a member, RECEIVING_TYPE follows it.
                If [Enum].IsDefined(GetType(Mapx.EnumMapxZoneType), value) Then
                    Me.RECEIVING_TYPE = [Enum].Parse(GetType(Mapx.EnumMapxZoneType), value)
                End If

            End If
        End Set
    End Property
    Public Property unload_type As String
    ''' <summary>
    ''' Backing field for unload_desc, written only by its setter.
    ''' </summary>
    Private _unload_desc As String

    ''' <summary>
    ''' 卸货点ID编号
    ''' </summary>
    Public Property unload_id As Decimal
    ''' <summary>
    ''' Key used by Delete, DeleteBySn, GetClassBySn and Update. Insert does not write it, and a new
    ''' object holds 0 until it is filled from a row.
    ''' </summary>
    Public Property sn As Integer
End Class
End Namespace
