' Stores and loads mail-sending settings rows in the MailSetting table of a SQL Server database.
' ClassMailSettingManager offers each operation as a pair of overloads. The connection-string
' overload opens and disposes its own connection and hands it to the SqlConnection overload, which
' runs the statement on a connection the caller owns. ClassMailSetting carries one row: its
' recipients are kept as a List(Of String), but they are written to and read from the mailToList
' column as one comma-joined string through mailToString. Failures are logged as Critical through
' My.Application.Log and reported as -1 for writes or Nothing for reads, never rethrown.
Imports System.Data.Sql
Imports System.Data.SqlClient
Public Class ClassMailSettingManager
    Public Function InsertMailSettings(ByVal dbStr As String, ByVal cms As ClassMailSetting) As Integer
        Try
            With cms

                ' The Using block closes the connection on every path, including the early Return.
                ' The inner overload catches its own errors, so this outer Catch mainly sees
                ' failures from opening the connection.
                Using sqlConn As New SqlConnection(dbStr)
                    sqlConn.Open()
                    Return InsertMailSettings(sqlConn, cms)
                End Using

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertMailSettings")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs on the caller's connection and leaves it open afterward; returns the row count from
    ''' ExecuteNonQuery, normally 1.
    ''' </summary>
    Public Function InsertMailSettings(ByVal sqlConn As SqlConnection, ByVal cms As ClassMailSetting) As Integer
        Try
            With cms
                Dim sqlcmd As String = "INSERT INTO MailSetting " &
                    "(sendTimer1, smtpServer, smtpPort, smtpUsername, smtpUserPass, mailFrom, mailToList, sendTimer2)" &
                    "VALUES (@sendTimer1,@smtpServer,@smtpPort,@smtpUsername,@smtpUserPass,@mailFrom,@mailToList,@sendTimer2)"

                ' Opens the connection only if the caller has not, so callers may pass either an
                ' open or a closed connection.
                If sqlConn.State <> ConnectionState.Open Then sqlConn.Open()
                Using command As New SqlCommand(sqlcmd, sqlConn)
                    command.Parameters.AddWithValue("@sendTimer1", If(.sendTimer1, ""))
                    ' Trim from Microsoft.VisualBasic returns an empty string for Nothing, so
                    ' these text fields are stored trimmed and never NULL; the update path stores
                    ' them untrimmed.
                    command.Parameters.AddWithValue("@smtpServer", Trim(.smtpServer))
                    command.Parameters.AddWithValue("@smtpPort", .smtpPort)
                    command.Parameters.AddWithValue("@smtpUsername", Trim(.smtpUsername))
                    command.Parameters.AddWithValue("@smtpUserPass", Trim(.smtpUserPass))
                    command.Parameters.AddWithValue("@mailFrom", Trim(.mailFrom))
                    ' mailToString rebuilds the comma-joined list, e.g. entries {"a", "b"} give
                    ' "a,b"; any CR-LF pairs inside entries are removed before storing.
                    command.Parameters.AddWithValue("@mailToList", .mailToString.Replace(vbNewLine, ""))
                    command.Parameters.AddWithValue("@sendTimer2", If(.sendTimer2, ""))
                    Return command.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertMailSettings")
        End Try
        Return -1
    End Function

    Public Function DeleteMailSettings(ByVal dbStr As String, ByVal cms As ClassMailSetting) As Integer
        Try

            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteMailSettings(sqlConn, cms)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteMailSettings")
        End Try
        Return -1
    End Function

    Public Function DeleteMailSettings(ByVal sqlConn As SqlConnection, ByVal cms As ClassMailSetting) As Integer
        Try
            ' sn is an Integer, so the statement is the fixed prefix followed by its decimal
            ' digits, e.g. sn 12 gives "... where sn=12"; the result of
            ' ModuleSql.SqlExecuteNonQuery is passed back unchanged.
            Dim sqlcmd As String = " delete from mailSetting where sn=" & cms.sn
            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sqlcmd)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteMailSettings")
        End Try
        Return -1
    End Function

    Public Function UpdateMailSettings(ByVal dbStr As String, ByVal cms As ClassMailSetting) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateMailSettings(sqlConn, cms)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateMailSettings")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Matches the row on cms.sn. The result is 0 when no row has that sn, so 0 ("nothing changed")
    ''' stays distinct from the -1 failure value.
    ''' </summary>
    Public Function UpdateMailSettings(ByVal sqlConn As SqlConnection, ByVal cms As ClassMailSetting) As Integer
        Try
            Dim sqlcmd As String = "UPDATE MailSetting SET " &
                " sendTimer1 =@sendTimer1, smtpServer =@smtpServer, smtpPort =@smtpPort, smtpUsername =@smtpUsername, smtpUserPass =@smtpUserPass, mailFrom =@mailFrom, mailToList =@mailToList ,sendTimer2=@sendTimer2" &
                " where sn=@sn"
            If sqlConn.State <> ConnectionState.Open Then sqlConn.Open()
            Using command As New SqlCommand(sqlcmd, sqlConn)
                ' Unlike the insert path, text values are not trimmed here; only Nothing is
                ' replaced by an empty string, so surrounding spaces in a setting survive an
                ' update.
                command.Parameters.AddWithValue("@sendTimer1", If(cms.sendTimer1, ""))
                command.Parameters.AddWithValue("@smtpServer", If(cms.smtpServer, ""))
                command.Parameters.AddWithValue("@smtpPort", cms.smtpPort)
                command.Parameters.AddWithValue("@smtpUsername", If(cms.smtpUsername, ""))
                command.Parameters.AddWithValue("@smtpUserPass", If(cms.smtpUserPass, ""))
                command.Parameters.AddWithValue("@mailFrom", If(cms.mailFrom, ""))
                command.Parameters.AddWithValue("@mailToList", cms.mailToString.Replace(vbNewLine, ""))
                command.Parameters.AddWithValue("@sendTimer2", If(cms.sendTimer2, ""))
                command.Parameters.AddWithValue("@sn", cms.sn)
                Return command.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateMailSettings")
        End Try
        Return -1
    End Function


    Public Function GetMailSettings(ByVal dbStr As String) As List(Of ClassMailSetting)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetMailSettings(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMailSettings")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an empty list when the table has no rows and Nothing only after a logged failure, so
    ''' callers can tell the two apart.
    ''' </summary>
    Public Function GetMailSettings(ByVal sqlConn As SqlConnection) As List(Of ClassMailSetting)
        Try
            Dim sqlcmd As String = "SELECT sn, sendTimer1, smtpServer, smtpPort, smtpUsername, smtpUserPass, mailFrom, mailToList, createDate ,sendTimer2 from dbo.MailSetting"
            Dim dbsettings As New List(Of ClassMailSetting)
            Using r As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sqlcmd, "GetMailSettings:" & sqlcmd)
                Do While r.Read
                    Dim mailSt As ClassMailSetting = GetMailSettingFromReader(r)
                    ' A row that fails conversion comes back as Nothing and is left out, so one
                    ' bad row does not discard the others.
                    If Not mailSt Is Nothing Then dbsettings.Add(mailSt)
                Loop
            End Using
            Return dbsettings
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMailSettings")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the current row by column name, so the SELECT must include every column read here,
    ''' including createDate, which the insert never sends.
    ''' </summary>
    Public Function GetMailSettingFromReader(ByVal r As SqlDataReader) As ClassMailSetting
        Try
            Dim ms = New ClassMailSetting
            With ms
                ' Values are assigned through implicit conversion, and a NULL in any of these
                ' columns cannot convert. The exception is then logged and Nothing is returned,
                ' which makes GetMailSettings skip the row.
                .createDate = r("createDate")
                .mailFrom = r("mailFrom")
                ' Assigning mailToString splits the stored string back into mailToList, so "a,b"
                ' becomes two entries.
                .mailToString = r("mailToList").Replace(vbNewLine, "")
                .sendTimer1 = r("sendTimer1")
                .smtpPort = r("smtpPort")
                .smtpServer = r("smtpServer")
                .smtpUsername = r("smtpUsername")
                .smtpUserPass = r("smtpUserPass")
                .sn = r("sn")
                .sendTimer2 = r("sendTimer2")
            End With
            Return ms
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMailSettingFromReader")
        End Try
        Return Nothing
    End Function

End Class

''' <summary>
''' Holds one MailSetting row. sn identifies the row for update and delete, and the two sendTimer
''' fields hold comma-separated number text that SendTimer1List and SendTimer2List parse.
''' </summary>
Public Class ClassMailSetting
    Property sendTimer1 As String
    Property createDate As Date = Now
    Property mailToList As New List(Of String)
    Property mailToString As String
        Get
            ' Prefixes every non-empty entry with a comma and then drops the first character, e.g.
            ' {"a", "", "b"} gives ",a,b" and then "a,b"; an empty list yields "".
            Dim str As String = ""
            For Each s In mailToList
                If s.Length > 0 Then str = str & "," & s
            Next
            If str.Length > 0 Then str = Right(str, str.Length - 1)
            Return str
        End Get
        Set(value As String)
            ' Splits on commas and discards empty pieces, so "a,,b," gives two entries. Pieces are
            ' not trimmed, so "a, b" keeps " b". The value must not be Nothing, since Split is
            ' called on it.
            Dim strs As String() = value.Split(",")
            ' Clearing first makes the setter replace the current recipients rather than append to
            ' them.
            mailToList.Clear()
            For Each s In strs
                If s.Length > 0 Then mailToList.Add(s)
            Next
        End Set
    End Property
    Property mailFrom As String
    Property smtpUserPass As String
    Property smtpUsername As String
    Property smtpPort As Integer
    Property smtpServer As String
    Property sendTimer2 As string

    Public Function SendTimer1List() As List(Of Integer)
        Return ConvertSendTimerstr2List(sendTimer1)
    End Function
    Public Function SendTimer2List() As List(Of Integer)
        Return ConvertSendTimerstr2List(sendTimer2)
    End Function

    ''' <summary>
    ''' Keeps only numeric pieces whose integer value is 0 through 23, e.g. "8,25,x,17" gives {8,
    ''' 17}. A decimal piece such as "8.6" passes IsNumeric and is rounded to 9.
    ''' </summary>
    Private Function ConvertSendTimerstr2List(ByVal sendTimerStr As String) As List(Of Integer)
        ConvertSendTimerstr2List = New List(Of Integer)
        If Not sendTimerStr Is Nothing Then
            Dim sts As String() = sendTimerStr.Split(",")
            For Each s In sts
                If IsNumeric(s) Then
                    Dim i As integer = s
                    If i >= 0 And i < 24 Then
                        ConvertSendTimerstr2List.Add(i)
                    End If
                End If
            Next
        Else
            ' A Nothing string yields {0}, and the check below gives the same result when no piece
            ' survived, so callers always get at least one value.
            ConvertSendTimerstr2List.Add(0)
        End If
        If ConvertSendTimerstr2List.Count = 0 Then ConvertSendTimerstr2List.Add(0)
    End Function
    Property sn As Integer
    Public Overrides Function ToString() As String
        With Me
            ' Joins fields in a fixed order; because mailToString carries its own commas, the
            ' number of comma-separated pieces grows with the recipient count.
            Return .createDate & "," & .mailFrom & "," & .mailToString & "," & .sendTimer1 & "," & .smtpPort & "," & .smtpServer & "," & .smtpUsername & "," & .smtpUserPass & "," & .sn & "," & .sendTimer2
        End With
    End Function

    ''' <summary>
    ''' Seeds the fields with fixed defaults; the Integer 0 given to the sendTimer properties is
    ''' converted to the string "0", which SendTimer1List and SendTimer2List parse to {0}.
    ''' </summary>
    Public Sub New()
        createDate = Now
        mailFrom = "sender@qq.com"
        mailToString = "rec1@qq.com,rec2@qq.com"
        sendTimer2 = 0
        sendTimer1 = 0
        smtpPort = 587
        smtpServer = "smtp.qq.com"
        smtpUsername = "123@qq.com"
        smtpUserPass = "1234"
    End Sub

End Class
