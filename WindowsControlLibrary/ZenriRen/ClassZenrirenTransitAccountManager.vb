' Reads and writes rows of the ZenrirenTransitAccount table through SqlClient, mapping each row to
' ClassZenrirenTransitAccount with GetClassFromReader. Most operations come in pairs. The overload
' taking a connection string opens and disposes its own connection and delegates to the overload
' taking an already open SqlConnection, which builds and runs the command. The class keeps no
' state between calls. Methods that touch the database catch their own exceptions, log them as
' critical through My.Application.Log, and return -1 or Nothing instead of throwing, so callers
' must check the result.
Imports System.Data.SqlClient


Namespace ZenriRen

''' <summary>
''' 中转账号管理类,用于本地数据库
''' </summary>
''' <remarks></remarks>
Public Class ClassZenrirenTransitAccountManager
    Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount)

#Region "  GetClassByAccount  "

    ''' <summary>
    ''' Maps the current reader row, leaving tag at the empty value set by the constructor. Each
    ''' column value is converted from Object, so a NULL in any column read here makes the
    ''' conversion throw, as does a missing column. The catch logs the error and the method returns
    ''' Nothing.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassZenrirenTransitAccount Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetClassFromReader
        Try
            Dim transitAccount As New ClassZenrirenTransitAccount
            With transitAccount
                .account = Trim(r.Item("account"))                     ' As String   'account
                .accountType = r.Item("accountType")                   ' As Mapx.EnumMapxZoneType 'accountType
                .createDate = r.Item("createDate")                     ' As DateTime 'createDate
                .phones = Trim(r.Item("phones"))                       ' As String   'phones
                .projectName = Trim(r.Item("projectName"))             ' As String   'projectName
                .sn = r.Item("sn")                                     ' As Int32    'sn
                .carrierName = Trim(r.Item("carrierName"))             ' As String   'carrierName
            End With
            Return transitAccount
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetClassFromReader")
        End Try
        ' Reached only after a logged failure.
        Return Nothing
    End Function

#End Region

#Region "Interface"

    ''' <summary>
    ''' Returns Nothing without querying; the GetListByFlag overload below does the same.
    ''' </summary>
    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenrirenTransitAccount) Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassZenrirenTransitAccount) Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the affected row count from the connection overload, or -1 when opening the
    ''' connection fails. The Using disposes the connection even though Return leaves from inside
    ''' it.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenrirenTransitAccount) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                ' Errors from the insert itself are caught inside the inner overload, so this
                ' catch mostly sees failures of the connection string or of Open.
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ Insert")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' sn is not in the column list, so whatever t.sn holds is ignored. createDate is stamped with
    ''' Now rather than t.createDate. The result is the ExecuteNonQuery count, 1 for a single
    ''' inserted row, or -1 after a logged failure.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassZenrirenTransitAccount) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).Insert
        Try
            With t
                Dim sql = "INSERT INTO ZenrirenTransitAccount " _
                & " (projectName, account, phones, accountType, createDate, carrierName) " _
                & " VALUES  " _
                & " (@projectName, @account, @phones, @accountType, @createDate, @carrierName)"

                Using cmd As New SqlCommand(sql, sqlConn)
                    cmd.Parameters.AddWithValue("@projectName", Trim(.projectName))
                    cmd.Parameters.AddWithValue("@account", Trim(.account))
                    cmd.Parameters.AddWithValue("@phones", Trim(.phones))
                    ' The enum is written as its integer value, which GetClassFromReader converts
                    ' back on read.
                    cmd.Parameters.AddWithValue("@accountType", CInt(.accountType))
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    cmd.Parameters.AddWithValue("@carrierName", Trim(.carrierName))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassZenrirenTransitAccount) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites projectName, account, phones, accountType, createDate and carrierName of the row
    ''' whose sn equals t.sn, resetting createDate to Now on every update. A t.sn that matches no
    ''' row gives 0, not -1: 0 means nothing changed, while -1 means an error was logged.
    ''' </summary>
    Public Function Update(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassZenrirenTransitAccount) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).Update
        Try
            With t
                Dim sql = "UPDATE  " & "  ZenrirenTransitAccount  SET projectName =@projectName, account =@account, phones =@phones, accountType =@accountType" _
                    & ", createDate =@createDate, carrierName=@carrierName where sn=" & t.sn

                Using cmd As New SqlCommand(sql, sqlConn)
                    cmd.Parameters.AddWithValue("@projectName", Trim(.projectName))
                    cmd.Parameters.AddWithValue("@account", Trim(.account))
                    cmd.Parameters.AddWithValue("@phones", Trim(.phones))
                    cmd.Parameters.AddWithValue("@accountType", CInt(.accountType))
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    cmd.Parameters.AddWithValue("@carrierName", Trim(.carrierName))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ Update")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenrirenTransitAccount) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ Delete")
        End Try

        Return -1
    End Function
    ''' <summary>
    ''' Deletes by t.sn only; the other fields of t are not consulted. The statement runs through
    ''' the shared SqlExecuteNonQuery helper, whose return value is passed back as is.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal t As ClassZenrirenTransitAccount) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).Delete
        Try
            Dim sql As String = "delete from ZenrirenTransitAccount where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sql)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Implements DeleteByFlag with sn as the flag, opening its own connection and delegating to
    ''' DeleteBySn. It returns -1 when the connection cannot be opened.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ DeleteBySn")
        End Try

        Return -1
    End Function

    Public Function DeleteBySn(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).DeleteByFlag
        Try
            Dim sql As String = "delete from ZenrirenTransitAccount where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sql)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ DeleteBySn")
        End Try
        Return -1
    End Function

#End Region

    ''' <summary>
    ''' Opens its own connection and looks the row up by sn through GetClassBySn. Nothing covers
    ''' both a missing row and a logged error.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal sn As Integer) As ClassZenrirenTransitAccount Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetClassBySn")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the row matching both account and project name; the connection overload trims both
    ''' before comparing.
    ''' </summary>
    Public Function GetClassByAccount(ByVal dbStr As String, ByVal account As String, ByVal projName As String) As ClassZenrirenTransitAccount
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByAccount(sqlConn, account, projName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetClassByAccount")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Matches project names by substring, not equality, so the result can hold accounts of several
    ''' projects.
    ''' </summary>
    Public Function GetListByProjectName(ByVal dbStr As String, ByVal projectName As String) As System.Collections.Generic.List(Of ClassZenrirenTransitAccount) Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProjectName(sqlConn, projectName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetListByProjectName")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' The loop returns on the first row read, so when several rows share account and projectName
    ''' only the first in reader order comes back. With no rows the loop never runs and the method
    ''' returns Nothing. Returning inside the Using blocks still disposes the reader and command.
    ''' </summary>
    Public Function GetClassByAccount(ByVal sqlConn As SqlConnection, ByVal account As String, ByVal projName As String) As ClassZenrirenTransitAccount
        Try
            Dim sql = "select * from  ZenrirenTransitAccount where account=@account and projectName=@projectName"
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@account", Trim(account))
                cmd.Parameters.AddWithValue("@projectName", Trim(projName))
                Using r = cmd.ExecuteReader()
                    Do While r.Read()
                        Return GetClassFromReader(r)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetClassByAccount")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as GetClassByAccount but on account alone. When the same account exists under
    ''' several projects, the result is whichever row the reader yields first.
    ''' </summary>
    Public Function GetClassByAccountNotUse(ByVal sqlConn As SqlConnection, ByVal account As String) As ClassZenrirenTransitAccount Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetClassByFlag
        Try
            Dim sql = "select * from  ZenrirenTransitAccount where account=@account"
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@account", Trim(account))
                Using r = cmd.ExecuteReader()
                    Do While r.Read()
                        Return GetClassFromReader(r)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetClassByAccount")
        End Try

        Return Nothing
    End Function


    ''' <summary>
    ''' Opens its own connection for the account-only lookup.
    ''' </summary>
    Public Function GetClassByAccountNotUse(ByVal dbStr As String, ByVal account As String) As ClassZenrirenTransitAccount Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByAccountNotUse(sqlConn, account)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetClassByAccount")
        End Try

        Return Nothing
    End Function


    Public Function GetListByProjectName(ByVal sqlConn As SqlConnection, ByVal projectName As String) As System.Collections.Generic.List(Of ClassZenrirenTransitAccount) Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetListByFlag
        Try
            ' The parameter is wrapped in % on the server side, so an empty or blank projectName
            ' matches every row with a non-null projectName, and % or _ in the input act as LIKE
            ' wildcards. Rows that GetClassFromReader cannot map are skipped, so the list may be
            ' shorter than the row count. No match yields an empty list, and an error yields
            ' Nothing.
            Dim sql = "select * from  ZenrirenTransitAccount where projectName like '%' + @projectName + '%'"
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@projectName", Trim(projectName))
                Using r = cmd.ExecuteReader()
                    Dim list As New List(Of ClassZenrirenTransitAccount)
                    Do While r.Read()
                        Dim transitAccount = GetClassFromReader(r)
                        If transitAccount IsNot Nothing Then
                            list.Add(transitAccount)
                        End If
                    Loop
                    Return list
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetListByProjectName")
        End Try

        Return Nothing
    End Function

    Public Function GetClassBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As ClassZenrirenTransitAccount Implements InterfaceSqlCommon(Of ClassZenrirenTransitAccount).GetClassByFlag
        Try
            ' sn is an Integer, so concatenating it into the SQL text yields a plain number. The
            ' reader comes from the shared SqlGetReader helper with a label, and only its first
            ' row is mapped; no row gives Nothing.
            Dim sql = "select * from  ZenrirenTransitAccount where sn=" & sn
            Using r = SqlGetReader(sqlConn, sql, "GetClassBySn")
                Do While r.Read()
                    Return GetClassFromReader(r)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetClassBySn")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and returns every row with this account across all projects.
    ''' </summary>
    Public Function GetListByAccount(ByVal dbStr As String, ByVal account As String) As List(Of ClassZenrirenTransitAccount)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByAccount(sqlConn, account)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetListByAccount")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Exact, trimmed match on account; unlike GetListByProjectName, no wildcards apply. Unmappable
    ''' rows are skipped, no match gives an empty list, and an error gives Nothing.
    ''' </summary>
    Public Function GetListByAccount(ByVal sqlConn As SqlConnection, ByVal account As String) As List(Of ClassZenrirenTransitAccount)
        Try
            Dim sql = "select * from  ZenrirenTransitAccount where account=@account"
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@account", Trim(account))
                Using r = cmd.ExecuteReader()
                    Dim list As New List(Of ClassZenrirenTransitAccount)
                    Do While r.Read()
                        Dim transitAccount = GetClassFromReader(r)
                        If transitAccount IsNot Nothing Then
                            list.Add(transitAccount)
                        End If
                    Loop
                    Return list
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenTransitAccountManager_ GetListByAccount")
        End Try

        Return Nothing
    End Function
End Class

End Namespace
