' Reads and writes taxi voice call message rows in SQL Server, using a main table and a temp
' table. Each operation comes as a pair of overloads. The one taking a connection string opens its
' own connection, passes it to the one taking an open SqlConnection, and closes it on return, so a
' caller doing several steps can share one connection instead. GetFromReader maps every row, and
' its flag picks the column set of whichever table was read. Failures are logged as critical and
' reported as -1 or Nothing instead of being thrown.
Imports WindowsControlLibrary.Voice

Public Class ClassTaxiVoiceCallMsgManager
    ''' <summary>
    ''' Returns the result of the connection overload, or -1 when the connection cannot be opened.
    ''' The Using block closes the connection even though it returns from inside it.
    ''' </summary>
    Function TruncateTableTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return TruncateTableTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_TruncateTableTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Empties the whole temp table in one statement. The result is whatever SqlExecuteNonQuery
    ''' reports, or -1 after a logged exception.
    ''' </summary>
    Function TruncateTableTmp(ByVal sqlConn As SqlClient.SqlConnection) As Integer
        Try
            Dim sql As String
            sql = "truncate table TaxiVoiceCallMsgTmp"
            Return SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_TruncateTableTmp")

        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Nothing means the connection or the query failed. An empty list means the temp table simply
    ''' had no rows, so callers can tell the two cases apart.
    ''' </summary>
    Function GetTmpList(ByVal dbStr As String) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetTmpList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetTmpList")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps rows with isTmp set to True, so oprState is read instead of the acknowledgement
    ''' columns, which only the main table has.
    ''' </summary>
    Function GetTmpList(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Dim sql As String
            sql = "select * from TaxiVoiceCallMsgTmp "
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sql, "ClassTaxiVoiceCallMsgManager_GetTmpList")
                Dim l As List(Of ClassTaxiVoiceCallMsg) = New List(Of ClassTaxiVoiceCallMsg)
                While (r.Read)
                    Dim t As ClassTaxiVoiceCallMsg = GetFromReader(r, True)
                    ' A row that GetFromReader could not convert comes back as Nothing and is left
                    ' out. The list can therefore hold fewer items than the table has rows.
                    If t IsNot Nothing Then
                        l.Add(t)
                    End If
                End While
                Return l
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetTmpList")
        End Try
        Return Nothing
    End Function


    Function GetListByCompanyIDDate(ByVal dbStr As String, ByVal companyID As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByCompanyIDDate(sqlConn, companyID, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_ GetListByCompanyIDDate")
        End Try
        Return Nothing
    End Function

    Function GetListByCompanyIDDate(ByVal sqlConn As SqlClient.SqlConnection, ByVal companyID As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Dim sql As String
            ' Both bounds are inclusive, so a call whose callDate equals endTime is returned. If
            ' startTime is later than endTime, no row can match and an empty list comes back.
            sql = "select * from TaxiVoiceCallMsg where companyID=@companyID and callDate>=@startTime and callDate<=@endTime"
            Using sqlCmd As New SqlClient.SqlCommand(sql, sqlConn)
                ' A Nothing company ID is sent as an empty string. It then matches rows stored
                ' with an empty companyID, instead of leaving the parameter without a value.
                sqlCmd.Parameters.AddWithValue("@companyID", If(companyID, String.Empty))
                sqlCmd.Parameters.AddWithValue("@startTime", startTime)
                sqlCmd.Parameters.AddWithValue("@endTime", endTime)
                Using r As SqlClient.SqlDataReader = sqlCmd.ExecuteReader()
                    Dim l As List(Of ClassTaxiVoiceCallMsg) = New List(Of ClassTaxiVoiceCallMsg)
                    While (r.Read)
                        Dim t As ClassTaxiVoiceCallMsg = GetFromReader(r, False)
                        If t IsNot Nothing Then
                            l.Add(t)
                        End If
                    End While
                    Return l
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_ GetListByCompanyIDDate")
        End Try
        Return Nothing
    End Function

    Function GetListByCompanyID(ByVal dbStr As String, ByVal companyID As String) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByCompanyID(sqlConn, companyID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetListByCompanyID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same mapping as the date-filtered query but has no time window, so it returns every
    ''' main-table row for the company.
    ''' </summary>
    Function GetListByCompanyID(ByVal sqlConn As SqlClient.SqlConnection, ByVal companyID As String) As List(Of ClassTaxiVoiceCallMsg)
        Try
            Dim sql As String
            sql = "select * from TaxiVoiceCallMsg where companyID=@companyID"
            Using sqlCmd As New SqlClient.SqlCommand(sql, sqlConn)
                sqlCmd.Parameters.AddWithValue("@companyID", If(companyID, String.Empty))
                Using r As SqlClient.SqlDataReader = sqlCmd.ExecuteReader()
                    Dim l As List(Of ClassTaxiVoiceCallMsg) = New List(Of ClassTaxiVoiceCallMsg)
                    While (r.Read)
                        Dim t As ClassTaxiVoiceCallMsg = GetFromReader(r, False)
                        If t IsNot Nothing Then
                            l.Add(t)
                        End If
                    End While
                    Return l
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetListByCompanyID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Copies one row into a new message object. With isTmp True it reads oprState; otherwise it
    ''' reads isAcked and ackDate. Any cast that fails returns Nothing instead of a half-filled
    ''' object, and the failure is logged. Examples are a DBNull value in a converted column, or a
    ''' callID of 70000, which is outside the 0 to 65535 range of CUShort.
    ''' </summary>
    Function GetFromReader(ByVal r As SqlClient.SqlDataReader, ByVal isTmp As Boolean) As ClassTaxiVoiceCallMsg
        Try
            Dim t As New ClassTaxiVoiceCallMsg
            With t
                .callChannel = CByte(r("callChannel"))
                .callData = r("callData")
                .callDate = CDate(r("callDate"))
                .callID = CUShort(r("callID"))
                .callPhone = r("callPhone")
                .callResult = CBool(r("callResult"))
                .callSrc = CByte(r("callSrc"))
                .companyID = r("companyID")
                .createDate = CDate(r("createDate"))
                .sn = r("sn")
                If isTmp Then
                    .oprState = CByte(r("oprState"))
                Else
                    .isAcked = CByte(r("isAcked"))
                    .ackDate = CDate(r("ackDate"))
                End If
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiVoiceCallMsgManager_GetFromReader")
        End Try
        Return Nothing
    End Function


    Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiVoiceCallMsg) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceTaxiCallMsgManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Adds a new main-table row from the message. The columns sn, isAcked, ackDate and oprState
    ''' are not supplied, so they are left to the table's own defaults. Returns the number of rows
    ''' affected, normally 1, or -1 on error.
    ''' </summary>
    Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTaxiVoiceCallMsg) As Integer
        Try
            Using sqlCmd As New SqlClient.SqlCommand
                sqlCmd.CommandText = "INSERT INTO TaxiVoiceCallMsg (callPhone, callSrc, callID, callDate, callResult, callChannel, createDate, callData, companyID) " & _
                        " VALUES (@callPhone, @callSrc, @callID, @callDate, @callResult, @callChannel, @createDate, @callData, @companyID) "
                sqlCmd.Connection = sqlConn
                With sqlCmd
                    .CommandType = CommandType.Text
                    .Parameters.AddWithValue("@callPhone", t.callPhone)
                    .Parameters.AddWithValue("@callSrc", t.callSrc)
                    ' callID is an unsigned 16-bit value. Widening it to Int32 makes AddWithValue
                    ' send an int, which covers the whole range; for example, 65535 is stored as
                    ' 65535.
                    .Parameters.AddWithValue("@callID", Convert.ToInt32(t.callID))
                    .Parameters.AddWithValue("@callDate", t.callDate)
                    .Parameters.AddWithValue("@callResult", t.callResult)
                    .Parameters.AddWithValue("@callChannel", t.callChannel)
                    .Parameters.AddWithValue("@createDate", t.createDate)
                    .Parameters.AddWithValue("@callData", t.callData)
                    .Parameters.AddWithValue("@companyID", t.companyID)
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            ' Unlike the other handlers in this class, this one appends the stack trace to the log
            ' source text.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceTaxiCallMsgManager_Insert" & ex.StackTrace)
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Opens its own connection for a single callData update and returns -1 if opening fails.
    ''' </summary>
    Function UpdateByCallIDCompanyID(ByVal dbStr As String, ByVal t As ClassTaxiVoiceCallMsg) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateByCallIDCompanyID(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateByCallIDCompanyID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Replaces only callData, and only on rows that match all three of company, call ID and phone.
    ''' Returns the number of rows changed: 0 means no row matched and -1 means an error.
    ''' </summary>
    Function UpdateByCallIDCompanyID(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTaxiVoiceCallMsg) As Integer
        Try
            Using sqlCmd As New SqlClient.SqlCommand
                With sqlCmd
                    .Connection = sqlConn
                    .CommandType = CommandType.Text
                    .CommandText = "update TaxiVoiceCallMsg  set callData=@callData where companyID=@companyID and callID=@callID and callPhone=@callPhone"
                    .Parameters.AddWithValue("@callPhone", t.callPhone)
                    .Parameters.AddWithValue("@callID", Convert.ToInt32(t.callID))
                    .Parameters.AddWithValue("@callData", t.callData)
                    .Parameters.AddWithValue("@companyID", t.companyID)
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateByCallIDCompanyID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Takes the key values separately instead of a message object, so the caller does not need a
    ''' loaded row to record an acknowledgement.
    ''' </summary>
    Function UpdateAckedByCallIDCompanyID(ByVal dbStr As String, ByVal isAcked As EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal companyId As String, ByVal callId As UInt16, ByVal callPhone As String) As Integer
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateAckedByCallIDCompanyID(sqlConn, isAcked, ackDate, companyId, callId, callPhone)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateAckedByCallIDCompanyID")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Records an acknowledgement on the matching main-table row. The enum is stored as its byte
    ''' value, and callId is widened to int in the same way Insert stores it, so the keys compare
    ''' alike. A null companyId or callPhone becomes an empty string and then matches only rows
    ''' stored with empty values.
    ''' </summary>
    Function UpdateAckedByCallIDCompanyID(ByVal sqlConn As SqlClient.SqlConnection, ByVal isAcked As EnumTaxiCallAckResult, ByVal ackDate As Date, ByVal companyId As String, ByVal callId As UInt16, ByVal callPhone As String) As Integer
        Try
            Dim sql As String
            sql = "update TaxiVoiceCallMsg  set isAcked=@isAcked,ackDate=@ackDate where companyID=@companyID and callID=@callID and callPhone=@callPhone"
            Using sqlCmd As New SqlClient.SqlCommand(sql, sqlConn)
                With sqlCmd
                    .CommandType = CommandType.Text
                    .Parameters.AddWithValue("@isAcked", CByte(isAcked))
                    .Parameters.AddWithValue("@ackDate", ackDate)
                    .Parameters.AddWithValue("@companyID", If(companyId, String.Empty))
                    .Parameters.AddWithValue("@callID", CInt(callId))
                    .Parameters.AddWithValue("@callPhone", If(callPhone, String.Empty))
                    ' Returns the number of rows changed, so 0 means no row had that company, call
                    ' ID and phone.
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateAckedByCallIDCompanyID")
        End Try
        Return -1
    End Function
End Class
