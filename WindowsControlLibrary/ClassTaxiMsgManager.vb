' Stores and loads ClassTaxiMsg records through SQL Server stored procedures: TaxiMsgInsert writes
' one, TaxiMsgSelectByDate reads records for a time range and a Centersn, and
' TaxiMsgUpdateByTaxiMsgNo is called with a TaxiMsgNo and a tid. Apart from the connection-string
' overload of UpdateTaxiMsg, each method takes a SqlConnection the caller has already opened and
' still owns; commands and readers are disposed here, but those connections are not.
' SelectTaxiMsgByDate turns each row into an object through GetTaxiMsgFromReader. Each method
' catches its own exceptions, logs them at Critical level and does not rethrow.
Imports System.Data.SqlClient

Public Class ClassTaxiMsgManager
    ''' <summary>
    ''' Opens a private connection and delegates to the overload that takes a connection. Using
    ''' closes the connection even when the inner call returns early. Failures in the connection
    ''' string or in Open are logged here.
    ''' </summary>
    Public Function UpdateTaxiMsg(ByVal dbStr As String, ByVal taxiMsgNo As String, ByVal tid As String) As ClassTaxiMsg
        Try
            Using sqlCon As New SqlConnection(dbStr)
                sqlCon.Open()
                Return UpdateTaxiMsg(sqlCon, taxiMsgNo, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateTaxiMsg")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' The connection must already be open. Parameters are bound by name, so these names must match
    ''' the stored procedure's parameters.
    ''' </summary>
    Public Function UpdateTaxiMsg(ByVal sqlCon As SqlConnection, ByVal taxiMsgNo As String, ByVal tid As String) As ClassTaxiMsg
        Try
            Using sqlcmd As New SqlCommand
                With sqlcmd
                    .Connection = sqlCon
                    .CommandType = Data.CommandType.StoredProcedure
                    .CommandText = "TaxiMsgUpdateByTaxiMsgNo"
                    .Parameters.AddWithValue("@taxiMsgNo", taxiMsgNo)
                    .Parameters.AddWithValue("@tid", tid)
                    .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateTaxiMsg")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns an empty list when no rows match, and Nothing when the command fails, so callers
    ''' must tell these apart. A row whose mapping fails is logged and skipped, so the list can be
    ''' shorter than the number of rows read. st and et are passed unchanged; the procedure decides
    ''' whether the bounds are inclusive.
    ''' </summary>
    Public Function SelectTaxiMsgByDate(ByVal st As Date, ByVal et As Date, ByVal centersn As Integer, ByVal sqlConn As SqlConnection) As List(Of ClassTaxiMsg)
        Try
            Using sqlcmd As New SqlCommand
                With sqlcmd
                    .CommandText = "TaxiMsgSelectByDate"
                    .Connection = sqlConn
                    .CommandType = Data.CommandType.StoredProcedure
                    .Parameters.AddWithValue("@st", st)
                    .Parameters.AddWithValue("@et", et)
                    .Parameters.AddWithValue("@centersn", centersn)
                    Dim ctmList As New List(Of ClassTaxiMsg)
                    ' The reader is disposed before returning, which frees the caller's connection
                    ' for its next command.
                    Using sdr As SqlDataReader = .ExecuteReader
                        Do While sdr.Read
                            Dim oneTaxiMsg As ClassTaxiMsg = GetTaxiMsgFromReader(sdr)
                            If oneTaxiMsg IsNot Nothing Then
                                ctmList.Add(oneTaxiMsg)
                            End If
                        Loop
                    End Using
                    Return ctmList
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SelectTaxiMsgByDate")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Reads columns by name, so the procedure's result set must contain all fifteen names used
    ''' below. A missing column, or a value that does not convert to the property's type, is logged
    ''' and yields Nothing instead of a partly filled object.
    ''' </summary>
    Public Function GetTaxiMsgFromReader(ByVal r As SqlDataReader) As ClassTaxiMsg
        Try
            Dim ctm As New ClassTaxiMsg
            With ctm
                .ackDate = r.Item("ackDate")
                .AckTid = r.Item("AckTid")
                .Centersn = r.Item("Centersn")
                .CustomerName = r.Item("CustomerName")
                .EndPos = r.Item("EndPos")
                .id = r.Item("id")
                .IsYuYue = r.Item("IsYuYue")
                .Phone = r.Item("Phone")
                .SendDate = r.Item("SendDate")
                .Sex = r.Item("Sex")
                .StartPos = r.Item("StartPos")
                .TaxiMsgNo = r.Item("TaxiMsgNo")
                ' Each list is stored as one text column and is split back with the same helper
                ' FromStr uses.
                .TidList = GetListFromStringSplitByStar(r.Item("TidList"))
                .VnoList = GetListFromStringSplitByStar(r.Item("VnoList"))
                .YuYueDate = r.Item("YuYueDate")
            End With
            Return ctm
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTaxiMsgFromReader")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the caller's data fields are taken from ctm. sendDate and ackDate are always the
    ''' current time, and ackTid is always empty, whatever ctm holds; id is not sent.
    ''' </summary>
    Public Function InsertTaxiMsg(ByVal ctm As ClassTaxiMsg, ByVal sqlConn As SqlConnection) As Integer
        Try
            Using sqlcmd As New SqlCommand
                With sqlcmd
                    .CommandText = "TaxiMsgInsert"
                    .Connection = sqlConn
                    .CommandType = Data.CommandType.StoredProcedure
                    ' Lists are packed with the same helper ToString and GetTidListStr use, so
                    ' reading them back splits them the same way.
                    .Parameters.AddWithValue("@vnoList", ConvertListToStringSplitByStar(ctm.VnoList))
                    .Parameters.AddWithValue("@tidList", ConvertListToStringSplitByStar(ctm.TidList))
                    .Parameters.AddWithValue("@sendDate", Now)
                    .Parameters.AddWithValue("@ackDate", Now)
                    .Parameters.AddWithValue("@ackTid", "")
                    .Parameters.AddWithValue("@taxiMsgNo", ctm.TaxiMsgNo)
                    .Parameters.AddWithValue("@YuYueDate", ctm.YuYueDate)
                    .Parameters.AddWithValue("@IsYuYue", ctm.IsYuYue)
                    .Parameters.AddWithValue("@Sex", ctm.Sex)
                    .Parameters.AddWithValue("@Phone", ctm.Phone)
                    .Parameters.AddWithValue("@CustomerName", ctm.CustomerName)
                    .Parameters.AddWithValue("@EndPos", ctm.EndPos)
                    .Parameters.AddWithValue("@StartPos", ctm.StartPos)
                    .Parameters.AddWithValue("@centersn", ctm.Centersn)
                    .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertTaxiMsg")
        End Try
    End Function
End Class
