' Looks up projects in ZenriRenProject, and creates and looks up accounts in ZenriRenUser. Most
' operations pair a connection-string overload, which opens and disposes its own SqlConnection,
' with one that works on an already open connection. Queries run through SqlGetReader or
' SqlExecuteNonQuery, and each row is mapped by GetProjectFromReader or GetUserFromReader. Unlike
' the carrier lists, the region and project lists give Nothing rather than an empty list when
' nothing matches, so callers must test for Nothing before using Count.
Imports System.Data.SqlClient

Namespace ZenriRen
Partial Public Class ClassZenriRenManager


    ''' <summary>
    ''' Only the open-connection overload exists, so the caller opens and closes the connection.
    ''' </summary>
    Public Function GetRegionList(sqlConn As SqlConnection) As List(Of String)
        Try
            ' len(region)>0 drops NULL and empty regions, and because SQL Server LEN ignores
            ' trailing spaces it drops all-space regions too. distinct yields each remaining
            ' region once.
            Dim sqlstr = "select distinct region from zenrirenproject where len(region)>0"

            Dim ls As New List(Of String)
            Using sdr = SqlGetReader(sqlConn, sqlstr, "GetRegionList")
                Do While sdr.Read
                    ls.Add(sdr.Item("region"))
                Loop
            End Using

            ' No regions gives Nothing, not an empty list.
            If ls.Count > 0 Then
                Return ls
            End If
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetRegionList")
        End Try
        Return Nothing
    End Function

    Public Function GetProjectByProjectNameLike(ByVal projName As String, ByVal dbStr As String, isContainsFinished As Boolean) As List(Of ClassZenriRenProject)
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectByProjectNameLike(projName, sqlConn, isContainsFinished)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNameLike")
        End Try
        Return Nothing
    End Function
    Public Function GetProjectByProjectNameLike(ByVal projName As String, ByVal sqlConn As SqlConnection, isContainsFinished As Boolean) As List(Of ClassZenriRenProject)
        Try
            ' The default query leaves out projects whose status is 已完成. Rows with a NULL status
            ' also fail the <> test and are left out.
            Dim cmdTxt As String = "SELECT *  FROM  ZenriRenProject where project_name like '%" & Replace(Trim(projName), "'", "''") & "%' and  status <> '已完成'"
            ' With isContainsFinished set, the query is replaced by one without the status filter,
            ' so finished projects are included.
            If isContainsFinished = True Then
                cmdTxt = "SELECT *  FROM  ZenriRenProject where project_name like '%" & Replace(Trim(projName), "'", "''") & "%' "
            End If

            Dim ls As New List(Of ClassZenriRenProject)
            Using sdr = SqlGetReader(sqlConn, cmdTxt, "GetProjectByProjectNameLike")
                While sdr.Read
                    Dim item = GetProjectFromReader(sdr)
                    ' Rows the mapper returns as Nothing are skipped.
                    If item IsNot Nothing Then
                        ls.Add(item)
                    End If
                End While
            End Using

            ' No matches gives Nothing, the same as an error.
            If ls.Count > 0 Then
                Return ls
            End If
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNameLike")
        End Try
        Return Nothing
    End Function

    Public Function GetProjectByProjectNameExact(ByVal projName As String, ByVal dbStr As String) As List(Of ClassZenriRenProject)
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectByProjectNameExact(projName, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNameExact")
        End Try
        Return Nothing
    End Function

    Public Function GetProjectByProjectNameExact(ByVal projName As String, ByVal sqlConn As SqlConnection) As List(Of ClassZenriRenProject)
        Try
            ' Exact match on the trimmed name; the result is a list, so every project with that
            ' name is returned.
            Dim cmdTxt As String = "SELECT *  FROM  ZenriRenProject where project_name ='" & Replace(Trim(projName), "'", "''") & "'"

            Dim ls As New List(Of ClassZenriRenProject)
            Using sdr = SqlGetReader(sqlConn, cmdTxt, "GetProjectByProjectNameExact")
                While sdr.Read
                    Dim item = GetProjectFromReader(sdr)
                    If item IsNot Nothing Then
                        ls.Add(item)
                    End If
                End While
            End Using

            If ls.Count > 0 Then
                Return ls
            End If
            Return Nothing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNameExact")
        End Try
        Return Nothing
    End Function

    Public Function GetProjectByProjectNo(ByVal projNo As String, ByVal dbStr As String) As ClassZenriRenProject
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetProjectByProjectNo(projNo, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNo")
        End Try
        Return Nothing
    End Function
    Public Function GetProjectByProjectNo(ByVal projNo As String, ByVal sqlConn As SqlConnection) As ClassZenriRenProject
        Try
            ' Selects exactly the eight columns GetProjectFromReader reads. Unlike the other
            ' lookups, projNo is not trimmed, so surrounding spaces stay part of the compared
            ' value.
            Dim cmdTxt As String = "SELECT sn, project_no, project_name, region, status, person_cn_charge_account, person_cn_charge_name, createTime " & _
            " FROM  ZenriRenProject " & _
            "where project_no='" & Replace(projNo, "'", "''") & "'"

            Using sdr = SqlGetReader(sqlConn, cmdTxt, "GetProjectByProjectNo")
                ' Only the first matching row is mapped; no match gives Nothing.
                While sdr.Read
                    Return GetProjectFromReader(sdr)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectByProjectNo")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps eight columns by name. A missing column, or a value that cannot convert, such as NULL
    ''' into the Int32 sn or the DateTime createTime, throws inside the Try. The exception is logged
    ''' and the method gives Nothing, which the list methods skip.
    ''' </summary>
    Public Function GetProjectFromReader(ByVal r As SqlDataReader) As ClassZenriRenProject
        Try
            Dim o As New ClassZenriRenProject
            With o
                .createTime = r.Item("createTime")
                .person_cn_charge_account = r.Item("person_cn_charge_account")
                .person_cn_charge_name = r.Item("person_cn_charge_name")
                .project_name = r.Item("project_name")
                .project_no = r.Item("project_no")
                .region = r.Item("region")
                .sn = r.Item("sn")
                .status = r.Item("status")
            End With
            Return o
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetProjectFromReader")
        End Try
        Return Nothing
    End Function

    Public Function InsertUser(ByVal user As ClassZenriRenUser, ByVal dbStr As String) As Int32
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertUser(user, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertUser")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Writes account_name, full_name and dept_name, each trimmed and with quotes doubled, plus
    ''' enabled. sn and createDate, which GetUserFromReader reads, are not supplied here.
    ''' </summary>
    Public Function InsertUser(ByVal user As ClassZenriRenUser, ByVal sqlConn As SqlConnection) As Int32
        Try
            Dim cmdTxt As String
            With user
                ' enabled goes in quotes in its string form, untrimmed, leaving conversion to the
                ' column's type to the database.
                cmdTxt = "INSERT INTO ZenriRenUser  (account_name, full_name, dept_name, enabled) " & _
                " VALUES ('" & Replace(Trim(.account_name), "'", "''") & "','" & Replace(Trim(.full_name), "'", "''") & "','" & Replace(Trim(.dept_name), "'", "''") & "','" & .enabled & "')"
            End With

            Return SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertUser")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' 按账号获取用户
    ''' </summary>
    Public Function GetUserByUserName(ByVal projNo As String, ByVal dbStr As String) As ClassZenriRenUser
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                ' The first argument, named projNo, is the account name and is passed on as
                ' userName.
                Return GetUserByUserName(projNo, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserByUserName")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 按账号获取用户
    ''' </summary>
    Public Function GetUserByUserName(ByVal userName As String, ByVal sqlConn As SqlConnection) As ClassZenriRenUser

        Try
            ' Compares account_name with the trimmed name. Only the first row is mapped, and no
            ' match gives Nothing.
            Dim cmdTxt As String = "SELECT *  FROM  ZenriRenUser where account_name='" & Replace(Trim(userName), "'", "''") & "'"

            Using sdr = SqlGetReader(sqlConn, cmdTxt, "GetUserByUserName")
                While sdr.Read
                    Return GetUserFromReader(sdr)
                End While
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserByUserName")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Maps six columns by name; any read or conversion failure is logged and gives Nothing.
    ''' </summary>
    Public Function GetUserFromReader(ByVal r As SqlDataReader) As ClassZenriRenUser
        Try
            Dim o As New ClassZenriRenUser
            With o
                .account_name = r.Item("account_name")
                .createDate = r.Item("createDate")
                .dept_name = r.Item("dept_name")
                .enabled = r.Item("enabled")
                .full_name = r.Item("full_name")
                .sn = r.Item("sn")
            End With
            Return o
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetUserFromReader")
        End Try
        Return Nothing
    End Function

End Class
End Namespace
