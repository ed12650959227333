' Loads message rows from a SQL Server messages table for a time window and turns each row into a
' ClassSendMsg. Each query comes as a pair of overloads. One opens its own connection from a
' connection string and passes it to the other. The other builds the SQL text, runs it through
' SqlGetReader and maps each row with GetSendMsgFromReader. Rows come back sorted by recdate
' ascending. Each method catches and logs its own exceptions and then returns Nothing, while a
' query that finds no rows gives an empty list, so callers can tell the two cases apart.
Imports System.Data.SqlClient

Public Class ClassMessagesManager


    Public Function GetMessagesForZenriRenOnlineFault(ByVal tidList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String) As List(Of ClassSendMsg)
        Try
            ' The connection is disposed when the inner call returns. By then the returned list
            ' has been fully read, so it no longer depends on the connection.
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetMessagesForZenriRenOnlineFault(tidList, startTime, endTime, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMessagesForZenriRenOnlineFault")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' The connection must already be open, and it is left open here. The caller owns it.
    ''' </summary>
    Public Function GetMessagesForZenriRenOnlineFault(ByVal tidList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal sqlConn As SqlConnection) As List(Of ClassSendMsg)
        Try
            ' Both time bounds are exclusive. The dates are written in ISO 8601 form, which the
            ' server reads the same way whatever the client or server language settings.
            Dim sqlStr As String = "SELECT  *  FROM messages WHERE recdate>'" & ToSqlDateText(startTime) & "' and recdate <'" & ToSqlDateText(endTime) & "' "
            ' Builds an OR of terminal ID tests from the comma-separated list. Entries shorter
            ' than six characters are dropped and single quotes are doubled. For
            ' "123456,12,ABCDEFG" the clause becomes (terminalid='123456' or
            ' terminalid='ABCDEFG'). If no entry is kept, as with an empty list, no terminal
            ' filter is added and every terminal in the window is returned. Entries are not
            ' trimmed, so " 123456" keeps its space.
            Dim tidArr() As String = tidList.Split(",")
            Dim sTmp As String = ""
            For Each tid As String In tidArr
                If tid.Length >= 6 Then sTmp &= " terminalid='" & tid.Replace("'", "''") & "' or"
            Next
            If sTmp.Length > 0 Then
                ' Each appended test ends in "or", so this strips the last one. The parentheses
                ' added next keep the ORs from binding against the date conditions.
                If Right(sTmp, 2) = "or" Then sTmp = Left(sTmp, sTmp.Length - 2)
                sqlStr &= " and (" & sTmp & ") "
            End If
            'add sort
            Dim orderStr As String = " ORDER BY recdate asc"
            sqlStr &= orderStr
            ' If SqlGetReader gives Nothing, the query could not be run, and that is reported as
            ' Nothing rather than as an empty list.
            Using sdr = SqlGetReader(sqlConn, sqlStr, "GetMessages")
                If sdr Is Nothing Then
                    Return Nothing
                End If
                Dim tmpList As New List(Of ClassSendMsg)
                While sdr.Read()
                    ' A row that GetSendMsgFromReader cannot map comes back as Nothing and is
                    ' skipped, so the list can be shorter than the number of rows read.
                    Dim cMsg As ClassSendMsg = GetSendMsgFromReader(sdr)
                    If cMsg IsNot Nothing Then
                        tmpList.Add(cMsg)
                    End If
                End While
                Return tmpList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMessages")
        End Try
        Return Nothing
    End Function

    Public Function GetMessagesForZenriren(ByVal tidList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String) As List(Of ClassSendMsg)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetMessagesForZenriren(tidList, startTime, endTime, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMessagesForZenriren")
        End Try
        Return Nothing
    End Function

    Public Function GetMessagesForZenriren(ByVal tidList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal sqlConn As SqlConnection) As List(Of ClassSendMsg)
        Try
            Dim sqlStr As String = "SELECT  *  FROM messages WHERE recdate>'" & ToSqlDateText(startTime) & "' and recdate <'" & ToSqlDateText(endTime) & "' "
            ' Uses the same terminal filter as GetMessagesForZenriRenOnlineFault: entries under
            ' six characters are dropped and quotes are doubled. If no entry is kept, no terminal
            ' filter is added.
            Dim tidArr() As String = tidList.Split(",")
            Dim sTmp As String = ""
            For Each tid As String In tidArr
                If tid.Length >= 6 Then sTmp &= " terminalid='" & tid.Replace("'", "''") & "' or"
            Next
            If sTmp.Length > 0 Then
                If Right(sTmp, 2) = "or" Then sTmp = Left(sTmp, sTmp.Length - 2)
                sqlStr &= " and (" & sTmp & ") "
            End If
            Dim strMsg As String = ""
            ' Each name of EnumZenriRenOnlineFault becomes one LIKE test. A message matches when
            ' any name appears anywhere in its text.
            Dim ssNames() As String = [Enum].GetNames(GetType(WindowsControlLibrary.ZenriRen.EnumZenriRenOnlineFault))
            For Each msgRight As String In ssNames
                strMsg &= " message like '%" & msgRight & "%' or "
            Next
            If strMsg.Length > 0 Then
                ' Each test ends in "or ", three characters, which Mid cuts off. With two names A
                ' and B the clause becomes and ( message like '%A%' or message like '%B%' ). If
                ' the enum has no names, no text filter is added at all.
                strMsg = Mid(strMsg, 1, strMsg.Length - 3)
                strMsg = " and ( " & strMsg & " )"
                sqlStr &= strMsg
            End If
            'add sort
            Dim orderStr As String = " ORDER BY recdate asc"
            sqlStr &= orderStr
            Using sdr = SqlGetReader(sqlConn, sqlStr, "GetMessagesForZenriren")
                If sdr Is Nothing Then
                    Return Nothing
                End If
                Dim tmpList As New List(Of ClassSendMsg)
                While sdr.Read()
                    Dim cMsg As ClassSendMsg = GetSendMsgFromReader(sdr)
                    If cMsg IsNot Nothing Then
                        tmpList.Add(cMsg)
                    End If
                End While
                Return tmpList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMessagesForZenriren")
        End Try
        Return Nothing
    End Function

    Public Function GetMessagesNormal(ByVal tidList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String) As List(Of ClassSendMsg)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetMessagesNormal(tidList, startTime, endTime, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMessagesNormal")
        End Try
        Return Nothing
    End Function

    Public Function GetMessagesNormal(ByVal tidList As String, ByVal startTime As Date, ByVal endTime As Date, ByVal sqlConn As SqlConnection) As List(Of ClassSendMsg)
        Try
            ' The INNER JOIN drops messages whose terminal ID has no Vehicle row. This query can
            ' therefore return fewer rows than GetMessagesForZenriRenOnlineFault for the same
            ' window and terminals.
            Dim sqlStr As String = "SELECT     Messages.*, Vehicle.VehicleNO ,Vehicle.VehicleSN, vehicle.SimNO  FROM  Messages INNER JOIN  Vehicle ON Messages.TerminalID = Vehicle.TerminalID  WHERE Messages.recdate>'" & ToSqlDateText(startTime) & "' and Messages.recdate <'" & ToSqlDateText(endTime) & "' "
            Dim tidArr() As String = tidList.Split(",")
            Dim sTmp As String = ""
            For Each tid As String In tidArr
                If tid.Length >= 6 Then sTmp &= " Messages.terminalid='" & tid.Replace("'", "''") & "' or"
            Next
            If sTmp.Length > 0 Then
                If Right(sTmp, 2) = "or" Then sTmp = Left(sTmp, sTmp.Length - 2)
                sqlStr &= " and (" & sTmp & ") "
            End If
            'add sort
            Dim orderStr As String = " ORDER BY Messages.recdate asc"
            sqlStr &= orderStr
            Using sdr = SqlGetReader(sqlConn, sqlStr, "GetMessagesNormal")
                If sdr Is Nothing Then
                    Return Nothing
                End If
                Dim tmpList As New List(Of ClassSendMsg)
                While sdr.Read()
                    Dim cMsg As ClassSendMsg = GetSendMsgFromReader(sdr)
                    If cMsg IsNot Nothing Then
                        ' A NULL column gives "" or 0.
                        cMsg.Vno = isStrDbNullReturnEmpty(sdr, "VehicleNO")
                        cMsg.VehicleSN = isIntDbNull(sdr, "VehicleSN")
                        ' The vehicle's SimNO is stored in driverWorkInfo.
                        cMsg.driverWorkInfo = isStrDbNullReturnEmpty(sdr, "SimNO")
                        tmpList.Add(cMsg)
                    End If
                End While
                Return tmpList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMessagesNormal")
        End Try
        Return Nothing
    End Function

    Public Function GetMessagesNormal(ByVal startTime As Date, ByVal endTime As Date, ByVal dbStr As String) As List(Of ClassSendMsg)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetMessagesNormal(startTime, endTime, sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMessagesNormal")
        End Try
        Return Nothing
    End Function

    Public Function GetMessagesNormal(ByVal startTime As Date, ByVal endTime As Date, ByVal sqlConn As SqlConnection) As List(Of ClassSendMsg)
        Try
            ' With no terminal list, every terminal that has a Vehicle row is included. The ORDER
            ' BY has no direction keyword, so it sorts ascending like the other queries.
            Dim sqlStr As String = "SELECT  Messages.*, Vehicle.VehicleNO,Vehicle.VehicleSN,  vehicle.SimNO  FROM         Messages INNER JOIN  Vehicle ON Messages.TerminalID = Vehicle.TerminalID  WHERE Messages.recdate>'" & ToSqlDateText(startTime) & "' and Messages.recdate <'" & ToSqlDateText(endTime) & "' order by messages.RecDate"
            Using sdr = SqlGetReader(sqlConn, sqlStr, "GetMessagesNormal")
                If sdr Is Nothing Then
                    Return Nothing
                End If
                Dim tmpList As New List(Of ClassSendMsg)
                While sdr.Read()
                    Dim cMsg As ClassSendMsg = GetSendMsgFromReader(sdr)
                    If cMsg IsNot Nothing Then
                        cMsg.Vno = isStrDbNullReturnEmpty(sdr, "VehicleNO")
                        cMsg.VehicleSN = isIntDbNull(sdr, "VehicleSN")
                        cMsg.driverWorkInfo = isStrDbNullReturnEmpty(sdr, "SimNO")
                        tmpList.Add(cMsg)
                    End If
                End While
                Return tmpList
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMessagesNormal")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps one message row onto the fields of a ClassSendMsg. The message text goes into
    ''' MyRemoteHostIP, messageNum into MyRecBytesTotal and sendPhone into MySendInfoSeq. The
    ''' protocol number is set to AckInfo.RecMessage and the port to 0.
    ''' </summary>
    Public Function GetSendMsgFromReader(ByVal r As SqlDataReader) As ClassSendMsg
        Try
            Dim csm As New ClassSendMsg
            With csm
                .MyProtocolNo = AckInfo.RecMessage
                ' CULng throws on a NULL or negative messageNum. The catch then returns Nothing,
                ' and the callers skip that row.
                .MyRecBytesTotal = CULng(r.Item("messageNum"))
                .MyRemoteHostIP = isStrDbNullReturnEmpty(r, "message")
                .MyRemotePort = 0
                .MySendInfoSeq = isStrDbNullReturnEmpty(r, "sendPhone")
                .MyTerminalID = isStrDbNullReturnEmpty(r, "terminalid")
                ' A missing column name makes the reader throw, which also ends in Nothing for
                ' this row.
                .MyRecDate = isDateDbNull(r, "recdate")
            End With
            Return csm
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendMsgFromReader")
        End Try
        Return Nothing
    End Function

End Class
