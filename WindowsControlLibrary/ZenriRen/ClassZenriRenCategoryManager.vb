' Reads and writes rows of the ZenrirenCategory table by building SQL text through string
' concatenation and running it with the ModuleSql helpers, and keeps an in-memory list of
' categories for lookup by goods code. Most operations come in pairs: the overload taking a
' connection string opens its own SqlConnection, calls the SqlConnection overload, and disposes
' the connection afterwards. Every list query goes through GetCategoryListCommon, which turns each
' row into an object with GetSendCategoryFromReader. InitCategory must run first, because it fills
' the cached list, stores the connection string and starts the daily timer whose handler reloads
' the list with that string.
Imports System.Data.SqlClient
Imports WindowsControlLibrary.ModuleSql
Imports System.Web


Namespace ZenriRen

Public Class ClassZenriRenCategoryManager

    ''' <summary>
    ''' Stays empty until InitCategory succeeds; the timer handler is its only reader, so a reload
    ''' before then has no database to reach.
    ''' </summary>
    Private _databaseConnectStr As String = ""
    ''' <summary>
    ''' Elapsed is handled by categoryInitTimer_Elapsed; with no SynchronizingObject set,
    ''' System.Timers.Timer raises it on a thread-pool thread, so a reload can run alongside
    ''' GetCategoryByCode.
    ''' </summary>
    Private WithEvents categoryInitTimer As New Timers.Timer
    ''' <summary>
    ''' Can become Nothing, because GetCategoryListCommon returns Nothing both when no rows match
    ''' and when a query fails.
    ''' </summary>
    Private categoryList As New List(Of ClassZenriRenCategory)

    ''' <summary>
    ''' Doubles each apostrophe so the text can sit inside a single-quoted SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Linear scan of the cached list, matching on goods_code rather than category_code. With
    ''' duplicate codes the first entry in cache order (category_code order from the load) wins; an
    ''' uncached or unmatched code gives Nothing.
    ''' </summary>
    Public Function GetCategoryByCode(ByVal code As String) As ClassZenriRenCategory
        If Me.categoryList Is Nothing Then
            Return Nothing
        End If
        For Each selectedCategory As ClassZenriRenCategory In Me.categoryList
            If selectedCategory.goods_code = code Then
                Return selectedCategory
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' An empty code turns into LIKE '%%', which loads every non-deleted row with a non-null
    ''' category_code. That query logs its own errors and returns Nothing, so True can come back
    ''' while the cache is Nothing.
    ''' </summary>
    Public Function InitCategory(ByVal sqlConn As SqlConnection, ByVal dbStr As String) As Boolean
        Try
            categoryList = Me.GetListByCategory_code(sqlConn, "")
            With Me.categoryInitTimer
                ' 86400000 ms = 1000 × 60 × 60 × 24, so the cache reloads once every 24 hours.
                .Interval = 86400000
                .Start()
            End With
            Me._databaseConnectStr = dbStr
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InitCategory")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' On any failure the catch only logs, so the function falls through and returns 0, the Integer
    ''' default.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal sc As ClassZenriRenCategory) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.Update(sqlconn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategoryManager_Update")
        End Try
    End Function

    ''' <summary>
    ''' Rewrites every column of the row whose id equals sc.id and stamps createDate with the
    ''' current time, ignoring sc.createDate. Booleans are concatenated as True or False inside
    ''' quotes, which SQL Server converts to bit, while category_Type and id go in unquoted as
    ''' numbers. The goods fields are escaped but not trimmed.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal sc As ClassZenriRenCategory) As Integer
        Try
            Dim cmdTxt = "UPDATE ZenriRenCategory SET  category_code =" & "'" & SqlText(Trim(sc.category_code)) & "'" _
            & ",category_description=" & "'" & SqlText(Trim(sc.category_description)) & "'" _
            & ",category_Type=" & sc.category_Type _
            & " ,machine_model=" & "'" & SqlText(Trim(sc.machine_model)) & "'" _
            & " ,blade_model=" & "'" & SqlText(Trim(sc.blade_model)) & "'" _
            & ",isEnable=" & "'" & sc.isEnable & "'" _
            & " ,goods_id=" & "'" & SqlText(sc.goods_id) & "'" _
            & ", goods_code=" & "'" & SqlText(sc.goods_code) & "'" _
            & ", goods_description=" & "'" & SqlText(sc.goods_description) & "'" _
            & ", createDate=" & "'" & ToSqlDateText(Now()) & "'" _
            & ", deleted=" & "'" & sc.deleted & "'" _
            & ",category_name=" & "'" & SqlText(Trim(sc.category_name)) & "'" _
            & " where id =" & sc.id _
             & ""
            ' Returns whatever ModuleSql.SqlExecuteNonQuery reports; after a caught error the
            ' result is 0.
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
         Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategoryManager_Update")
        End Try
    End Function
    Public Function Delete(ByVal dbStr As String, ByVal sc As ClassZenriRenCategory) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.Delete(sqlconn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_Delete")
        End Try
    End Function

    ''' <summary>
    ''' Removes the row outright by id, whereas the list queries only filter out rows whose deleted
    ''' flag is 1.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal sc As ClassZenriRenCategory) As Integer
        Try
            Dim cmdTxt = "delete from  ZenrirenCategory where id=" & sc.id & ""
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_Delete")
        End Try
    End Function
    Public Function Write(ByVal dbStr As String, ByVal sc As ClassZenriRenCategory) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.Write(sqlconn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_Write")
        End Try
    End Function

    ''' <summary>
    ''' Inserts with the caller's own id and category_id, so both must be chosen before the call.
    ''' Int drops any fractional part of category_id, e.g. 12.7 becomes 12. createDate is not in the
    ''' column list, so its value comes from the table definition.
    ''' </summary>
    Public Function Write(ByVal sqlConn As SqlConnection, ByVal sc As ClassZenriRenCategory) As Integer
        Try
            Dim cmdTxt = "INSERT INTO ZenrirenCategory" & " " _
            & " (category_description, category_id, category_code, category_Type , blade_model ,machine_model ,isEnable , goods_code, goods_description" _
            & ",goods_id, " _
            & " deleted, id, category_name) VALUES ('" & SqlText(Trim(sc.category_description)) & "'," _
            & Int(sc.category_id) & ",'" _
            & SqlText(Trim(sc.category_code)) & "'," _
            & sc.category_Type & ",'" _
            & SqlText(sc.blade_model) & "','" _
            & SqlText(sc.machine_model) & "', '" _
            & sc.isEnable & "', '" _
            & SqlText(sc.goods_code) & "', '" _
            & SqlText(sc.goods_description) & "', '" _
            & SqlText(sc.goods_id) & "' ,'" _
            & sc.deleted & "'," _
            & sc.id & ",'" _
            & SqlText(Trim(sc.category_name)) & "')"

            Return ModuleSql.SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_Write")
        End Try

    End Function

    Public Function GetList(ByVal dbStr As String) As List(Of ClassZenriRenCategory)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.GetList(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_GetList")
        End Try
    End Function

    ''' <summary>
    ''' Returns every row not flagged deleted; with no ORDER BY the row order is left to the server.
    ''' </summary>
    Public Function GetList(ByVal sqlConn As SqlConnection) As List(Of ClassZenriRenCategory)
        Try
            Dim cmdTxt = "select * from ZenrirenCategory where deleted<>1"
            Return Me.GetCategoryListCommon(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCategory_GetList")
        End Try
    End Function
    Public Function GetListByCategoryid(ByVal sqlConn As SqlConnection, ByVal category_id As Integer) As List(Of ClassZenriRenCategory)
        Try
            ' The id is numeric, so it is written unquoted; the deleted filter still applies.
            Dim cmdTxt = "select * from ZenrirenCategory where category_id =" & Trim(CStr(category_id)) & " and deleted<>1"
            Return Me.GetCategoryListCommon(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_id")
        End Try
    End Function
    Public Function GetListByCategoryid(ByVal dbStr As String, ByVal category_id As Integer) As List(Of ClassZenriRenCategory)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.GetListByCategoryid(sqlconn, category_id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategoryid")
        End Try
    End Function
    Public Function GetListByid(ByVal dbStr As String, ByVal id As Integer, ByVal goods_id As String) As List(Of ClassZenriRenCategory)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.GetListByid(sqlconn, id, goods_id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByid")
        End Try
    End Function

    Public Function GetListByid(ByVal sqlConn As SqlConnection, ByVal id As Integer, ByVal goods_id As String) As List(Of ClassZenriRenCategory)
        Try
            ' Both id and the trimmed goods_id must match, so a correct id with a different
            ' goods_id gives Nothing.
            Dim cmdTxt = "select * from ZenrirenCategory where id =" & id & " and deleted<>1 and goods_id='" & SqlText(Trim(goods_id)) & "'"
            Return Me.GetCategoryListCommon(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByid")
        End Try
    End Function


    Public Function GetListMaxCategoryID(ByVal dbStr As String) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.GetListMaxCategoryID(sqlconn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListMaxCategoryID")
        End Try
    End Function
    ''' <summary>
    ''' The maximum covers rows flagged deleted as well. If the scalar cannot be converted to
    ''' Integer, the catch logs it and 0 is returned.
    ''' </summary>
    Public Function GetListMaxCategoryID(ByVal sqlConn As SqlConnection) As Integer
        Try
            Dim cmdTxt = "select max( category_id) from ZenrirenCategory"
            Return CInt(ModuleSql.SqlGetExecuteScalar(sqlConn, cmdTxt))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListMaxCategoryID")
        End Try
    End Function
    Public Function GetListByCategory_code(ByVal dbStr As String, ByVal category_code As String) As List(Of ClassZenriRenCategory)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.GetListByCategory_code(sqlconn, category_code)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_code")
        End Try
    End Function

    Public Function GetListByCategory_code(ByVal sqlConn As SqlConnection, ByVal category_code As String) As List(Of ClassZenriRenCategory)
        Try
            ' Substring match ordered by category_code. Only apostrophes are escaped, so a % or _
            ' in the input still acts as a LIKE wildcard.
            Dim cmdTxt = "select * from ZenrirenCategory where category_code like '%" & SqlText(Trim(category_code)) & "%' and deleted<>1 order by category_code"
            Return Me.GetCategoryListCommon(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_code")
        End Try
    End Function
    Public Function GetListByCategory_desc(ByVal dbStr As String, ByVal category_desc As String) As List(Of ClassZenriRenCategory)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.GetListByCategory_desc(sqlconn, category_desc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_desc")
        End Try
    End Function

    Public Function GetListByCategory_desc(ByVal sqlConn As SqlConnection, ByVal category_desc As String) As List(Of ClassZenriRenCategory)
        Try
            ' Same substring rules as the code search, applied to category_description and ordered
            ' by it.
            Dim cmdTxt = "select * from ZenrirenCategory where category_description like '%" & SqlText(Trim(category_desc)) & "%' and deleted<>1 order by category_description"
            Return Me.GetCategoryListCommon(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCategory_desc")
        End Try
    End Function

    ''' <summary>
    ''' Shared by every list query. It returns Nothing rather than an empty list when no rows come
    ''' back, so callers must check for Nothing before using Count or For Each.
    ''' </summary>
    Public Function GetCategoryListCommon(ByVal sqlConn As SqlConnection, ByVal cmdTxt As String) As List(Of ClassZenriRenCategory)
        Try
            Dim scList As New List(Of ClassZenriRenCategory)
            Using sdr As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, cmdTxt, "GetCategoryListCommon")
                While sdr.Read()
                    Dim sc As ClassZenriRenCategory = Me.GetSendCategoryFromReader(sdr)
                    ' A row whose conversion failed comes back as Nothing and is dropped, while
                    ' the rows around it are kept.
                    If Not sc Is Nothing Then
                        scList.Add(sc)
                    End If
                End While
            End Using

            If scList.Count > 0 Then
                Return scList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCategoryListCommon")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one reader row by column name. A NULL in any of these columns makes the matching CStr,
    ''' CDate, CInt or CBool throw, so the row is logged and Nothing is returned.
    ''' </summary>
    Public Function GetSendCategoryFromReader(ByVal r As SqlDataReader) As ClassZenriRenCategory
        Try
            Dim sc As New ClassZenriRenCategory
            With sc
                .createDate = CDate(r("createDate"))
                .category_code = CStr(r("category_code"))
                .category_description = CStr(r("category_description"))
                ' The value goes through Int and then CStr, e.g. a stored 5 becomes the string
                ' "5".
                .category_id = CStr(Int(r("category_id")))
                .category_Type = CInt(r("category_Type"))
                .blade_model = CStr(r("blade_model"))
                .machine_model = CStr(r("machine_model"))
                .isEnable = CBool(r("isEnable"))
                .goods_code = CStr(r("goods_code"))
                .goods_description = CStr(r("goods_description"))
                .goods_id = CStr(r("goods_id"))
                .deleted = CBool(r("deleted"))
                .id = CInt(r("id"))
                .category_name = CStr(r("category_name"))
            End With

            Return sc

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendCategoryFromReader")
        End Try
    End Function

    ''' <summary>
    ''' Replaces the whole cached list with a fresh load through the stored connection string.
    ''' Lookups therefore see either the old list or the new one, and the cache is Nothing if the
    ''' reload finds no rows or fails.
    ''' </summary>
    Private Sub categoryInitTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles categoryInitTimer.Elapsed
        categoryList = Me.GetListByCategory_code(_databaseConnectStr, "")
    End Sub
End Class

End Namespace
