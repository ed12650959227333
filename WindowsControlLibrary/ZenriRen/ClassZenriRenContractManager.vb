' Reads and writes ZenriRenContract rows in SQL Server, building each statement as text and
' running it through the SqlGetReader and SqlExecuteNonQuery helpers. Every read funnels through
' GetClassFromReader, which turns one reader row into a ClassZenriRenContract, so all queries must
' return the seven contract columns it reads by name. The status queries join to ZenriRenProject
' and match its status text against enum member names. Failures are never thrown to the caller:
' each method logs the exception as Critical and returns Nothing for reads or -1 for writes, the
' same value a caller sees when nothing was found.
Imports System.Data.SqlClient
Namespace ZenriRen
''' <summary>
''' Data access for ZenriRenContract rows. Most operations come in pairs: one overload takes a
''' connection string and opens and closes its own connection, and the other runs on a connection
''' the caller has already opened and keeps owning.
''' </summary>
Public Class ClassZenriRenContractManager
    Implements InterfaceSqlCommon(Of ClassZenriRenContract)
    '获得未完工的合同的list
    Public Function GetContractListByStatus(dbStr As String) As List(Of ClassZenriRenContract)
        ' A Return inside Using still disposes the connection. This catch mostly sees failures
        ' from the constructor or Open, because the inner overload handles its own query errors.
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetContractListByStatus(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetContractListByStatus")
        End Try
        ' Reached only when creating or opening the connection threw.
        Return Nothing
    End Function
    '获得未完工的合同的list
    Public Function GetContractListByStatus(sqlConn As SqlConnection) As List(Of ClassZenriRenContract)
        Try
            ' Enum.GetName yields the member's declared name as text. The LIKE '%name%' test below
            ' then accepts any status that contains that name anywhere, not only an exact match.
            Dim contractinprj =
                System.Enum.GetName(GetType(EnumZenriRenProjectStatus), EnumZenriRenProjectStatus.在建项目)
            Dim contractinask =
                System.Enum.GetName(GetType(EnumZenriRenProjectStatus), EnumZenriRenProjectStatus.询价中)
            ' The INNER JOIN drops contracts whose project_no has no row in ZenriRenProject. The
            ' same holds for the other status queries.
            Dim strSql As String = "SELECT ZenriRenContract.* FROM  ZenriRenContract INNER JOIN  ZenriRenProject ON " +
                                   "ZenriRenContract.project_no = " & "ZenriRenProject.project_no  WHERE (ZenriRenProject.status LIKE '%" &
                                   contractinprj &
                                   "%') or " & "(ZenriRenProject.status LIKE '%" & contractinask & "%')"
            ' Rows are collected first so that an empty result can be reported as Nothing instead
            ' of an empty list.
            Dim objls As New List(Of ClassZenriRenContract)
            Using sdr = SqlGetReader(sqlConn, strSql, "GetContractListByStatus")
                Dim obj As ClassZenriRenContract
                While sdr.Read
                    ' GetClassFromReader returns Nothing when a row cannot be mapped, so such rows
                    ' are skipped and reading goes on.
                    obj = GetClassFromReader(sdr)
                    If obj IsNot Nothing Then
                        objls.Add(obj)
                    End If
                End While
            End Using
            ' No matching rows gives Nothing, so callers must test for Nothing before iterating.
            ' GetListByProject_no behaves differently.
            If objls.Count > 0 Then
                Return objls
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetContractListByStatus")
            ' A query failure also returns Nothing, so a caller cannot tell an error from an empty
            ' result.
            Return Nothing
        End Try
    End Function
    '获得未完成的合同的list
    Public Function GetContractListUnfinished(dbStr As String) As List(Of ClassZenriRenContract)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetContractListUnfinished(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetContractListUnfinished")
        End Try
        Return Nothing
    End Function
    '获得未完成的合同的list
    Public Function GetContractListUnfinished(sqlConn As SqlConnection) As List(Of ClassZenriRenContract)
        Try
            ' NOT LIKE keeps every project whose status text lacks the completed name. A project
            ' with a NULL status makes the test unknown, so its contracts are left out.
            Dim contractfinished As String = System.Enum.GetName(GetType(EnumZenriRenProjectStatus),
                                               EnumZenriRenProjectStatus.已完成)
            Dim strSql As String = "SELECT ZenriRenContract.* FROM  ZenriRenContract INNER JOIN  ZenriRenProject ON " +
                                   "ZenriRenContract.project_no = " & "ZenriRenProject.project_no  WHERE " &
                                   "(ZenriRenProject.status not LIKE '%" & contractfinished & "%')"
            Dim objls As New List(Of ClassZenriRenContract)
            Using sdr As SqlDataReader = SqlGetReader(sqlConn, strSql, "GetContractListUnfinished")
                Dim obj As ClassZenriRenContract
                While sdr.Read
                    obj = GetClassFromReader(sdr)
                    If obj IsNot Nothing Then
                        objls.Add(obj)
                    End If
                End While
            End Using
            If objls.Count > 0 Then
                Return objls
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetContractListUnfinished")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Filters on a single chosen status, where the parameterless overload accepts either of two
    ''' fixed statuses.
    ''' </summary>
    Public Function GetContractListByStatus(status As EnumZenriRenProjectStatus,
                                            dbStr As String) As List(Of ClassZenriRenContract)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetContractListByStatus(status, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetContractListByStatus")
        End Try
        Return Nothing
    End Function
    Public Function GetContractListByStatus(status As EnumZenriRenProjectStatus,
                                            sqlConn As SqlConnection) As List(Of ClassZenriRenContract)
        Try
            ' For a value that is not a defined member, GetName returns Nothing. VB concatenates
            ' that as an empty string, so the pattern becomes '%%', which matches every non-NULL
            ' status.
            Dim contractStatus As String = System.Enum.GetName(GetType(EnumZenriRenProjectStatus), status)

            Dim strSql As String = "SELECT ZenriRenContract.* FROM  ZenriRenContract INNER JOIN  ZenriRenProject ON " +
                                   "ZenriRenContract.project_no = " & "ZenriRenProject.project_no  WHERE " &
                                   "(ZenriRenProject.status LIKE '%" & contractStatus & "%')"
            Dim objls As New List(Of ClassZenriRenContract)
            Using sdr As SqlDataReader = SqlGetReader(sqlConn, strSql, "GetContractListByStatus")
                Dim obj As ClassZenriRenContract
                While sdr.Read
                    obj = GetClassFromReader(sdr)
                    If obj IsNot Nothing Then
                        objls.Add(obj)
                    End If
                End While
            End Using
            If objls.Count > 0 Then
                Return objls
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetContractListByStatus")
            Return Nothing
        End Try
    End Function


    'Delete
    Public Function Delete(ByVal dbStr As String, t As ClassZenriRenContract) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenContract).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_Delete")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' The key here is project_no plus blade_model, not contractSn, so every row with that pair is
    ''' removed. Each single quote is doubled so the value stays inside the SQL literal: ab'c is
    ''' sent as 'ab''c'. Unlike the other queries, the values are not trimmed.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlConnection, t As ClassZenriRenContract) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenContract).Delete
        Try
            Dim sqlStr As String = "DELETE FROM ZenriRenContract WHERE (project_no = '" & Replace(t.project_no, "'", "''") & "' and blade_model='" & Replace(t.blade_model, "'", "''") & "')"
            ' Passes through the helper's result. The catch below turns any exception into -1.
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_Delete")
        End Try
        Return -1
    End Function
    '获得从SqlDataReader的数据
    Public Function GetClassFromReader(r As SqlDataReader) As ClassZenriRenContract Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetClassFromReader
        Try
            ' Each column is read by name and assigned with late-bound conversion. A missing
            ' column, or a DBNull going into a property that cannot hold it, throws. The catch
            ' then logs and returns Nothing, and the list readers skip that row. Queries using
            ' ZenriRenContract.* supply all seven columns.
            Dim t As New ClassZenriRenContract
            With t
                .contractSn = r("contractSn")
                .project_no = r("project_no")
                .Rcv_Name = r("Rcv_Name")
                .machine_model = r("machine_model")
                .blade_model = r("blade_model")
                .quantity = r("quantity")
                .createDate = r("createDate")
            End With
            ' Only a fully populated object is returned. Any failed field abandons the whole row.
            Return t


        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function
    '获得所有对象的List
    Public Function GetClassListByRcv_Name(ByVal dbStr As String, ByVal Rcv_Name As String) As List(Of ClassZenriRenContract)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassListByRcv_Name(sqlConn, Rcv_Name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassListByRcv_Name")
        End Try
        Return Nothing
    End Function
    '获得所有对象的List
    Public Function GetClassListByRcv_Name(ByVal sqlConn As SqlConnection, ByVal Rcv_Name As String) As List(Of ClassZenriRenContract)
        Try
            ' The name is trimmed, quote-escaped and wrapped in % for a substring match. A % or _
            ' typed inside the name keeps its LIKE meaning. An empty name gives '%%' and returns
            ' every row with a non-NULL Rcv_Name.
            Dim sqlStr As String = "SELECT contractSn, project_no, Rcv_Name, machine_model, blade_model, quantity, createDate  FROM ZenriRenContract WHERE (Rcv_Name  like '%" & Replace(Trim(Rcv_Name), "'", "''") & "%') "
            Dim objls As New List(Of ClassZenriRenContract)
            Using sdr As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassListByRcv_Name")
                Dim obj As ClassZenriRenContract
                While sdr.Read
                    obj = GetClassFromReader(sdr)
                    If obj IsNot Nothing Then
                        objls.Add(obj)
                    End If
                End While
            End Using
            If objls.Count > 0 Then
                Return objls
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassListByRcv_Name")
        End Try
        Return Nothing
    End Function
    '获得一个对象
    Public Function GetClassByRcv_NameBlade_model(ByVal dbStr As String, ByVal Rcv_Name As String, ByVal blade_model As String) As ClassZenriRenContract
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByRcv_NameBlade_model(sqlConn, Rcv_Name, blade_model)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByRcv_NameBlade_model")
        End Try
        Return Nothing
    End Function
    '获得一个对象
    Public Function GetClassByRcv_NameBlade_model(ByVal sqlConn As SqlConnection, ByVal Rcv_Name As String, ByVal blade_model As String) As ClassZenriRenContract
        Try
            ' Both values are trimmed before comparison, so surrounding spaces in the arguments do
            ' not affect the match.
            Dim sqlStr As String = "SELECT contractSn, project_no, Rcv_Name, machine_model, blade_model, quantity, createDate  FROM ZenriRenContract WHERE (Rcv_Name = '" & Replace(Trim(Rcv_Name), "'", "''") & "') AND (blade_model = '" & Replace(Trim(blade_model), "'", "''") & "')"
            Using sdr As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassByProject_noBlade_model")
                ' Only the first row is mapped. With no ORDER BY, which row comes first among
                ' duplicates is up to SQL Server.
                If sdr.Read Then
                    Return GetClassFromReader(sdr)
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByRcv_NameBlade_model")
        End Try
        Return Nothing
    End Function
    '获得所有对象的List
    Public Function GetListByProject_no(ByVal dbStr As String, ByVal project_no As String) As List(Of ClassZenriRenContract)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByProject_no(sqlConn, project_no)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByProject_no")
        End Try
        Return Nothing
    End Function
    '获得所有对象的List
    Public Function GetListByProject_no(ByVal sqlConn As SqlConnection, ByVal project_no As String) As List(Of ClassZenriRenContract)
        ' Unlike the other list readers, this one returns an empty list when the project has no
        ' contracts. Nothing means only that an exception occurred.
        Try
            Dim sqlStr As String = "SELECT contractSn, project_no, Rcv_Name, machine_model, blade_model, quantity, createDate " & _
        " FROM ZenriRenContract WHERE (project_no = '" & Replace(Trim(project_no), "'", "''") & "') "
            Dim objls As New List(Of ClassZenriRenContract)
            Using sdr As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetListByProject_no")
                Dim obj As ClassZenriRenContract
                While sdr.Read
                    obj = GetClassFromReader(sdr)
                    If obj IsNot Nothing Then
                        objls.Add(obj)
                    End If
                End While
            End Using
            Return objls
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByProject_no")
        End Try
        Return Nothing
    End Function
    '获得一个对象
    Public Function GetClassByProject_noBlade_model(ByVal dbStr As String, ByVal project_no As String, ByVal blade_model As String, Optional machine_model As String = "") As ClassZenriRenContract
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByProject_noBlade_model(sqlConn, project_no, blade_model, machine_model)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByProject_noBlade_model")
        End Try
        Return Nothing
    End Function
    '获得一个对象
    Public Function GetClassByProject_noBlade_model(ByVal sqlConn As SqlConnection, ByVal project_no As String, ByVal blade_model As String, Optional machine_model As String = "") As ClassZenriRenContract
        Try
            Dim sqlStr As String = "SELECT contractSn, project_no, Rcv_Name, machine_model, blade_model, quantity, createDate  FROM ZenriRenContract WHERE (project_no = '" & Replace(Trim(project_no), "'", "''") & "') AND (blade_model = '" & Replace(Trim(blade_model), "'", "''") & "')"
            ' Passing Nothing for machine_model makes Length throw. That is caught below and the
            ' method returns Nothing.
            If machine_model.Length > 0 Then
                ' The length is tested before trimming. A value of two spaces takes this branch,
                ' then trims to '', so only rows with an empty machine_model match.
                sqlStr = "SELECT contractSn, project_no, Rcv_Name, machine_model, blade_model, quantity, createDate  FROM ZenriRenContract WHERE (project_no = '" & Replace(Trim(project_no), "'", "''") & "') AND (blade_model = '" & Replace(Trim(blade_model), "'", "''") & "') and (machine_model='" & Replace(Trim(machine_model), "'", "''") & "')"
            End If
            Using sdr As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassByProject_noBlade_model")
                ' The first row wins when the key pair has several rows.
                If sdr.Read Then
                    Return GetClassFromReader(sdr)
                End If
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByProject_noBlade_model")
        End Try
        Return Nothing
    End Function
    '获得一个对象
    Public Function GetClassByContractSn(ByVal dbStr As String, ByVal contractSn As Integer) As ClassZenriRenContract Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetClassByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByContractSn(sqlConn, contractSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByContractSn")
        End Try
        Return Nothing
    End Function
    '获得一个对象
    Public Function GetClassByContractSn(ByVal sqlConn As SqlConnection, ByVal contractSn As Integer) As ClassZenriRenContract Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetClassByFlag
        Try
            ' contractSn is an Integer, so it is appended without quotes or escaping.
            Dim sqlStr As String = "SELECT contractSn, project_no, Rcv_Name, machine_model, blade_model, quantity, createDate  FROM ZenriRenContract WHERE contractSn=" & contractSn
            Using sdr As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetClassByContractSn")
                ' Returning inside the loop makes it act like a single If: at most the first row
                ' is mapped.
                While sdr.Read
                    Return GetClassFromReader(sdr)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByContractSn")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing for any flag without touching the database.
    ''' </summary>
    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassZenriRenContract Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetClassByFlag
        Return Nothing
    End Function
    Public Function GetClassByFlag(sqlConn As SqlConnection, flag As String) As ClassZenriRenContract Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for any flag. List lookups go through the named methods above.
    ''' </summary>
    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassZenriRenContract) Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlConn As SqlConnection, flag As String) As List(Of ClassZenriRenContract) Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetListByFlag
        Return Nothing
    End Function
    'insert
    Public Function Insert(ByVal dbStr As String, t As ClassZenriRenContract) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenContract).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlConn As SqlConnection, t As ClassZenriRenContract) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenContract).Insert
        Try
            With t
                ' contractSn and createDate are not in the column list, so their stored values
                ' come from the table definition. quantity is appended unquoted as a number, and
                ' the four text fields are trimmed and quote-escaped.
                Dim sqlStr As String = "INSERT INTO ZenriRenContract " & _
                 " ( project_no, Rcv_Name, machine_model, blade_model, quantity) " & _
                  "VALUES ('" & Replace(Trim(.project_no), "'", "''") & "','" & Replace(Trim(.Rcv_Name), "'", "''") & "','" & Replace(Trim(.machine_model), "'", "''") & "','" & Replace(Trim(.blade_model), "'", "''") & "'," & .quantity & ")"
                Return SqlExecuteNonQuery(sqlConn, sqlStr)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_Insert")
        End Try
        Return -1
    End Function
    'Update
    Public Function Update(ByVal dbStr As String, t As ClassZenriRenContract) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenContract).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateByContractSn(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_UpdateByContractSn")
        End Try
        Return -1
    End Function
    Public Function UpdateByContractSn(sqlConn As SqlConnection, t As ClassZenriRenContract) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenContract).Update
        Try
            With t
                ' Overwrites project_no, Rcv_Name, machine_model, blade_model and quantity of the
                ' row whose contractSn matches t.contractSn. createDate is left unchanged, unlike
                ' UpdateByProjectNoBladeModel.
                Dim sqlstr As String = "UPDATE ZenriRenContract SET project_no ='" & Replace(Trim(t.project_no), "'", "''") & _
                "', Rcv_Name ='" & Replace(Trim(t.Rcv_Name), "'", "''") & "', machine_model ='" & Replace(Trim(t.machine_model), "'", "''") & _
                "', blade_model ='" & Replace(Trim(t.blade_model), "'", "''") & "', quantity =" & t.quantity & " " & _
                " where contractSn=" & .contractSn
                Return SqlExecuteNonQuery(sqlConn, sqlstr)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Matches rows by project_no, blade_model and machine_model instead of contractSn.
    ''' </summary>
    Public Function UpdateByProjectNoBladeModel(ByVal dbStr As String, t As ClassZenriRenContract) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateByProjectNoBladeModel(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_UpdateByProjectNoBladeModel")
        End Try
        Return -1
    End Function
    Public Function UpdateByProjectNoBladeModel(sqlConn As SqlConnection, t As ClassZenriRenContract) As Integer
        Try
            With t
                ' machine_model appears in both SET and WHERE with the same value, so it can never
                ' change here. Only Rcv_Name, quantity and createDate change on matching rows.
                ' createDate is stamped from this machine's clock through ToSqlDateText(Now).
                ' Every row that shares the three-field key is updated.
                Dim sqlstr As String = "UPDATE ZenriRenContract SET  Rcv_Name ='" & Replace(Trim(t.Rcv_Name), "'", "''") & _
                         "', machine_model ='" & Replace(Trim(t.machine_model), "'", "''") & "',  quantity =" & t.quantity & _
                         " ,createDate='" & ToSqlDateText(Now) & _
                         "' where project_no ='" & Replace(Trim(t.project_no), "'", "''") & _
                         "' and blade_model ='" & Replace(Trim(t.blade_model), "'", "''") & "' and machine_model= '" & Replace(Trim(t.machine_model), "'", "''") & "'"
                Return SqlExecuteNonQuery(sqlConn, sqlstr)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_UpdateByProjectNoBladeModel")
        End Try
        Return -1
    End Function

    '根据索引删除对象
    Public Function DeleteByFlag(ByVal dbStr As String, contractSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenContract).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteByFlag(sqlConn, contractSn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_DeleteByFlag")
        End Try
        Return -1
    End Function
    '根据索引删除对象
    Public Function DeleteByFlag(ByVal sqlConn As SqlConnection, contractSn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenriRenContract).DeleteByFlag
        Try
            ' Removes at most the rows carrying this contractSn. Whatever the helper returns for
            ' zero affected rows is passed back unchanged.
            Dim sqlStr As String = "DELETE FROM ZenriRenContract WHERE contractSn = " & contractSn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenContractManager_DeleteByFlag")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' An Integer-flag variant registered against the interface's GetListByFlag. It returns Nothing
    ''' for every input, as do the String-flag versions.
    ''' </summary>
    Public Function GetListByFlag1(ByVal dbStr As String, flag As Integer) As List(Of ClassZenriRenContract) Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetListByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Same as the connection-string form: the open connection is neither used nor closed.
    ''' </summary>
    Public Function GetListByFlag1(ByVal sqlConn As SqlConnection, flag As Integer) As List(Of ClassZenriRenContract) Implements InterfaceSqlCommon(Of ClassZenriRenContract).GetListByFlag
        Return Nothing
    End Function
End Class
End Namespace
