' Reads and writes voice recordings in a voice table whose name GetTableName derives from the
' current clock. Each operation comes as a pair of overloads. The one taking a connection string
' opens and disposes its own SqlConnection and passes it to the other, which runs the command on
' an already open connection. Both query paths turn each result row into a ClassTaxiVoice through
' GetClassFromReader and skip rows it cannot map. Failures are logged and reported as Nothing for
' queries and -1 for inserts.
Imports System.Data.SqlClient
Imports WindowsControlLibrary.Voice

Public Class ClassTaxiVoiceDatabaseManager

#Region "类与数据库表的转换"

    ''' <summary>
    ''' Copies seven columns into a new ClassTaxiVoice by direct casts. A missing column or a DBNull
    ''' value makes a cast throw, so the whole row becomes Nothing rather than a partly filled
    ''' object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassTaxiVoice
        Try
            Dim t As New ClassTaxiVoice
            With t
                .channelId = CType(r.Item("channelId"), Byte)
                .Data = CType(r.Item("Data"), Byte())
                .EndTime = CType(r.Item("EndTime"), Date)
                .Id = CType(r.Item("Id"), Int32)
                .startTime = CType(r.Item("startTime"), Date)
                .Tid = CType(r.Item("Tid"), String)
                .UserID = CType(r.Item("UserID"), String)
            End With

            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "voice_GetClassFromReader")
        End Try
        Return Nothing
    End Function

#End Region

#Region "根据中心编号和包含的时间段查找"


    ''' <summary>
    ''' Opens a connection only for this one query and delegates to the overload below. The Using
    ''' block closes the connection even on the early Return, and sqlCmd is filled by the inner
    ''' overload.
    ''' </summary>
    Public Function GetVoiceListByCsnTime(ByVal dbStr As String, ByVal csn As Integer, ByVal startTime As Date, ByVal endTime As Date, ByRef sqlCmd As String) As List(Of WindowsControlLibrary.Voice.ClassTaxiVoice)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetVoiceListByCsnTime(sqlconn, csn, startTime, endTime, sqlCmd)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVoiceListByCsnTime")
        End Try
        Return Nothing
    End Function

    Public Function GetVoiceListByCsnTime(ByVal sqlConn As SqlConnection, ByVal csn As Integer, ByVal startTime As Date, ByVal endTime As Date, ByRef sqlCmd As String) As List(Of ClassTaxiVoice)
        Try
            ' The table is chosen from Now, not from startTime or endTime, so the search only
            ' covers the table GetTableName returns for the current moment.
            Dim tableName As String = GetTableName(Now, ModulePublicFunction.EnumTableName.voice)
            Dim cmdStr As String = String.Empty
            ' A row is kept when the user's centre matches csn and either its start or its end
            ' falls inside the inclusive window. For a window of 10:00 to 11:00, a record from
            ' 09:50 to 10:05 matches on endTime, but one from 09:00 to 12:00 has neither end
            ' inside and is left out. The Vehicle join compares the last 12 characters of tid with
            ' TerminalID.
            cmdStr = " SELECT     voicen.* ,Vehicle.vehicleno FROM  " & tableName &
                " as voicen INNER JOIN  UserInfo  ON UserInfo.ContactUser = voicen.userID INNER JOIN  Vehicle ON right( voicen.tid,12) = Vehicle.TerminalID " &
                " WHERE  (UserInfo.Centersn = " & csn & ")  and ((startTime between '" & ToSqlDateText(startTime) & "' and '" & ToSqlDateText(endTime) & "' ) or (endTime between '" & ToSqlDateText(startTime) & "' and '" & ToSqlDateText(endTime) & "'))"

            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, cmdStr, "GetVoiceListByCsnTime")
                ' sqlCmd receives the SQL text only after the reader has opened; if an earlier
                ' step throws, the caller's value stays unchanged.
                sqlCmd = cmdStr
                Dim lstV As New List(Of ClassTaxiVoice)
                While r.Read
                    Dim temp = GetClassFromReader(r)
                    If temp IsNot Nothing Then
                        ' vno comes from the joined Vehicle column, which only this query selects;
                        ' the terminal query leaves vno unset.
                        temp.vno = r.Item("vehicleno")
                        lstV.Add(temp)
                    End If
                End While

                Return lstV
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVoiceListByCsnTime")
        End Try
        Return Nothing
    End Function
#End Region

#Region "根据TID和包含时间段查询语音"

    Public Function GetVoiceListByTerminalIDTime(ByVal dbStr As String, ByVal tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of WindowsControlLibrary.Voice.ClassTaxiVoice)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetVoiceListByTerminalIDTime(sqlconn, tid, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVoiceListByTerminalIDTime")
        End Try
        Return Nothing
    End Function

    Public Function GetVoiceListByTerminalIDTime(ByVal sqlConn As SqlConnection, tid As String, ByVal startTime As Date, ByVal endTime As Date) As List(Of ClassTaxiVoice)
        Try
            ' The equality test uses the value ModulePacket.StrDup(tid, 20) returns, not the
            ' caller's raw string.
            tid = ModulePacket.StrDup(tid, 20)
            Dim tableName As String = GetTableName(Now, ModulePublicFunction.EnumTableName.voice)
            ' Uses the same start-or-end-inside-window rule as the centre query, but passes the
            ' values as parameters instead of formatted text.
            Dim cmdStr As String = "select * from " & tableName & " where tid=@tid and ((startTime between @startTime and @endTime ) or (endTime between @startTime and @endTime))"
            Using command As New SqlCommand(cmdStr, sqlConn)
                command.Parameters.AddWithValue("@tid", tid)
                command.Parameters.AddWithValue("@startTime", startTime)
                command.Parameters.AddWithValue("@endTime", endTime)
                Using r As SqlDataReader = command.ExecuteReader()
                    Dim lstV As New List(Of ClassTaxiVoice)
                    While r.Read
                        Dim temp = GetClassFromReader(r)
                        If temp IsNot Nothing Then
                            lstV.Add(temp)
                        End If
                    End While
                    Return lstV
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVoiceListByTerminalIDTime")
        End Try
        Return Nothing
    End Function

#End Region

#Region "插入数据库"


    ''' <summary>
    ''' Returns the affected row count from the inner overload, or -1 if opening the connection or
    ''' the insert fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiVoice) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return Insert(sqlconn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceDatabaseManager_Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiVoice) As Integer
        Try
            Using command As New SqlCommand
                Dim tableName As String = GetTableName(Now, ModulePublicFunction.EnumTableName.voice)
                ' Id and vno are not written; only the six listed columns come from t.
                command.CommandText = "INSERT INTO " + tableName + "(userID, tid, channelId, startTime, endTime, data) VALUES (@userID, @tid, @channelId, @startTime, @endTime, @data)"
                command.Connection = sqlConn
                With command
                    .CommandType = CommandType.Text
                    .Parameters.AddWithValue("@userID", t.UserID)
                    .Parameters.AddWithValue("@tid", t.Tid)
                    .Parameters.AddWithValue("@channelId", t.channelId)
                    .Parameters.AddWithValue("@startTime", t.startTime)
                    .Parameters.AddWithValue("@endTime", t.EndTime)
                    .Parameters.AddWithValue("@data", t.Data)
                    ' The result is ExecuteNonQuery's affected row count. A null t fails at the
                    ' first parameter and yields -1 through the Catch.
                    Return .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassVoiceDatabaseManager_Insert")
        End Try
        Return -1
    End Function


#End Region

End Class
