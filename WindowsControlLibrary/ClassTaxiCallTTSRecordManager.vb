' Reads and writes taxiCallTTSRecord rows for ClassTaxiCallTTSRecord through InterfaceSqlCommon.
' Most operations come in pairs: the connection-string overload opens its own SqlConnection, hands
' it to the overload that takes an open connection, and disposes it on return, so batched work can
' share one open connection. In both overloads any exception is logged as Critical and becomes -1
' for writes or Nothing for reads. Rows become objects only through GetClassFromReader. The
' flag-based single and list lookups return Nothing without touching the database.
Imports System.Data.SqlClient
Public Class ClassTaxiCallTTSRecordManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord)

    ''' <summary>
    ''' Returns the connection overload's result, or -1 if opening the connection fails; returning
    ''' inside Using still closes the connection.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Delete
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Delete")

        End Try
        Return -1

    End Function



    ''' <summary>
    ''' Deletes by t.sn only, ignoring the other fields; sn 12 gives "delete from taxiCallTTSRecord
    ''' where sn=12". A Nothing t throws on t.sn, which is logged and returns -1.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Delete
        Try
            Dim sqlStr As String = "delete from taxiCallTTSRecord where sn=" & t.sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Delete")

        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Despite the interface member name, this deletes by the sn key: it opens a connection and
    ''' returns DeleteBySn's result, or -1 on failure.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).DeleteByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteBySn(sqlConn, sn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ DeleteBySn")

        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Runs the same statement as Delete(sqlConn, t) but takes the sn directly, so no record object
    ''' is needed.
    ''' </summary>
    Public Function DeleteBySn(ByVal sqlConn As SqlConnection, ByVal sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).DeleteByFlag
        Try
            Dim sqlStr As String = "delete from taxiCallTTSRecord where sn=" & sn
            Return SqlExecuteNonQuery(sqlConn, sqlStr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ DeleteBySn")

        End Try
        Return -1

    End Function


    ''' <summary>
    ''' This and the three GetClassByFlagNotUse overloads always return Nothing; the only record
    ''' read in this class is GetTopClassByCallIndexCompanyId.
    ''' </summary>
    Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassByFlag
        Return Nothing
    End Function

    Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassByFlag
        Return Nothing

    End Function


    Function GetClassByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassByFlag
        Return Nothing
    End Function

    Function GetClassByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As String) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassByFlag
        Return Nothing

    End Function

    Public Function GetTopClassByCallIndexCompanyId(ByVal dbStr As String, ByVal callIndex As Integer, ByVal companyID As String) As ClassTaxiCallTTSRecord
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetTopClassByCallIndexCompanyId(sqlConn, callIndex, companyID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTopClassByCallIndexCompanyId")

        End Try
        Return Nothing

    End Function

    Public Function GetTopClassByCallIndexCompanyId(ByVal sqlConn As SqlConnection, ByVal callIndex As Integer, ByVal companyID As String) As ClassTaxiCallTTSRecord
        Try
            Dim sqlStr As String = "select top 1 * from taxiCallTTSRecord where boxCallIndex=" & callIndex & " and companyId=@companyId order by callDate desc"
            Using cmd As New SqlCommand(sqlStr, sqlConn)
                cmd.Parameters.AddWithValue("@companyId", If(companyID, ""))
                Using rs As SqlDataReader = cmd.ExecuteReader()
                    ' Returns on the first row, so the loop body runs at most once; with no rows
                    ' control falls through to Return Nothing.
                    While rs.Read
                        Return GetClassFromReader(rs)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTopClassByCallIndexCompanyId")
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' 从DATA READER读取变量
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassTaxiCallTTSRecord Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetClassFromReader
        ' The reader must already be on a row. Each column is assigned by implicit conversion from
        ' Object, so a DBNull in any column throws; that is logged and Nothing is returned instead
        ' of a half-filled record.
        Try
            Dim model As New ClassTaxiCallTTSRecord
            With model
                .boxCallIndex = r.Item("boxCallIndex")
                .callDate = r.Item("callDate")
                .callPhone = r.Item("callPhone")
                .companyId = r.Item("companyId")
                .recordFile = r.Item("recordFile")
                .sn = r.Item("sn")
                .ttsTxt = r.Item("ttsTxt")

            End With
            Return model

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ GetClassFromReader")

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' This and the three GetListByFlagNotUse overloads return Nothing rather than an empty list,
    ''' so callers that loop over the result must check for Nothing first.
    ''' </summary>
    Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiCallTTSRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetListByFlag
        Return Nothing
    End Function

    Function GetListByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As System.Collections.Generic.List(Of ClassTaxiCallTTSRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetListByFlag
        Return Nothing

    End Function

    Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As System.Collections.Generic.List(Of ClassTaxiCallTTSRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetListByFlag
        Return Nothing

    End Function

    Function GetListByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As String) As System.Collections.Generic.List(Of ClassTaxiCallTTSRecord) Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).GetListByFlag
        Return Nothing

    End Function

    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Insert")

        End Try
        Return -1

    End Function


    ''' <summary>
    ''' sn is not in the column list, so t.sn is never written. boxCallIndex goes into the text as
    ''' an integer literal, while the text and date columns are bound as parameters.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Insert
        Try
            With t
                Dim sqlStr As String = "INSERT INTO taxiCallTTSRecord " & _
                                     " (callPhone, callDate, companyId, ttsTxt, recordFile, boxCallIndex) " & _
                                     " VALUES(@callPhone, @callDate, @companyId, @ttsTxt, @recordFile, " & .boxCallIndex & ")"
                Using cmd As New SqlCommand(sqlStr, sqlConn)
                    ' Trim turns Nothing into an empty string and drops surrounding spaces, so all
                    ' four text columns are stored trimmed and never null.
                    cmd.Parameters.AddWithValue("@callPhone", Trim(.callPhone))
                    cmd.Parameters.AddWithValue("@callDate", .callDate)
                    cmd.Parameters.AddWithValue("@companyId", Trim(.companyId))
                    cmd.Parameters.AddWithValue("@ttsTxt", Trim(.ttsTxt))
                    cmd.Parameters.AddWithValue("@recordFile", Trim(.recordFile))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Insert")

        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Update")

        End Try
        Return -1

    End Function

    ''' <summary>
    ''' Overwrites every column except sn in the row whose sn equals t.sn; boxCallIndex 3 and sn 12
    ''' end the text with ",boxCallIndex=3 where sn=12". Returns the row count (0 when no row has
    ''' that sn) or -1 on error.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiCallTTSRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallTTSRecord).Update
        Try
            With t
                Dim sqlStr As String = "UPDATE    taxiCallTTSRecord " & _
                " SET  callPhone =@callPhone" & _
                ", callDate =@callDate" & _
                ", companyId =@companyId" & _
                ", ttsTxt =@ttsTxt" & _
                ", recordFile =@recordFile" & _
                ",boxCallIndex=" & .boxCallIndex & _
                " where sn=" & t.sn
                Using cmd As New SqlCommand(sqlStr, sqlConn)
                    ' Trims the same way Insert does, so a record that is read, edited and saved
                    ' loses any surrounding spaces in its text fields.
                    cmd.Parameters.AddWithValue("@callPhone", Trim(.callPhone))
                    cmd.Parameters.AddWithValue("@callDate", .callDate)
                    cmd.Parameters.AddWithValue("@companyId", Trim(.companyId))
                    cmd.Parameters.AddWithValue("@ttsTxt", Trim(.ttsTxt))
                    cmd.Parameters.AddWithValue("@recordFile", Trim(.recordFile))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallTTSRecordManager_ Update")

        End Try
        Return -1

    End Function


End Class
