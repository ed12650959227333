''' <summary>
''' Stores user advice records in the userAdvise SQL table and reads them back. ClassUserAdvise is a
''' plain record whose createDate is stamped with the current time when it is constructed, and
''' ClassUserAdviseManager maps it to and from table rows. Each working operation comes as a pair:
''' the overload taking a connection string opens and disposes its own connection, then delegates to
''' the overload taking an already open SqlConnection, which builds a parameterised command. Every
''' row read passes through GetClassFromReader. Failures are logged through My.Application.Log and
''' reported to the caller as Nothing or -1 rather than thrown.
''' </summary>
Public Class ClassUserAdvise

    ''' <summary>
    ''' Stamps the record with the local clock time, so createDate holds a real time even if the
    ''' caller never sets it.
    ''' </summary>
    Public Sub New()
        Me.createDateValue = Now
    End Sub
    Public Property id As Integer

    Public Property userName As String

    Public Property advise As String

    Private createDateValue As Date

    ''' <summary>
    ''' Backed by the field set in the constructor; rows loaded by GetClassFromReader overwrite it
    ''' with the stored column value.
    ''' </summary>
    Public Property createDate As Date
        Get
            Return Me.createDateValue
        End Get
        Set(ByVal value As Date)
            Me.createDateValue = value
        End Set
    End Property

    ''' <summary>
    ''' Written to the src column as a single byte, so a value outside 0 to 255 makes CByte in
    ''' Insert throw and the insert returns -1.
    ''' </summary>
    Public Property src As EnumAccessDeviceType


End Class
Public Class ClassUserAdviseManager
    Implements InterfaceSqlCommon(Of ClassUserAdvise)
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Delete

    End Function

    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Delete

    End Function

    Public Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).DeleteByFlag

    End Function

    Public Function DeleteByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).DeleteByFlag

    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassByFlag

    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassByFlag

    End Function

    Public Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassByFlag

    End Function

    Public Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassByFlag

    End Function

    ''' <summary>
    ''' Builds one record from the reader's current row, trimming the two text columns. If any
    ''' column fails to convert to its property type, the exception is logged and Nothing is
    ''' returned, which the list methods skip instead of stopping the whole read.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassUserAdvise Implements InterfaceSqlCommon(Of ClassUserAdvise).GetClassFromReader
        Try

            Dim t As New ClassUserAdvise

            With t


                .advise = Trim(r("advise"))
                .createDate = r("createDate")
                .id = r("id")
                .src = r("src")
                .userName = Trim(r("userName"))

            End With
            Return t

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As Integer) As List(Of ClassUserAdvise) Implements InterfaceSqlCommon(Of ClassUserAdvise).GetListByFlag

    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As List(Of ClassUserAdvise) Implements InterfaceSqlCommon(Of ClassUserAdvise).GetListByFlag

    End Function

    ''' <summary>
    ''' Opens a private connection for the date-range query. The list is fully built before Return
    ''' leaves the Using block, so disposing the connection afterwards is harmless; a failure to
    ''' connect gives Nothing.
    ''' </summary>
    Public Function GetListByUserName(dbStr As String, ByVal st As DateTime, ByVal et As DateTime, ByVal src As EnumAccessDeviceType) As List(Of ClassUserAdvise)

        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return GetListByUserName(sqlconn, st, et, src)
            End Using
        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetListByUserName")

        End Try

        Return Nothing

    End Function
    ''' <summary>
    ''' Needs an open connection. Both bounds are inclusive, so st equal to et matches only rows
    ''' stamped at exactly that instant. Returns an empty list when no rows match and Nothing only
    ''' on an error, so callers can tell the two cases apart.
    ''' </summary>
    Public Function GetListByUserName(ByVal sqlConn As SqlClient.SqlConnection, ByVal st As DateTime, ByVal et As DateTime, ByVal src As EnumAccessDeviceType) As List(Of ClassUserAdvise)

        Try
            Dim cmdTxt As String = "SELECT     id, userName, advise, createDate, src  FROM userAdvise WHERE  createDate>=@st and createDate<=@et "
            ' 所有 means no source filter: only the date bounds apply. Any other value appends a src
            ' condition compared as a byte.
            If src <> EnumAccessDeviceType.所有 Then
                cmdTxt = cmdTxt & " and src=@src"
            End If


            Using cmd As New SqlClient.SqlCommand(cmdTxt, sqlConn)
                cmd.Parameters.AddWithValue("@st", st)
                cmd.Parameters.AddWithValue("@et", et)
                ' The @src parameter is added under the same test as the clause, so the command
                ' text and its parameters always match.
                If src <> EnumAccessDeviceType.所有 Then
                    cmd.Parameters.AddWithValue("@src", CByte(src))
                End If
                Using reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    Dim lt As List(Of ClassUserAdvise)
                    Dim t As ClassUserAdvise

                    lt = New List(Of ClassUserAdvise)
                    Do While reader.Read
                        t = Me.GetClassFromReader(reader)
                        If t IsNot Nothing Then lt.Add(t)
                    Loop
                    Return lt
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetListByUserName")
        End Try
        ' Reached only when an exception was caught, because the success path returns from inside
        ' the Using blocks.
        Return Nothing
    End Function

    Public Function GetListByUserName(dbStr As String, ByVal userName As String) As List(Of ClassUserAdvise) Implements InterfaceSqlCommon(Of ClassUserAdvise).GetListByFlag
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.GetListByUserName(sqlconn, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetListByUserName")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches by exact equality against the trimmed name. Insert trims stored names too, so " bob
    ''' " finds rows saved as "bob".
    ''' </summary>
    Public Function GetListByUserName(ByVal sqlConn As SqlClient.SqlConnection, ByVal userName As String) As List(Of ClassUserAdvise) Implements InterfaceSqlCommon(Of ClassUserAdvise).GetListByFlag
        Try
            Dim cmdTxt As String = "SELECT     id, userName, advise, createDate, src  FROM userAdvise WHERE  (userName = @userName)"


            Using cmd As New SqlClient.SqlCommand(cmdTxt, sqlConn)
                cmd.Parameters.AddWithValue("@userName", Trim(userName))
                Using reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    Dim lt As List(Of ClassUserAdvise)
                    Dim t As ClassUserAdvise

                    lt = New List(Of ClassUserAdvise)
                    Do While reader.Read
                        t = Me.GetClassFromReader(reader)
                        If t IsNot Nothing Then lt.Add(t)
                    Loop
                    Return lt
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ GetListByUserName")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the row count from the connection-taking overload, or -1 if the connection cannot be
    ''' opened.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Insert
        Try
            Using sqlconn As New SqlClient.SqlConnection(dbStr)
                sqlconn.Open()
                Return Me.Insert(sqlconn, t)
            End Using

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ Insert")

        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Needs an open connection. id is left to the table and is not read back into t, and text
    ''' fields are trimmed before storage.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Insert
        Try
            Dim cmdTxt As String
            cmdTxt = "INSERT INTO userAdvise " & _
            " (userName, advise, createDate, src) " & _
            " VALUES(@userName, @advise " & _
            ",@createDate " & _
            ",@src ) "
            Using cmd As New SqlClient.SqlCommand(cmdTxt, sqlConn)
                With t
                    cmd.Parameters.AddWithValue("@userName", Trim(.userName))
                    cmd.Parameters.AddWithValue("@advise", Trim(.advise))
                    ' The stored time comes from the clock at insert time, so a createDate already
                    ' set on t is not written.
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    cmd.Parameters.AddWithValue("@src", CByte(.src))
                End With
                ' Returns the number of rows affected, 1 for a normal insert; -1 below signals any
                ' failure.
                Return cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception

            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassUserAdviseManager _ Insert")

        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Update

    End Function

    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassUserAdvise) As Integer Implements InterfaceSqlCommon(Of ClassUserAdvise).Update

    End Function

End Class
