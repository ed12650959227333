' Runs the alert stored procedures: delete by sn, write to the real-time table or the monthly
' table, and read lists by user name or terminal id. Each operation has an overload that opens and
' disposes its own connection from the constructor's string and passes it to an overload that uses
' a caller-supplied open connection. That second form lets several calls share one connection.
' Errors are logged at Critical level and become False, Nothing, or, for the WritePAlert subs, no
' signal at all; nothing is rethrown. Read results are built row by row through
' GetPAlertFromReader.
Imports System.Data.SqlClient
Public Class ClassPAlertManager
    ''' <summary>
    ''' Connection string from the constructor; only the overloads without a SqlConnection parameter
    ''' use it.
    ''' </summary>
    Private sqlConStr As String = String.Empty
    Public Sub New(ByVal dbStr As String)
        sqlConStr = dbStr
    End Sub
    ''' <summary>
    ''' 根据SN删除一条报警记录
    ''' </summary>
    ''' <param name="sn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteFromPAlert(ByVal sn As Integer) As Boolean
        ' A new connection is opened per call, and Using closes it even when Return leaves from
        ' inside. The inner overload catches its own errors, so this catch mainly sees a failure
        ' to open the connection, and the method then returns False.
        Try
            Using c As New SqlConnection(sqlConStr)
                c.Open()
                Return DeleteFromPAlert(sn, c)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFromPAlert")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 根据SN删除一条报警记录
    ''' </summary>
    ''' <param name="sn"></param>
    ''' <param name="sqlConn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteFromPAlert(ByVal sn As Integer, ByVal sqlConn As SqlConnection) As Boolean
        ' The caller's connection must already be open and is left open. True only means the
        ' procedure ran without an exception, so deleting an sn that does not exist still returns
        ' True.
        Try
            Using cmd As New SqlCommand
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .CommandText = "PAlertDeleteBySN"
                    .Parameters.AddWithValue("@sn", sn)
                    ' The affected-row count is discarded; only an exception signals failure.
                    .ExecuteNonQuery()
                End With
                Return True
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteFromPAlert")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 写新的静默信息到月表
    ''' </summary>
    ''' <param name="alertDate"></param>
    ''' <param name="terminalid"></param>
    ''' <param name="alertContent"></param>
    ''' <param name="alertSource"></param>
    ''' <param name="alertPhone"></param>
    ''' <param name="alertDst"></param>
    ''' <param name="other"></param>
    ''' <param name="isRead"></param>
    ''' <remarks></remarks>
    Public Function WritePAlertMonth(ByVal alertDate As Date, ByVal terminalid As String, ByVal alertContent As String, ByVal alertSource As String, _
                               ByVal alertPhone As String, ByVal alertDst As String, ByVal other As String, ByVal isRead As Boolean) As Boolean
        Try
            Using c As New SqlConnection(sqlConStr)
                c.Open()
                ' The connection is the first argument here, whereas DeleteFromPAlert and the read
                ' methods take it last.
                Return WritePAlertMonth(c, alertDate, terminalid, alertContent, alertSource, alertPhone, alertDst, other, isRead)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WritePAlertMonth")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 写新的静默信息到月表
    ''' </summary>
    ''' <param name="alertDate"></param>
    ''' <param name="terminalid"></param>
    ''' <param name="alertContent"></param>
    ''' <param name="alertSource"></param>
    ''' <param name="alertPhone"></param>
    ''' <param name="alertDst"></param>
    ''' <param name="other"></param>
    ''' <param name="isRead"></param>
    ''' <remarks></remarks>
    Public Function WritePAlertMonth(ByVal sqlConn As SqlConnection, ByVal alertDate As Date, ByVal terminalid As String, ByVal alertContent As String, ByVal alertSource As String, _
                               ByVal alertPhone As String, ByVal alertDst As String, ByVal other As String, ByVal isRead As Boolean) As Boolean
        ' Unlike WritePAlert, this also sends isRead plus readDate and systemTime. Both dates are
        ' taken from Now at call time, so readDate is Now even when isRead is False.
        Try
            Using cmd As New SqlCommand
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .CommandText = "PAlertWriteMonth"
                    .Parameters.AddWithValue("@terminalid", terminalid)
                    .Parameters.AddWithValue("@alertContent", alertContent)
                    .Parameters.AddWithValue("@alertSource", alertSource)
                    .Parameters.AddWithValue("@alertPhone", alertPhone)
                    .Parameters.AddWithValue("@alertDst", alertDst)
                    .Parameters.AddWithValue("@alertDate", alertDate)
                    .Parameters.AddWithValue("@other", other)
                    .Parameters.AddWithValue("@isRead", isRead)
                    .Parameters.AddWithValue("@readDate", Now)
                    .Parameters.AddWithValue("@systemTime", Now)
                    .ExecuteNonQuery()
                End With
                Return True
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WritePAlertMonth")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' 写新的静默信息到实时表中
    ''' </summary>
    ''' <param name="alertDate"></param>
    ''' <param name="terminalid"></param>
    ''' <param name="alertContent"></param>
    ''' <param name="alertSource"></param>
    ''' <param name="alertPhone"></param>
    ''' <param name="alertDst"></param>
    ''' <param name="other"></param>
    ''' <remarks></remarks>
    Public Sub WritePAlert(ByVal alertDate As DateTime, ByVal terminalid As String, ByVal alertContent As String, ByVal alertSource As String, _
                                   ByVal alertPhone As String, ByVal alertDst As String, ByVal other As String)
        ' No result is returned; a failed write is only logged.
        Try
            Using c As New SqlConnection(sqlConStr)
                c.Open()
                WritePAlert(c, alertDate, terminalid, alertContent, alertSource, alertPhone, alertDst, other)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WritePAlert")
        End Try
    End Sub
    ''' <summary>
    ''' If pa is Nothing, reading .alertDate throws, and the exception is logged here. Only seven of
    ''' the alert's fields are forwarded: AlertSn, isRead, readDate and systemTime are not sent.
    ''' </summary>
    Public Sub WritePAlert(ByVal pa As ClassPAlert)
        Try
            With pa
                WritePAlert(.alertDate, .terminalid, .alertContent, .alertSource, .alertPhone, .alertDst, .other)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WritePAlert")
        End Try
    End Sub
    ''' <summary>
    ''' Same as the overload above, but on the caller's open connection, which stays open.
    ''' </summary>
    Public Sub WritePAlert(ByVal sqlConn As SqlConnection, ByVal pa As ClassPAlert)
        Try
            With pa
                WritePAlert(sqlConn, .alertDate, .terminalid, .alertContent, .alertSource, .alertPhone, .alertDst, .other)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WritePAlert")
        End Try
    End Sub
    ''' <summary>
    ''' 写新的静默信息到实时表中
    ''' </summary>
    ''' <param name="alertDate"></param>
    ''' <param name="terminalid"></param>
    ''' <param name="alertContent"></param>
    ''' <param name="alertSource"></param>
    ''' <param name="alertPhone"></param>
    ''' <param name="alertDst"></param>
    ''' <param name="other"></param>
    ''' <remarks></remarks>
    Public Sub WritePAlert(ByVal sqlConn As SqlConnection, ByVal alertDate As DateTime, ByVal terminalid As String, ByVal alertContent As String, ByVal alertSource As String, _
                                   ByVal alertPhone As String, ByVal alertDst As String, ByVal other As String)
        Try
            Using cmd As New SqlCommand
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .CommandText = "PAlertWrite"
                    .Parameters.AddWithValue("@terminalid", terminalid)
                    .Parameters.AddWithValue("@alertContent", alertContent)
                    .Parameters.AddWithValue("@alertSource", alertSource)
                    .Parameters.AddWithValue("@alertPhone", alertPhone)
                    .Parameters.AddWithValue("@alertDst", alertDst)
                    .Parameters.AddWithValue("@alertDate", alertDate)
                    .Parameters.AddWithValue("@other", other)
                    ' Any error is caught and logged below, so the caller cannot tell whether the
                    ' row was written.
                    .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WritePAlert")
        End Try
    End Sub
    ''' <summary>
    ''' 获取某个用户的静默信息列表
    ''' </summary>
    ''' <param name="username"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPAlertByUsername(ByVal username As String) As List(Of ClassPAlert)
        ' Returns Nothing when the connection cannot be opened but an empty list when the user has
        ' no alerts, so callers must check for Nothing before using the list.
        Try
            Using c As New SqlConnection(sqlConStr)
                c.Open()
                Return GetPAlertByUsername(username, c)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPAlertByUsername")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 获取某个用户的静默信息列表
    ''' </summary>
    ''' <param name="userName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPAlertByUsername(ByVal userName As String, ByVal sqlConn As SqlConnection) As List(Of ClassPAlert)
        Try
            Using cmd As New SqlCommand
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .CommandText = "PAlertReadByUsername"
                    .Parameters.AddWithValue("@username", userName)
                    ' Created before reading, so a query with no rows gives an empty list rather
                    ' than Nothing.
                    Dim ls As New List(Of ClassPAlert)
                    ' The reader is disposed before the list is returned, which frees the caller's
                    ' connection for its next command.
                    Using r As SqlDataReader = .ExecuteReader()
                        While r.Read()
                            Dim pa = GetPAlertFromReader(r)
                            ' GetPAlertFromReader returns Nothing for a row it cannot map. Such
                            ' rows are skipped, so the list can hold fewer items than the rows
                            ' read.
                            If Not pa Is Nothing Then
                                ls.Add(pa)
                            End If
                        End While
                    End Using
                    ' Returning inside With and Using still disposes the command.
                    Return ls
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPAlertByUsername")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据结点编码获取静默信息
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPAlertByTerminalid(ByVal tid As String) As List(Of ClassPAlert)
        Try
            Using c As New SqlConnection(sqlConStr)
                c.Open()
                Return GetPAlertByTerminalid(tid, c)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPAlertByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 根据结点编码获取静默信息
    ''' </summary>
    ''' <param name="tid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPAlertByTerminalid(ByVal tid As String, ByVal sqlConn As SqlConnection) As List(Of ClassPAlert)
        ' Same pattern as GetPAlertByUsername, filtered on the terminal id instead.
        Try
            Using cmd As New SqlCommand
                With cmd
                    .CommandType = CommandType.StoredProcedure
                    .Connection = sqlConn
                    .CommandText = "PAlertReadByTid"
                    .Parameters.AddWithValue("@terminalid", tid)
                    Dim ls As New List(Of ClassPAlert)
                    Using r As SqlDataReader = .ExecuteReader()
                        While r.Read()
                            Dim pa = GetPAlertFromReader(r)
                            If Not pa Is Nothing Then
                                ls.Add(pa)
                            End If
                        End While
                    End Using
                    Return ls
                End With
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPAlertByTerminalid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' 创建ClassPAlert对象
    ''' </summary>
    ''' <param name="r"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetPAlertFromReader(ByVal r As SqlDataReader) As ClassPAlert
        ' Columns are read by name from the reader's current row, so the caller must already have
        ' called Read. A missing column or a failed conversion makes the whole row return Nothing
        ' after logging.
        Try
            Dim pa As New ClassPAlert
            With pa
                .alertContent = isStrDbNull(r, "alertContent")
                .alertDate = isDateDbNull(r, "alertDate")
                .alertDst = isStrDbNull(r, "alertDst")
                .alertPhone = isStrDbNull(r, "alertPhone")
                ' AlertSn is the one column read without a DBNull helper: a null value makes CInt
                ' throw, and that row is logged and dropped.
                .AlertSn = CInt(r("AlertSn"))
                .alertSource = isStrDbNull(r, "alertSource")
                .isRead = isBooleanDbNull(r, "isRead")
                .other = isStrDbNull(r, "other")
                .readDate = isDateDbNull(r, "readDate")
                .systemTime = isDateDbNull(r, "systemTime")
                .terminalid = isStrDbNull(r, "terminalid")
            End With
            Return pa
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetPAlertFromReader")
        End Try
        Return Nothing
    End Function
End Class
