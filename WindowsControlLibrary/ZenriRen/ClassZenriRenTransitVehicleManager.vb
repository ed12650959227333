' Maps rows of the zenrirentransitvehicle table to ClassZenrirenTransitVehicle objects and back.
' Each operation comes in pairs: an overload taking a connection string opens and disposes its own
' SqlConnection and forwards to an overload taking an already open connection, which builds and
' runs the SQL. The generic interface names its lookups by flag, and private explicit
' implementations route the Integer forms to the sn methods and the String forms to the
' terminal-id or project-name methods. Every read goes through GetClassFromReader.
Imports System.Data.SqlClient



Namespace ZenriRen
''' <summary>
''' Reads and writes the zenrirentransitvehicle table. Every method catches and logs its own
''' exceptions as Critical, so callers see -1 or Nothing instead of an exception.
''' </summary>
Public Class ClassZenrirenTransitVehicleManager
    Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle)



    ''' <summary>
    ''' The Using block disposes the connection even though Return leaves from inside it. A failure
    ''' to open yields -1 here; failures in the inner call are logged there and also come back as
    ''' -1.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassZenrirenTransitVehicle) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).Delete
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Delete(conn, t)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ Delete")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' The caller owns sqlConn and must have opened it. Only t.sn is used: with sn 42 the statement
    ''' is "delete from zenrirentransitvehicle where sn=42". A Nothing t throws on t.sn and ends as
    ''' -1.
    ''' </summary>
    Public Function Delete(sqlConn As SqlConnection, t As ClassZenrirenTransitVehicle) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).Delete
        Try
            Dim sql As String = "delete from zenrirentransitvehicle where sn=" & t.sn

            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ Delete")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Fulfils the interface's DeleteByFlag by treating the flag as the row's sn, so it deletes as
    ''' Delete does without needing an object.
    ''' </summary>
    Public Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).DeleteByFlag
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return DeleteBySn(conn, sn)

            End Using
        Catch ex As Exception
            ' The log label says DeleteBySn, not DeleteByFlag, so look for failures under that
            ' name.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ DeleteBySn")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Connection form behind both DeleteByFlag overloads; passes on SqlExecuteNonQuery's result,
    ''' or -1 on an exception.
    ''' </summary>
    Public Function DeleteBySn(sqlConn As SqlConnection, sn As Integer) As Integer
        Try
            Dim sql As String = "delete from zenrirentransitvehicle where sn=" & sn

            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ DeleteBySn")

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Private, so reachable only through the interface; it needs no Try because DeleteBySn already
    ''' catches.
    ''' </summary>
    Private Function DeleteByFlag1(sqlConn As SqlConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).DeleteByFlag
        Return DeleteBySn(sqlConn, sn)
    End Function

    ''' <summary>
    ''' The flag is the sn; Nothing comes back when no row matches, the connection fails or the row
    ''' cannot be converted, so Nothing does not tell these apart.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, sn As Integer) As ClassZenrirenTransitVehicle Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetClassByFlag
        Try
            Using Conn As New SqlConnection(dbStr)
                Conn.Open()
                Return GetClassBySN(Conn, sn)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ GetClassBySN")
        End Try


        Return Nothing
    End Function
    Public Function GetClassByTerminalid(dbStr As String, terminalid As String) As ClassZenrirenTransitVehicle
        Try
            Using Conn As New SqlConnection(dbStr)
                Conn.Open()
                Return GetClassByTerminalid(Conn, terminalid)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ GetClassByTerminalid")
        End Try


        Return Nothing
    End Function

    ''' <summary>
    ''' Through the interface a String argument therefore searches terminalId, while an Integer
    ''' argument searches sn.
    ''' </summary>
    Private Function GetClassByFlag3(dbStr As String, terminalid As String) As ClassZenrirenTransitVehicle Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetClassByFlag
        Return GetClassByTerminalid(dbStr, terminalid)
    End Function


    ''' <summary>
    ''' The While returns on its first row, so it acts as an If: with no rows the loop is skipped
    ''' and Nothing is returned. The Using disposes the reader before the value leaves.
    ''' </summary>
    Public Function GetClassBySN(sqlConn As SqlConnection, sn As Integer) As ClassZenrirenTransitVehicle
        Try
            Dim sql As String = "select * from zenrirentransitvehicle where sn=" & sn
            Using reader As SqlDataReader = SqlGetReader(sqlConn, sql, "ClassZenrirenTransitVehicleManager_")
                While reader.Read()
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ GetClassBySN")

        End Try
        Return Nothing
    End Function

    Private Function GetClassByFlag1(sqlConn As SqlConnection, sn As Integer) As ClassZenrirenTransitVehicle Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetClassByFlag
        Return GetClassBySN(sqlConn, sn)
    End Function
    ''' <summary>
    ''' Matches terminalId exactly after trimming the argument, so " T01 " finds T01. If several
    ''' rows share a terminal, only the first the server returns is kept; no ORDER BY decides which.
    ''' </summary>
    Public Function GetClassByTerminalid(sqlConn As SqlConnection, terminalid As String) As ClassZenrirenTransitVehicle
        Try
            Dim sql As String = "select * from zenrirentransitvehicle where terminalid=@terminalid"
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@terminalid", Trim(terminalid))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Return GetClassFromReader(reader)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ GetClassByTerminalid")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the interface's connection-plus-String GetClassByFlag onto the terminal-id lookup.
    ''' </summary>
    Private Function GetClassByFlag2(sqlConn As SqlConnection, terminalid As String) As ClassZenrirenTransitVehicle Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetClassByFlag
        Return GetClassByTerminalid(sqlConn, terminalid)
    End Function

    ''' <summary>
    ''' Converts the reader's current row, so the caller must already have called Read. Columns are
    ''' looked up by name and converted implicitly. A NULL in any of these columns fails the
    ''' conversion, is logged, and yields Nothing rather than a partly filled object.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlDataReader) As ClassZenrirenTransitVehicle Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetClassFromReader
        Try

            Dim t As New ClassZenrirenTransitVehicle()
            With t
                ' The stored value replaces the construction-time default of Now.
                .createDate = r("createDate")
                .projectName = Trim(r("projectName"))
                .sn = r("sn")
                .terminalId = Trim(r("terminalId"))
                .vehicleNo = Trim(r("vehicleNo"))

            End With

            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassZenrirenTransitVehicle) Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetListByFlag

        Return Nothing
    End Function
    Public Function GetListByProjectName(dbStr As String, projectName As String) As List(Of ClassZenrirenTransitVehicle)
        Try
            Using Conn As New SqlConnection(dbStr)
                Conn.Open()
                Return GetListByProjectName(Conn, projectName)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ GetListByProjectName")
        End Try


        Return Nothing
    End Function

    ''' <summary>
    ''' Routes the interface's String GetListByFlag to the project-name search.
    ''' </summary>
    Private Function GetListByFlag3(dbStr As String, projectName As String) As List(Of ClassZenrirenTransitVehicle) Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetListByFlag
        Return GetListByProjectName(dbStr, projectName)
    End Function

    Private Function GetListByFlag1(sqlConn As SqlConnection, flag As Integer) As List(Of ClassZenrirenTransitVehicle) Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetListByFlag
        Return GetListByFlagNotUse(sqlConn, flag)
    End Function
    Public Function GetListByFlagNotUse(sqlConn As SqlConnection, flag As Integer) As List(Of ClassZenrirenTransitVehicle)
        Return Nothing
    End Function
    ''' <summary>
    ''' Substring search: the trimmed name is wrapped in % on the server, so "Park" matches "North
    ''' Park A" and "Parkway". As a parameter the value cannot close the pattern, but % and _ inside
    ''' it still act as LIKE wildcards.
    ''' </summary>
    Public Function GetListByProjectName(sqlConn As SqlConnection, projectName As String) As List(Of ClassZenrirenTransitVehicle)
        Try
            Dim sql As String = "select * from zenrirentransitvehicle where projectName like '%' + @projectName + '%'"
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@projectName", Trim(projectName))
                Using reader As SqlDataReader = cmd.ExecuteReader()
                    ' The list exists only once the query has run, so an empty list means no match
                    ' while Nothing means an exception.
                    Dim l As New List(Of ClassZenrirenTransitVehicle)
                    While reader.Read()
                        Dim v = GetClassFromReader(reader)
                        ' Rows that GetClassFromReader cannot convert are skipped, so the list may
                        ' hold fewer items than rows matched.
                        If v IsNot Nothing Then
                            l.Add(v)
                        End If

                    End While
                    Return l
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ GetListByProjectName")

        End Try
        Return Nothing
    End Function

    Private Function GetListByFlag2(sqlConn As SqlConnection, projectName As String) As List(Of ClassZenrirenTransitVehicle) Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).GetListByFlag
        Return GetListByProjectName(sqlConn, projectName)
    End Function

    Public Function Insert(dbStr As String, t As ClassZenrirenTransitVehicle) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).Insert
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Insert(conn, t)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ Insert")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Writes only projectName, terminalId and vehicleNo, each trimmed; t.sn and t.createDate are
    ''' not sent, so the table decides those columns, and t.sn is not updated with the new row's
    ''' value. Returns ExecuteNonQuery's affected-row count.
    ''' </summary>
    Public Function Insert(sqlConn As SqlConnection, t As ClassZenrirenTransitVehicle) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).Insert


        Try


            With t
                Dim sql As String = "INSERT INTO ZenriRenTransitVehicle (projectName, terminalId, vehicleNo)VALUES (@projectName, @terminalId, @vehicleNo)"

                Using cmd As New SqlCommand(sql, sqlConn)
                    cmd.Parameters.AddWithValue("@projectName", Trim(.projectName))
                    cmd.Parameters.AddWithValue("@terminalId", Trim(.terminalId))
                    cmd.Parameters.AddWithValue("@vehicleNo", Trim(.vehicleNo))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ Insert")
        End Try

        Return -1
    End Function


    Public Function Update(dbStr As String, t As ClassZenrirenTransitVehicle) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).Update
        Try
            Using conn As New SqlConnection(dbStr)
                conn.Open()
                Return Update(conn, t)

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ Update")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Overwrites the four columns of the row whose sn equals t.sn; an sn with no row gives 0, not
    ''' -1. Text fields that are Nothing become empty strings under Trim and are stored that way
    ''' rather than as NULL.
    ''' </summary>
    Public Function Update(sqlConn As SqlConnection, t As ClassZenrirenTransitVehicle) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitVehicle).Update
        Try


            With t
                Dim sql As String = "UPDATE ZenriRenTransitVehicle  SET projectName =@projectName, terminalId =@terminalId, vehicleNo =@vehicleNo, createDate =@createDate where sn=" & .sn

                Using cmd As New SqlCommand(sql, sqlConn)
                    cmd.Parameters.AddWithValue("@projectName", Trim(.projectName))
                    cmd.Parameters.AddWithValue("@terminalId", Trim(.terminalId))
                    cmd.Parameters.AddWithValue("@vehicleNo", Trim(.vehicleNo))
                    ' Uses the current time, not t.createDate, so every update restamps the row
                    ' and a value the caller set is ignored.
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitVehicleManager_ Update")
        End Try
        Return -1
    End Function


End Class

End Namespace
