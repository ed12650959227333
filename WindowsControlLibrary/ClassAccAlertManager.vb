' Keeps per-terminal ACC alert settings in a table keyed by terminal id, and raises an event when
' an incoming position message shows an ignition state that a setting watches for. ReadConfig
' fills the table from AccAlertSet joined to Vehicle. AddConfig and RemoveConfig keep it in step
' afterwards, and BatchRec consults it for each message. The other methods read and write
' AccAlertSet and AccAlertSetTmp in pairs: the string overload opens a connection, calls the
' SqlConnection overload and disposes the connection. Failures are logged as critical under the
' method's name instead of being thrown, and the return value then signals failure.
Imports System.Data.SqlClient
Public Class ClassAccAlertManager
    ''' <summary>
    ''' Maps each terminal id to its ClassAccAlert. Hashtable.Synchronized makes each single read or
    ''' write on it thread-safe.
    ''' </summary>
    Dim accAlertSetHash As Hashtable
    Public Sub New()
        accAlertSetHash = Hashtable.Synchronized(New Hashtable())
    End Sub
    ''' <summary>
    ''' Loads every setting that has a matching Vehicle row. Hashtable.Add throws on a terminal id
    ''' already in the table, and nothing here catches that. So a second call without clearing, or
    ''' two settings sharing a terminal id, stops the load at that entry.
    ''' </summary>
    Public Sub ReadConfig(ByVal dbStr As String)
        Dim aaSet As List(Of ClassAccAlert) = GetAccAlertSet(dbStr)
        ' GetAccAlertSet returns Nothing after a logged failure, and in that case the table is
        ' left as it was.
        If aaSet IsNot Nothing Then
            For Each aa As ClassAccAlert In aaSet
                accAlertSetHash.Add(aa.Terminalid, aa)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Drops the entry for the setting's terminal id. A null setting or an unknown id leaves the
    ''' table unchanged.
    ''' </summary>
    Public Sub RemoveConfig(ByVal aa As ClassAccAlert)
        If aa IsNot Nothing Then
            If accAlertSetHash.ContainsKey(aa.Terminalid) Then
                accAlertSetHash.Remove(aa.Terminalid)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inserts or replaces by terminal id, so the most recently added setting for a terminal is the
    ''' one BatchRec uses.
    ''' </summary>
    Public Sub AddConfig(ByVal aa As ClassAccAlert)
        If aa IsNot Nothing Then
            If accAlertSetHash.ContainsKey(aa.Terminalid) = False Then
                accAlertSetHash.Add(aa.Terminalid, aa)
            Else
                accAlertSetHash(aa.Terminalid) = aa
            End If
        End If
    End Sub
    ''' <summary>
    ''' Handlers get a clone of the message carrying the alert bit, not the instance that BatchRec
    ''' goes on to rewrite.
    ''' </summary>
    Public Event accAlert(ByVal sender As Object, ByVal sm As ClassSendMsg)
    ''' <summary>
    ''' Checks one received message against the table. Only RecAccPosition and DisAccPosition
    ''' messages from a terminal in the table are considered, and CheckIsNeedAlert decides whether
    ''' the setting applies at all. alertInterval is the minimum gap in seconds between alerts for
    ''' the same terminal, measured from the setting's AlertDate.
    ''' </summary>
    Public Sub BatchRec(ByVal sm As ClassSendMsg, ByVal alertInterval As Int32)
        Try
            Select Case sm.MyProtocolNo
                Case AckInfo.RecAccPosition, AckInfo.DisAccPosition
                    Dim terminalid As String = sm.MyTerminalID
                    If accAlertSetHash.ContainsKey(terminalid) Then
                        Dim ac As ClassAccAlert = accAlertSetHash(terminalid)
                        Dim isNeedCheck As Boolean = ac.CheckIsNeedAlert(sm)
                        If isNeedCheck Then
                            Dim isAlert As Boolean = False
                            ' accOffAlert pairs with the 熄火 state and alert bit 解封报警. The next
                            ' block pairs accOnAlert with 点火 and 封存报警.
                            If ac.accOffAlert And sm.IsPowerOn = EnumIsPowerOn.熄火 Then
                                ' The test is strictly greater than. With alertInterval 60 and
                                ' AlertDate at 10:00:00, a message at 10:00:45 gives 45 and is
                                ' skipped, while one at 10:01:01 gives 61 and raises an alert.
                                If DateDiff(DateInterval.Second, ac.AlertDate, Now) > alertInterval Then
                                    ' AlertDate is stamped before the event is raised, which
                                    ' starts the quiet period. Writing the setting back keeps the
                                    ' table entry holding the new time.
                                    ac.AlertDate = Now
                                    accAlertSetHash(terminalid) = ac
                                    ' The remote IP and received byte total are saved before
                                    ' SetAlertType runs and written back after the event, so sm
                                    ' ends with the values it arrived with.
                                    Dim ip As String = sm.MyRemoteHostIP
                                    Dim tb As ULong = sm.MyRecBytesTotal
                                    SetAlertType(sm, EnumAlertBit.解封报警)
                                    RaiseEvent accAlert(Me, sm.Clone)
                                    ' sm is changed in place, so after an alert the caller's
                                    ' message carries RecIntervalPosition instead of the ACC
                                    ' protocol number. The clone handed to handlers was taken
                                    ' before this change.
                                    sm.MyProtocolNo = AckInfo.RecIntervalPosition
                                    sm.MyRemoteHostIP = ip
                                    sm.MyRecBytesTotal = tb
                                End If
                            End If
                            ' Both checks read the same AlertDate, so an alert from either one
                            ' also holds back the other for alertInterval seconds.
                            If ac.accOnAlert And sm.IsPowerOn = EnumIsPowerOn.点火 Then
                                If DateDiff(DateInterval.Second, ac.AlertDate, Now) > alertInterval Then
                                    ac.AlertDate = Now
                                    accAlertSetHash(terminalid) = ac
                                    Dim ip As String = sm.MyRemoteHostIP
                                    Dim tb As ULong = sm.MyRecBytesTotal
                                    SetAlertType(sm, EnumAlertBit.封存报警)
                                    RaiseEvent accAlert(Me, sm.Clone)
                                    sm.MyProtocolNo = AckInfo.RecIntervalPosition
                                    sm.MyRemoteHostIP = ip
                                    sm.MyRecBytesTotal = tb
                                End If
                            End If
                        End If
                    End If
                ' Any other protocol number returns at once and leaves sm untouched.
                Case Else : Exit Sub
            End Select
        Catch ex As Exception
            ' An exception from the lookup, CheckIsNeedAlert, SetAlertType or an event handler is
            ' logged here and never reaches the caller.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRec")
        End Try
    End Sub
    ''' <summary>
    ''' Clears the staging table. If opening the connection fails, this overload reaches End
    ''' Function without a Return and yields 0, while the connection overload returns -1 on failure.
    ''' </summary>
    Public Function DeleteAccAlertSetTmp(ByVal dbStr As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteAccAlertSetTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteAccAlertSetTmp")
        End Try
    End Function
    Public Function DeleteAccAlertSetTmp(ByVal sqlConn As SqlConnection) As Integer
        Try
            Dim command As String = "truncate table accAlertSetTmp"
            Return SqlExecuteNonQuery(sqlConn, command)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteAccAlertSetTmp")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened or the inner read fails.
    ''' </summary>
    Public Function GetAccAlertSetFromTmp(ByVal dbStr As String) As List(Of ClassAccAlert)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetAccAlertSetFromTmp(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetFromTmp")
        End Try
    End Function
    ''' <summary>
    ''' Reads the staged settings. Rows are mapped without a terminal id because no Vehicle join is
    ''' made, and each one also gets oprState from its staging row. A row that fails to map is
    ''' skipped, but a failure reading oprState abandons the whole list and returns Nothing.
    ''' </summary>
    Public Function GetAccAlertSetFromTmp(ByVal sqlConn As SqlConnection) As List(Of ClassAccAlert)
        Try
            Dim sqlQuery As String = "SELECT * from AccAlertSetTmp"
            Dim aaSet As List(Of ClassAccAlert) = New List(Of ClassAccAlert)
            Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, sqlQuery, "GetAccAlertSetFromTmp")
                While sqlReader.Read
                    Dim aa As ClassAccAlert = GetAccAlertFromReader(sqlReader, False)
                    If aa IsNot Nothing Then
                        aa.OprState = sqlReader("oprState")
                        aaSet.Add(aa)
                    End If
                End While
            End Using
            Return aaSet
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetFromTmp")
        End Try
        Return Nothing
    End Function
    Public Function DeleteAccAlertSetByVehiclesn(ByVal dbStr As String, ByVal aa As ClassAccAlert) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteAccAlertSetByVehiclesn(sqlConn, aa)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteAccAlertSetByVehiclesn")
        End Try
    End Function
    Public Function DeleteAccAlertSetByVehiclesn(ByVal sqlConn As SqlConnection, ByVal aa As ClassAccAlert) As Integer
        Try
            With aa
                ' Deletes every AccAlertSet row for the setting's vehicle serial.
                Dim sqlCmd As String = "delete from accAlertSet where vehiclesn=" & aa.Vehiclesn
                Return SqlExecuteNonQuery(sqlConn, sqlCmd)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteAccAlertSetByVehiclesn")
        End Try
        Return -1
    End Function
    Public Function UpdateAccAlertSetByVehicleSn(ByVal dbStr As String, ByVal aa As ClassAccAlert) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateAccAlertSetByVehicleSn(sqlConn, aa)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateAccAlertSetByVehicleSn")
        End Try
    End Function
    ''' <summary>
    ''' Rewrites the editable columns of the rows for the setting's vehicle serial and leaves Sn and
    ''' createDate untouched. DenyTime has its single quotes doubled so it stays one SQL literal.
    ''' The result is what InsertAccAlertSet tests to decide whether an insert is still needed.
    ''' </summary>
    Public Function UpdateAccAlertSetByVehicleSn(ByVal sqlConn As SqlConnection, ByVal aa As ClassAccAlert) As Integer
        Try
            With aa
                ' Booleans are written as 'True'/'False', which SQL Server converts to bit. Dates
                ' are written in invariant ISO 8601 form, so any client culture is read the same.
                Dim sqlCmd As String = "UPDATE AccAlertSet SET" _
                & " startDate ='" & ToSqlDateText(aa.StartDate) _
                & "', endDate ='" & ToSqlDateText(aa.endDate) _
                & "', denyTime ='" & Replace(aa.DenyTime, "'", "''") _
                & "', isEnabled ='" & aa.isEnabled _
                & "', centersn =" & aa.centersn _
                & ", accOnAlert ='" & aa.accOnAlert _
                & "', accOffAlert ='" & aa.accOffAlert _
                & "' where vehiclesn=" & aa.Vehiclesn
                Return SqlExecuteNonQuery(sqlConn, sqlCmd)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateAccAlertSetByVehicleSn")
        End Try
        Return -1
    End Function
    Public Function InsertAccAlertSet(ByVal dbStr As String, ByVal aa As ClassAccAlert) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return InsertAccAlertSet(sqlConn, aa)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertAccAlertSet")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Works as an upsert: an update is tried first, and any positive result returns 1 without
    ''' inserting. A result of 0 or less falls through to the INSERT, and that includes -1 from a
    ''' logged update failure. The INSERT supplies vehiclesn plus every column that the UPDATE sets.
    ''' </summary>
    Public Function InsertAccAlertSet(ByVal sqlConn As SqlConnection, ByVal aa As ClassAccAlert) As Integer
        Try
            With aa
                Dim updateRes As Int32 = UpdateAccAlertSetByVehicleSn(sqlConn, aa)
                If updateRes > 0 Then Return 1
                Dim sqlCmd As String = "INSERT INTO AccAlertSet (vehiclesn, startDate, endDate, denyTime, isEnabled, centersn, accOnAlert, accOffAlert)" _
                    & "VALUES (" & aa.Vehiclesn _
                    & ",'" & ToSqlDateText(aa.StartDate) _
                    & "','" & ToSqlDateText(aa.endDate) _
                    & "','" & Replace(aa.DenyTime, "'", "''") _
                    & "','" & aa.isEnabled _
                    & "'," & aa.centersn _
                    & ",'" & aa.accOnAlert _
                    & "','" & aa.accOffAlert & "')"
                Return SqlExecuteNonQuery(sqlConn, sqlCmd)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertAccAlertSet")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns Nothing if the connection cannot be opened.
    ''' </summary>
    Public Function GetAccAlertSetByTerminalid(ByVal dbStr As String, ByVal terminalid As String) As ClassAccAlert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetAccAlertSetByTerminalid(sqlConn, terminalid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetByTerminalid")
        End Try
    End Function
    Public Function GetAccAlertSetByTerminalid(ByVal sqlConn As SqlConnection, ByVal terminalid As String) As ClassAccAlert
        Try
            ' Looks the setting up through the Vehicle join, doubling single quotes in the
            ' terminal id. Returns the first row that maps, or Nothing when no row does.
            Dim sqlQuery As String = "SELECT AccAlertSet.*, Vehicle.TerminalID FROM  AccAlertSet INNER JOIN Vehicle ON AccAlertSet.vehiclesn = Vehicle.VehicleSN where Vehicle.TerminalID='" & Replace(terminalid, "'", "''") & "'"
            Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, sqlQuery, "GetAccAlertSetByTerminalid")
                While sqlReader.Read
                    Dim aa As ClassAccAlert = GetAccAlertFromReader(sqlReader, True)
                    If aa IsNot Nothing Then
                        Return aa
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetByTerminalid")
        End Try
        Return Nothing
    End Function
    Public Function GetAccAlertSetByCentersn(ByVal dbStr As String, ByVal csn As Int32) As List(Of ClassAccAlert)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetAccAlertSetByCentersn(sqlConn, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetByCentersn")
        End Try
    End Function
    Public Function GetAccAlertSetByCentersn(ByVal sqlConn As SqlConnection, ByVal csn As Int32) As List(Of ClassAccAlert)
        Try
            ' Uses the same join filtered by centersn. Because csn is an Int32, it is written into
            ' the query as a plain number.
            Dim sqlQuery As String = "SELECT AccAlertSet.*, Vehicle.TerminalID FROM  AccAlertSet INNER JOIN Vehicle ON AccAlertSet.vehiclesn = Vehicle.VehicleSN where AccAlertSet.centersn=" & csn
            Dim aaSet As List(Of ClassAccAlert) = New List(Of ClassAccAlert)
            Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, sqlQuery, "GetAccAlertSetByCentersn")
                While sqlReader.Read
                    Dim aa As ClassAccAlert = GetAccAlertFromReader(sqlReader, True)
                    If aa IsNot Nothing Then aaSet.Add(aa)
                End While
            End Using
            Return aaSet
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertSetByCentersn")
        End Try
        Return Nothing
    End Function
    Public Function GetAccAlertSet(ByVal dbStr As String) As List(Of ClassAccAlert)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetAccAlertSet(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertSet")
        End Try
    End Function
    Public Function GetAccAlertSet(ByVal sqlConn As SqlConnection) As List(Of ClassAccAlert)
        Try
            ' Returns only settings with a matching Vehicle row, so a setting whose vehicle is
            ' missing is never loaded into the table.
            Dim sqlQuery As String = "SELECT AccAlertSet.*, Vehicle.TerminalID FROM  AccAlertSet INNER JOIN Vehicle ON AccAlertSet.vehiclesn = Vehicle.VehicleSN"
            Dim aaSet As List(Of ClassAccAlert) = New List(Of ClassAccAlert)
            Using sqlReader As SqlDataReader = SqlGetReader(sqlConn, sqlQuery, "GetAccAlertSet")
                While sqlReader.Read
                    Dim aa As ClassAccAlert = GetAccAlertFromReader(sqlReader, True)
                    If aa IsNot Nothing Then aaSet.Add(aa)
                End While
            End Using
            Return aaSet
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertSet")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps the current row. isContainsTid must be True only when the query selected TerminalID, or
    ''' the column lookup throws. Columns are converted by late binding, so a DBNull in the boolean,
    ''' number or date columns throws, and the row yields Nothing.
    ''' </summary>
    Public Function GetAccAlertFromReader(ByVal r As SqlDataReader, ByVal isContainsTid As Boolean) As ClassAccAlert
        Try
            Dim aa As ClassAccAlert = New ClassAccAlert
            With aa
                .accOffAlert = r("accOffAlert")
                .accOnAlert = r("accOnAlert")
                .centersn = r("centersn")
                .createDate = r("createDate")
                .DenyTime = r("DenyTime")
                ' The end date is widened to 23:59:59 of its day, so a range covers its whole last
                ' day. For example, a stored end time of 08:30 becomes 23:59:59 on the same day.
                Dim d As DateTime = r("endDate")
                .endDate = New DateTime(d.Year, d.Month, d.Day, 23, 59, 59)
                .isEnabled = r("isEnabled")
                .Sn = r("Sn")
                ' The start moves to 00:00:01 of its day whatever time was stored, so a stored
                ' 14:20 becomes 00:00:01.
                d = r("StartDate")
                .StartDate = New DateTime(d.Year, d.Month, d.Day, 0, 0, 1)
                .Vehiclesn = r("Vehiclesn")
                If isContainsTid Then .Terminalid = r("Terminalid")
            End With
            Return aa
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAccAlertFromReader")
        End Try
        ' Every caller here treats Nothing as a row to skip.
        Return Nothing
    End Function
End Class
