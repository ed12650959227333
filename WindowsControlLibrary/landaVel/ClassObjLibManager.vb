Imports System.Data.SqlClient

Namespace landaVel
''' <summary>
''' Create, update, delete and queries for the ly_ObjLib table. Each method takes its connection
''' string in dbStr.
''' </summary>
Public Class ClassObjLibManager
#Region "单位库的CRUD函数"
    ''' <summary>
    ''' Returns the number of rows affected, or -1 after a logged exception. Only Sn is used.
    ''' </summary>
    Public Function Ly_DeleteTypeCodeBySn(ByVal dbStr As String, ByVal ctc As ClassObjLib) As Integer
        Try
            With ctc
                ' Every row whose sn equals ctc.Sn is deleted, and the count from
                ' SqlExecuteNonQuery is returned as is.
                Dim commandText As String = "delete from  ly_ObjLib WHERE sn = " & .Sn
                Return SqlExecuteNonQuery(dbStr, commandText)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_DeleteTypeCodeBySn")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the number of rows updated, or -1 after a logged exception. CreateDate is not
    ''' written, so it keeps its stored value.
    ''' </summary>
    Public Function Ly_ModifyTypeCodeBySn(ByVal dbStr As String, ByVal ctc As ClassObjLib) As Integer
        Try
            With ctc
                ' Integer fields are joined into the command text. The four string fields are
                ' bound as parameters by ExecuteObjLibCommand. Every row with this Sn is updated.
                Dim commandText As String = "UPDATE ly_ObjLib SET  objCode =@objCode, objName =@objName, objLatinName =@objLatinName, upLevelId =" & .UpLevelId & ", localLevel =" & .LocalLevel & ", memo =@memo, types =" & .Types & " WHERE sn = " & .Sn
                ' ExecuteObjLibCommand has no Catch of its own, so any error it raises ends up in
                ' the Catch below and turns into -1.
                Return ExecuteObjLibCommand(dbStr, commandText, ctc)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_ModifyTypeCodeBySn")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Returns the number of rows inserted, or -1 after a logged exception. The new row's Sn is not
    ''' read back into ctc.
    ''' </summary>
    Public Function Ly_AddObjLib(ByVal dbStr As String, ByVal ctc As ClassObjLib) As Integer
        Try
            With ctc
                ' Sn and CreateDate are not supplied here.
                Dim commandText As String = "INSERT INTO ly_ObjLib (objCode, objName, objLatinName, upLevelId, localLevel,  memo, types) VALUES (@objCode,@objName,@objLatinName," & .UpLevelId & "," & .LocalLevel & ",@memo," & .Types & ")"

                Return ExecuteObjLibCommand(dbStr, commandText, ctc)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_AddObjLib")
        End Try
        Return -1
    End Function

    Private Function ExecuteObjLibCommand(ByVal dbStr As String, ByVal commandText As String, ByVal ctc As ClassObjLib) As Integer
        Using cn As New SqlConnection(dbStr)
            cn.Open()
            Using cm As New SqlCommand(commandText, cn)
                ' A property that is Nothing is sent as an empty string, so the column gets ""
                ' rather than NULL.
                cm.Parameters.AddWithValue("@objCode", If(ctc.ObjCode, String.Empty))
                cm.Parameters.AddWithValue("@objName", If(ctc.ObjName, String.Empty))
                cm.Parameters.AddWithValue("@objLatinName", If(ctc.ObjLatinName, String.Empty))
                cm.Parameters.AddWithValue("@memo", If(ctc.Memo, String.Empty))
                ' The Using blocks close the command and the connection even when ExecuteNonQuery
                ' throws.
                Return cm.ExecuteNonQuery
            End Using
        End Using
    End Function

#End Region
#Region "单位库的所有查询"


    Public Function Ly_GetAllSubCodesByTypeSn(ByVal dbStr As String, ByVal subTypeSn As Integer) As List(Of ClassObjLib)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                Using cm = cn.CreateCommand
                    With cm
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "Ly_GetAllSubObjLibByTypeSn"

                        .Parameters.AddWithValue("@sn", subTypeSn)
                        ' The whole list is built before Return, so it stays usable after the
                        ' reader and the connection are closed.
                        Using r = .ExecuteReader
                            Return GetListClassObjLibFromReader(r)
                        End Using
                    End With
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Ly_GetAllSubCodesByTypeSn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives the same result shape as Ly_GetAllSubCodesByTypeSn: a list, possibly empty, or Nothing
    ''' on error.
    ''' </summary>
    Public Function GetAllTypesByTypeCode(ByVal dbStr As String, ByVal typeCode As Integer) As List(Of ClassObjLib)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                ' typeCode is matched against the types column.
                Dim commandText As String = "select * from ly_ObjLib where types=" & typeCode
                Using cm = New SqlCommand(commandText, cn)
                    Using r = cm.ExecuteReader
                        Return GetListClassObjLibFromReader(r)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllTypesByTypeCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the rows whose upLevelId equals uplevel, which are the direct children of that
    ''' parent row only.
    ''' </summary>
    Public Function GetAllTypesByUplevel(ByVal dbStr As String, ByVal uplevel As Integer) As List(Of ClassObjLib)
        Try
            Using cn As New SqlConnection(dbStr)
                cn.Open()
                Dim commandText As String = "select * from ly_ObjLib where upLevelId=" & uplevel
                Using cm = New SqlCommand(commandText, cn)
                    Using r = cm.ExecuteReader
                        Return GetListClassObjLibFromReader(r)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllTypesByUplevel")
        End Try
        Return Nothing
    End Function
#Region "从SqlDataReader里读取"
    ''' <summary>
    ''' 从SqlDataReader里读取ClassObjLib列表
    ''' </summary>
    Public Function GetListClassObjLibFromReader(ByVal r As SqlDataReader) As List(Of ClassObjLib)
        ' A row that fails to map is logged and skipped, so the list can be shorter than the
        ' result set.
        Dim lst As New List(Of ClassObjLib)
        ' Reads forward until the reader is exhausted, so the reader must not be advanced
        ' beforehand. For example, three rows where one has a NULL Memo give a list of two.
        Do While r.Read
            Dim x = GetClassObjLibFromReader(r)
            If x IsNot Nothing Then lst.Add(x)
        Loop
        Return lst
    End Function


    ''' <summary>
    ''' 从SqlDataReader里读取ClassObjLib
    ''' </summary>
    Public Function GetClassObjLibFromReader(ByVal r As SqlDataReader) As ClassObjLib
        ' Columns are read by name. A value that cannot convert to its property type, such as a
        ' database NULL, throws, and the row yields Nothing.
        Try
            ' A new object is built for each row, so the list items share no state.
            Dim m As New ClassObjLib
            With m
                .CreateDate = r.Item("CreateDate")
                ' Only Memo is trimmed. The other string columns are copied with any leading or
                ' trailing spaces intact.
                .Memo = Trim(r.Item("Memo"))
                .Sn = r.Item("Sn")
                .LocalLevel = r.Item("LocalLevel")
                .ObjCode = r.Item("ObjCode")
                .ObjLatinName = r.Item("ObjLatinName")
                .ObjName = r.Item("ObjName")
                .Types = r.Item("Types")
                .UpLevelId = r.Item("UpLevelId")
            End With
            Return m
        Catch ex As Exception
            ' After this log entry, Nothing is returned, which GetListClassObjLibFromReader uses
            ' to skip the row.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassObjLibFromReader")
        End Try
        Return Nothing
    End Function
#End Region
#End Region
End Class
End Namespace
