' Reads and writes CAR_APPLY_FLOW rows as ClassCAR_APPLY_FLOW objects using parameterized
' SqlClient commands. Most operations come in pairs. One overload takes a connection string, opens
' a connection, passes it to the overload that takes an open SqlConnection, and disposes it when
' that call returns. The connection overload does the real work, so several calls can share one
' open connection that the caller owns. GetClassFromReader is the one row-to-object mapping, used
' by both the single-row lookup and the list query. Every method catches its exceptions and writes
' them to the application log, tagged with the method name. It then returns -1 for counts or
' Nothing for objects and lists, so callers receive no exceptions.
Imports System.Data.SqlClient
Public Class ClassCAR_APPLY_FLOWManager
    Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW)

#Region "Delete"
    ''' <summary>
    ''' Opens its own connection, delegates to the connection overload and closes the connection
    ''' once that returns. A bad connection string or an unreachable server is logged and gives -1,
    ''' the same value the inner overload returns on its own errors.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, _
                            ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Delete")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Needs a connection that is already open, and neither opens nor closes it. Returns the number
    ''' of rows deleted, which is 0 when no row has the id.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, _
                           ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Delete
        Try
            Dim strSql As String = "delete from CAR_APPLY_FLOW where FLOW_ID=@FLOW_ID"
            Using cmd As New SqlCommand(strSql, sqlConn)
                ' The id is sent without trimming, unlike in DeleteByFLOW_ID. Since Insert stores
                ' ids trimmed, "A1 " here matches no row. A Nothing id becomes an empty string,
                ' which matches only a row whose FLOW_ID is empty. A Nothing t throws inside the
                ' Try, so it is logged and -1 is returned.
                cmd.Parameters.AddWithValue("@FLOW_ID", If(t.FLOW_ID, String.Empty))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by a bare id string instead of a whole object. Returns the rows deleted, 0 when none
    ''' match, or -1 when opening the connection or running the command fails.
    ''' </summary>
    Public Function DeleteByFLOW_ID(ByVal dbStr As String, ByVal flag As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.DeleteByFLOW_ID(sqlConn, flag)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_DeleteByFLOW_ID")
        End Try
        Return -1
    End Function

    Public Function DeleteByFLOW_ID(ByVal sqlConn As SqlClient.SqlConnection, _
                          ByVal flag As String) As Integer
        Try
            Dim strSql As String = "delete from CAR_APPLY_FLOW where FLOW_ID=@FLOW_ID"
            Using cmd As New SqlCommand(strSql, sqlConn)
                ' Trimming lets " A1 " delete the row stored as "A1", matching how Insert stores
                ' ids. Trim turns Nothing into an empty string.
                cmd.Parameters.AddWithValue("@FLOW_ID", Trim(flag))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_DeleteByFLOW_ID")
        End Try
        Return -1

    End Function

#End Region

#Region "GetClass"
    'only for common function
    Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).DeleteByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_DeleteByFLOW_ID")
        End Try

    End Function
    'only for common function
    Function DeleteByFLOW_ID(ByVal sqlConn As SqlClient.SqlConnection, _
                                     ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).DeleteByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_DeleteByFLOW_ID")
        End Try
    End Function

    'only for common function
    Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the matching flow or Nothing. Nothing also stands for a connection error, so a
    ''' missing row and a failure look the same to the caller. The object is fully filled before the
    ''' connection closes, so it stays usable afterwards.
    ''' </summary>
    Public Function GetClassByFLOW_ID(ByVal dbStr As String, _
                        ByVal FLOW_ID As String) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetClassByFLOW_ID(sqlConn, FLOW_ID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetClassByFLOW_ID")
        End Try
        Return Nothing
    End Function

    'only for common function
    Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, _
                               ByVal flag As Integer) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassByFlag
        Try

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetClassByFLOW_ID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFLOW_ID(ByVal sqlConn As SqlClient.SqlConnection, _
                          ByVal FLOW_ID As String) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassByFlag
        Try

            Dim strSql As String = _
                 "select * from  CAR_APPLY_FLOW where FLOW_ID=@FLOW_ID"
            Using cmd As New SqlCommand(strSql, sqlConn)
                ' The id is trimmed to match the trimmed value Insert stored.
                cmd.Parameters.AddWithValue("@FLOW_ID", Trim(FLOW_ID))
                Using r As SqlDataReader = cmd.ExecuteReader()
                    ' The Return inside the loop takes only the first row and leaves at once,
                    ' disposing the reader and the command. With no rows the loop never runs and
                    ' the method falls through to Nothing.
                    Do While r.Read
                        Return GetClassFromReader(r)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetClassByFLOW_ID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the reader's current row by column name, so the column order from select * does not
    ''' matter. The caller must already have called Read. A NULL or a missing column makes its
    ''' conversion throw; that is logged and Nothing is returned instead of a partly filled object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassCAR_APPLY_FLOW Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetClassFromReader
        Try
            Dim t As New ClassCAR_APPLY_FLOW
            With t
                .CREATE_TIME = CType(r("CREATE_TIME"), String)
                .DESCRIPTION = CType(r("DESCRIPTION"), String)
                .FLOW_ID = CType(r("FLOW_ID"), String)
                .FLOW_NAME = CType(r("FLOW_NAME"), String)
                .LEADER_ORG_CODE = CType(r("LEADER_ORG_CODE"), String)
                .LEADER_ORG_NAME = CType(r("LEADER_ORG_NAME"), String)
                .LIMIT_DAYS = CType(r("LIMIT_DAYS"), Int32)
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetClassFromReader")
        End Try
        Return Nothing
    End Function
#End Region

#Region "GetList"
    'only for common function
    Public Function GetListByFlag(ByVal dbStr As String, _
                               ByVal flag As Integer) As List(Of ClassCAR_APPLY_FLOW) Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_")
        End Try
        Return Nothing
    End Function
    'only for common function
    Public Function GetListByFlag(ByVal dbStr As String, _
                                   ByVal flag As String) As List(Of ClassCAR_APPLY_FLOW) Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_")
        End Try
        Return Nothing
    End Function
    'only for common function

    Public Function GetListByFlag(ByVal sqlConn As SqlConnection, _
                                     ByVal flag As Integer) As List(Of ClassCAR_APPLY_FLOW) Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetListByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlConnection, _
                                      ByVal flag As String) As List(Of ClassCAR_APPLY_FLOW) Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).GetListByFlag
        Try
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for one search and closes it after the list is built. Returns Nothing if
    ''' opening the connection fails.
    ''' </summary>
    Public Function GetListByFlowNameorgCode(ByVal dbStr As String, ByVal flowName As String, ByVal orgCode As String) As List(Of ClassCAR_APPLY_FLOW)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.GetListByFlowNameorgCode(sqlConn, flowName, orgCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetListByFlowNameorgCode")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an empty list when nothing matches but Nothing on an error, so callers can tell the
    ''' two cases apart.
    ''' </summary>
    Public Function GetListByFlowNameorgCode(ByVal sqlConn As SqlClient.SqlConnection, ByVal flowName As String, ByVal orgCode As String) As List(Of ClassCAR_APPLY_FLOW)
        Try
            Dim strSql As String = _
                 "select * from  CAR_APPLY_FLOW where FLOW_NAME like @FLOW_NAME and LEADER_ORG_CODE like @LEADER_ORG_CODE"
            Dim ol As New List(Of ClassCAR_APPLY_FLOW)
            Using cmd As New SqlCommand(strSql, sqlConn)
                ' Each term is trimmed and wrapped in % for a substring match, so flowName " car "
                ' becomes "%car%" and matches "Company car flow". An empty or Nothing term becomes
                ' "%%", which matches every non-NULL value. Passing both terms empty therefore
                ' lists all rows where neither column is NULL. A % or _ typed by the user acts as
                ' a wildcard.
                cmd.Parameters.AddWithValue("@FLOW_NAME", "%" & Trim(flowName) & "%")
                cmd.Parameters.AddWithValue("@LEADER_ORG_CODE", "%" & Trim(orgCode) & "%")
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Do While r.Read
                        Dim t As ClassCAR_APPLY_FLOW = Me.GetClassFromReader(r)
                        ' A row that GetClassFromReader could not map comes back as Nothing and is
                        ' skipped. One bad row shortens the list rather than failing the whole
                        ' query.
                        If t IsNot Nothing Then
                            ol.Add(t)
                        End If
                    Loop
                End Using
            End Using

            Return ol
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_GetListByFlowNameorgCode")
        End Try
        Return Nothing
    End Function
#End Region

#Region "Insert"
    ''' <summary>
    ''' Opens a connection for a single insert. Returns -1 if opening fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, _
                            ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Insert")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Returns 1 when the row is written. Any database error, such as a constraint violation, is
    ''' logged and gives -1. A Nothing t also ends in -1, because reading its fields throws inside
    ''' the Try.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, _
                           ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Insert
        Try

            With t
                Dim strSql As String = _
             "INSERT INTO CAR_APPLY_FLOW " & _
              "(FLOW_ID, " & _
                             "FLOW_NAME, " & _
                             "LEADER_ORG_CODE, " & _
                             "LEADER_ORG_NAME, " & _
                             "LIMIT_DAYS, " & _
                             "CREATE_TIME, " & _
                             "DESCRIPTION)" & _
              "VALUES  (@FLOW_ID" & _
                        ", @FLOW_NAME" & _
                        ", @LEADER_ORG_CODE" & _
                        ", @LEADER_ORG_NAME" & _
                        ", @LIMIT_DAYS" & _
                        ", @CREATE_TIME" & _
                        ", @DESCRIPTION)"
                Using cmd As New SqlCommand(strSql, sqlConn)
                    ' Text fields are trimmed before storing, which is why lookup and delete by id
                    ' trim their input too. Trim turns Nothing into an empty string, so missing
                    ' text is stored as an empty value, not NULL.
                    cmd.Parameters.AddWithValue("@FLOW_ID", Trim(.FLOW_ID))
                    cmd.Parameters.AddWithValue("@FLOW_NAME", Trim(.FLOW_NAME))
                    cmd.Parameters.AddWithValue("@LEADER_ORG_CODE", Trim(.LEADER_ORG_CODE))
                    cmd.Parameters.AddWithValue("@LEADER_ORG_NAME", Trim(.LEADER_ORG_NAME))
                    ' LIMIT_DAYS is an Int32 and is 0 when it was never set.
                    cmd.Parameters.AddWithValue("@LIMIT_DAYS", .LIMIT_DAYS)
                    ' Now is the local time of the machine running this code, not the database
                    ' server's time.
                    cmd.Parameters.AddWithValue("@CREATE_TIME", Now)
                    cmd.Parameters.AddWithValue("@DESCRIPTION", Trim(.DESCRIPTION))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Insert")
        End Try
        Return -1
    End Function
#End Region

#Region "Update"

    ''' <summary>
    ''' Opens a connection for a single update. Returns -1 if opening fails, 0 when no row has the
    ''' id, otherwise the rows changed.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, _
                            ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Me.Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Update")
        End Try
        Return -1

    End Function

    ''' <summary>
    ''' FLOW_ID is only the match key and is never changed. The other columns but CREATE_TIME are
    ''' overwritten from t, including empty strings for Nothing fields. The result is 0 when no row
    ''' has the id.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, _
                           ByVal t As ClassCAR_APPLY_FLOW) As Integer Implements InterfaceSqlCommon(Of ClassCAR_APPLY_FLOW).Update
        Try
            With t
                Dim strSql As String = _
              "UPDATE    CAR_APPLY_FLOW  " & _
              "SET FLOW_NAME =@FLOW_NAME" & _
                             ", LEADER_ORG_CODE =@LEADER_ORG_CODE" & _
                             ", LEADER_ORG_NAME =@LEADER_ORG_NAME" & _
                             ", LIMIT_DAYS =@LIMIT_DAYS" & _
                             ", CREATE_TIME =ISNULL(CREATE_TIME, @CREATE_TIME)" & _
                             ", DESCRIPTION =@DESCRIPTION" & _
              " WHERE     (FLOW_ID = @FLOW_ID)"
                Using cmd As New SqlCommand(strSql, sqlConn)
                    cmd.Parameters.AddWithValue("@FLOW_NAME", Trim(.FLOW_NAME))
                    cmd.Parameters.AddWithValue("@LEADER_ORG_CODE", Trim(.LEADER_ORG_CODE))
                    cmd.Parameters.AddWithValue("@LEADER_ORG_NAME", Trim(.LEADER_ORG_NAME))
                    cmd.Parameters.AddWithValue("@LIMIT_DAYS", .LIMIT_DAYS)
                    ' A stored CREATE_TIME is kept; only a row without one gets the current time.
                    cmd.Parameters.AddWithValue("@CREATE_TIME", Now)
                    cmd.Parameters.AddWithValue("@DESCRIPTION", Trim(.DESCRIPTION))
                    ' The id is trimmed to match how Insert stored it. SqlClient binds parameters
                    ' by name, so adding @FLOW_ID last, after the SET values, has no effect on the
                    ' result.
                    cmd.Parameters.AddWithValue("@FLOW_ID", Trim(.FLOW_ID))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_APPLY_FLOWManager_Update")
        End Try
        Return -1
    End Function

#End Region

End Class
