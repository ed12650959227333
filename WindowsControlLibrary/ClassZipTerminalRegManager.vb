''' <summary>
''' Reads and writes rows of the ZipTerminalReg table, keyed by terminal ID. Each overload that
''' takes a connection string opens a connection, hands it to the overload that takes an open
''' connection, and disposes it afterward. Callers can therefore also share one open connection
''' across several calls. Failures are written to My.Application.Log and reported as -1 for writes
''' or Nothing for reads rather than thrown. Insert sets only the ID and address, and the zip is set
''' separately through Update. Insert, UpdateZip and DeleteByTerminalid trim the ID they send, while
''' GetClassByTerminalid sends it as given.
''' </summary>
Public Class ClassZipTerminalRegManager
    Implements InterfaceSqlCommon(Of ClassZipTerminalReg)
    ''' <summary>
    ''' Opens its own connection and disposes it when the call returns. DeleteByTerminalid already
    ''' logs query errors and turns them into -1, so this catch mainly sees failures to connect.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Delete
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return DeleteByTerminalid(sqlconn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalRegManager_DeleteByTerminalid")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes every row with the trimmed terminal ID and returns how many were removed. 0 means no
    ''' match and -1 means the command failed. The caller's connection must already be open, and it
    ''' is left open.
    ''' </summary>
    Public Function DeleteByTerminalid(sqlConn As SqlClient.SqlConnection, t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Delete
        Try
            Dim sql As String = "delete from ZipTerminalReg where terminalID=@terminalID"
            Using cmd As New SqlClient.SqlCommand(sql, sqlConn)
                ' Trim turns a Nothing terminal ID into an empty string, so the parameter is sent
                ' as empty text instead of throwing here.
                cmd.Parameters.AddWithValue("@terminalID", Trim(t.terminalID))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalRegManager_DeleteByTerminalid")
        End Try
        Return -1
    End Function

    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).DeleteByFlag

    End Function

    Public Function DeleteByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).DeleteByFlag

    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same open, delegate and dispose pattern as Delete. Nothing covers no match, an
    ''' unmappable row and a failed connection alike.
    ''' </summary>
    Public Function GetClassByTerminalid(dbStr As String, tid As String) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByTerminalid(sqlConn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByTerminalid")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns only the first matching row. The Return inside the loop still lets the Using blocks
    ''' dispose the reader and command. With no rows the loop never runs and Nothing is returned.
    ''' </summary>
    Public Function GetClassByTerminalid(sqlConn As SqlClient.SqlConnection, tid As String) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassByFlag
        Dim sql As String
        Try
            sql = "select * from ZipTerminalReg where terminalID=@terminalID"
            Using cmd As New SqlClient.SqlCommand(sql, sqlConn)
                ' A Nothing value would leave @terminalID unsupplied, so Nothing is searched as an
                ' empty string. The ID is not trimmed here, so leading or trailing spaces are sent
                ' as given.
                cmd.Parameters.AddWithValue("@terminalID", If(tid, String.Empty))
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    Do While r.Read
                        Return GetClassFromReader(r)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByTerminalid")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Maps the row the reader is currently positioned on, so Read must have returned True first. A
    ''' NULL in any of the five columns makes its conversion throw; the row is then logged and
    ''' Nothing is returned.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlClient.SqlDataReader) As ClassZipTerminalReg Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetClassFromReader
        Try
            Dim zipReg As New ClassZipTerminalReg
            With zipReg
                .createDate = r("createDate")
                ' The text columns are trimmed on the way out, matching the trimming Insert and
                ' UpdateZip apply on the way in.
                .regAddr = Trim(r("regAddr"))
                .sn = r("sn")
                .terminalID = Trim(r("terminalID"))
                .zip = Trim(r("zip"))
            End With

            Return zipReg
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassFromReader")
        End Try

        Return Nothing
    End Function


    Public Function GetListByFlag(dbStr As String, flag As Integer) As System.Collections.Generic.List(Of ClassZipTerminalReg) Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetListByFlag
        Return Nothing


    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As System.Collections.Generic.List(Of ClassZipTerminalReg) Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As System.Collections.Generic.List(Of ClassZipTerminalReg) Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetListByFlag
        Return Nothing


    End Function

    Public Function GetListByFlag(sqlConn As SqlClient.SqlConnection, flag As String) As System.Collections.Generic.List(Of ClassZipTerminalReg) Implements InterfaceSqlCommon(Of ClassZipTerminalReg).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection, delegates and disposes it. Validation and query errors already become -1
    ''' inside the connection overload, so this catch mainly covers failures to connect.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalRegManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns 1 when the row is written and -1 when validation rejects it or the insert fails.
    ''' Only terminalID and regAddr are supplied. zip stays unset until UpdateZip, and sn and
    ''' createDate are not supplied by this statement.
    ''' </summary>
    Public Function Insert(sqlConn As SqlClient.SqlConnection, t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Insert
        Try
            With t
                ' Trim turns Nothing into an empty string, so a missing ID fails this check
                ' instead of throwing. For example, "  0123456789 " trims to 10 characters and
                ' passes, while a 9-character ID returns -1 without touching the database.
                If Trim(.terminalID).Length < 10 Then
                    Return -1
                End If

                ' The address must be at least 3 characters after trimming. For example, " AB "
                ' trims to 2 and returns -1.
                If Trim(.regAddr).Length < 3 Then
                    Return -1
                End If

                Dim sql As String = "INSERT INTO ZipTerminalReg  (terminalID, regAddr)  VALUES     (@terminalID, @regAddr)"
                Using cmd As New SqlClient.SqlCommand(sql, sqlConn)
                    cmd.Parameters.AddWithValue("@terminalID", Trim(.terminalID))
                    cmd.Parameters.AddWithValue("@regAddr", Trim(.regAddr))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalRegManager_Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Update always goes to UpdateZip, so only the zip column changes, for every row with the
    ''' trimmed terminal ID.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Update
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateZip(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalRegManager_Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns the number of rows changed. 0 means no row has that terminal ID and -1 means the
    ''' command failed.
    ''' </summary>
    Public Function UpdateZip(sqlConn As SqlClient.SqlConnection, t As ClassZipTerminalReg) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalReg).Update
        Try
            Dim sql As String = "UPDATE ZipTerminalReg SET zip =@zip where terminalID=@terminalID"
            Using cmd As New SqlClient.SqlCommand(sql, sqlConn)
                ' A Nothing zip is trimmed to an empty string, so it overwrites the stored zip
                ' with empty text rather than NULL.
                cmd.Parameters.AddWithValue("@zip", Trim(t.zip))
                cmd.Parameters.AddWithValue("@terminalID", Trim(t.terminalID))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalRegManager_Update")
        End Try
        Return -1
    End Function
End Class
