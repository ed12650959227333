' Reads and writes rows of the ZenrirenCategoryType table and defines the row class
' ClassZenrirenCategoryType. Each public operation has a connection-string overload that opens a
' connection and hands it to the SqlConnection overload. That overload builds the SQL text by
' string concatenation and runs it through SqlExecuteNonQuery or SqlGetReader. Every exception is
' logged at Critical severity and turned into -1 for writes or Nothing for reads, so callers must
' check those values instead of catching. Rows are found by category_type for Delete and lookup,
' and by sn for DeleteBySn and Update.
Imports System.Data.SqlClient
Imports WindowsControlLibrary.ZenriRen

Namespace ZenriRen
Public Class ClassZenrirenCategoryTypeManager

    Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType)


#Region "派生类的函数"


    ''' <summary>
    ''' The Using block closes the connection even though the result is returned from inside it. A
    ''' failure while opening is caught here, and a failure in the inner overload is caught there,
    ''' so -1 can come from either level.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassZenrirenCategoryType) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).Delete
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Matches on category_type, not sn, so every row sharing that type number is removed. For
    ''' example, category_type 3 gives "delete from ZenrirenCategoryType where category_type=3". The
    ''' return value is whatever SqlExecuteNonQuery reports, or -1 on an exception.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenrirenCategoryType) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).Delete
        Try
            Dim nonSql As String = "delete from ZenrirenCategoryType where category_type" & "=" & t.category_type
            Return SqlExecuteNonQuery(sqlConn, nonSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Implements the interface's DeleteByFlag by treating the integer as an sn. Unlike Delete, at
    ''' most the rows with that sn are removed.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).DeleteByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ DeleteBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' With sn 7, the statement becomes "delete from ZenrirenCategoryType where sn=7". The integer
    ''' is concatenated directly into the statement.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlConn As SqlClient.SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).DeleteByFlag
        Try
            Dim nonSql As String = "delete from ZenrirenCategoryType where sn" & "=" & sn
            Return SqlExecuteNonQuery(sqlConn, nonSql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ DeleteBySn")
        End Try
        Return -1
    End Function



    ''' <summary>
    ''' Opens its own connection and delegates to GetClassByCategory_type. Nothing means either no
    ''' match or a logged failure, and callers cannot tell which.
    ''' </summary>
    Public Function GetClassByFlag(ByVal dbStr As String, ByVal category_type As Integer) As ClassZenrirenCategoryType Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByCategory_type(sqlConn, category_type)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ GetClassByCategory_type")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassZenrirenCategoryType Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ GetClassByFlagNotUse")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the first row read is used: the Return inside the loop leaves after one record and
    ''' disposes the reader on the way out. If no row matches, the loop body never runs and Nothing
    ''' is returned. Nothing is also returned when GetClassFromReader itself fails.
    ''' </summary>
    Public Function GetClassByCategory_type(ByVal sqlConn As SqlClient.SqlConnection, ByVal category_type As Integer) As ClassZenrirenCategoryType Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetClassByFlag

        Try
            Dim sql = "select * from zenrirencategorytype where category_type" & "=" & category_type
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sql, "GetClassByCategory_type")
                While r.Read()
                    Return GetClassFromReader(r)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ GetClassByCategory_type")
        End Try
        Return Nothing
    End Function


    Public Function GetClassByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As ClassZenrirenCategoryType Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetClassByFlag


        Return Nothing

    End Function


    ''' <summary>
    ''' Columns are read by name, so the query must return category_des, category_type and sn. The
    ''' description is trimmed. Any conversion error is logged and yields Nothing rather than a
    ''' partly filled object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassZenrirenCategoryType Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetClassFromReader
        Try
            Dim categoryType As New ClassZenrirenCategoryType
            With categoryType
                .category_des = Trim(r.Item("category_des"))
                .category_type = r.Item("category_type")
                .sn = r.Item("sn")
            End With

            Return categoryType
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ GetClassFromReader")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassZenrirenCategoryType) Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As List(Of ClassZenrirenCategoryType) Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ GetListByFlagNotUse")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As List(Of ClassZenrirenCategoryType) Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetListByFlag

        Return Nothing
    End Function


    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As List(Of ClassZenrirenCategoryType) Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).GetListByFlag

        Return Nothing
    End Function


    ''' <summary>
    ''' Same open-then-delegate pattern as Delete, returning -1 if the connection cannot be opened.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassZenrirenCategoryType) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Only category_type and category_des are written, and sn is not part of the insert. The
    ''' description is trimmed, and each single quote in it is doubled to stay inside the SQL
    ''' literal. For example, type 2 with description " a'b " produces VALUES (2,'a''b').
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenrirenCategoryType) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).Insert
        Try
            With t
                Dim nonSql As String = _
            "INSERT INTO ZenrirenCategoryType " & _
            "   (category_type, category_des) " & _
            " VALUES " & _
            "    (" & .category_type & _
            ",'" & Replace(Trim(.category_des), "'", "''") & "')"
                Return SqlExecuteNonQuery(sqlConn, nonSql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection and delegates to the SqlConnection overload, returning -1 on failure.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassZenrirenCategoryType) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).Update
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The row is chosen by t.sn, and both category_type and category_des are overwritten. For
    ''' example, sn 5, type 4 and description "x" give "SET category_type =4, category_des ='x'
    ''' where sn=5". If no row has that sn, nothing is changed.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassZenrirenCategoryType) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenCategoryType).Update
        Try
            With t
                Dim nonSql As String = _
            "UPDATE " & _
            "   ZenrirenCategoryType " & _
            " SET " & _
            " category_type =" & .category_type & "," & _
            " category_des ='" & Replace(Trim(.category_des), "'", "''") & "'" & _
            "" & " where sn" & "=" & t.sn
                Return SqlExecuteNonQuery(sqlConn, nonSql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenCategoryTypeManager _ Update")
        End Try
        Return -1
    End Function


#End Region

End Class
''' <summary>
''' Holds one row of ZenrirenCategoryType. The manager fills it from a reader and reads its
''' properties when building SQL.
''' </summary>
Public Class ClassZenrirenCategoryType
    Public Property sn As Integer


    Public Property category_des As String
    Public Property category_type As Integer

    ''' <summary>
    ''' Copies the name and type from a ClassZenriRenCategory, so gwc must not be Nothing. The
    ''' method always returns True.
    ''' </summary>
    Public Function FromZenriRenCategory(ByVal gwc As ClassZenriRenCategory) As Boolean
        With Me
            .category_des = gwc.category_name
            .category_type = gwc.category_Type
            ' When the type number is a defined member of EnumZenriRenCategoryType, the member
            ' name replaces category_name as the description; otherwise category_name is kept. The
            ' sn is left unchanged.
            If [Enum].IsDefined(GetType(EnumZenriRenCategoryType), .category_type) Then
                .category_des = [Enum].GetName(GetType(EnumZenriRenCategoryType), .category_type)
            End If
        End With
        Return True
    End Function

End Class
End Namespace
