''' <summary>
''' Looks up the IP and port for a zip code in the ZipTerminalServer table, either through an
''' in-memory cache or by a direct query. Init loads every row through GetList into a synchronized
''' Hashtable keyed by zip. GetZipTerminalServerByZipCode answers from that table alone, so Init
''' must run before any lookup and again to pick up later changes. GetClassByZipCode instead queries
''' the database on every call. Connection-string overloads open a connection, delegate and dispose
''' it, and errors are logged to My.Application.Log and returned as Nothing.
''' </summary>
Public Class ClassZipTerminalServerManager
    Implements InterfaceSqlCommon(Of ClassZipTerminalServer)

    ''' <summary>
    ''' Cache from zip code to server record, filled only by Init. The Synchronized wrapper
    ''' serializes writers, so a reload running beside lookups does not corrupt the table.
    ''' </summary>
    Dim zipHash As System.Collections.Hashtable

    Public Sub New()
        zipHash = Hashtable.Synchronized(New Hashtable)
    End Sub

    ''' <summary>
    ''' Replaces the cache with every row of ZipTerminalServer. Call it once before lookups and
    ''' again to reload. An empty table yields an empty list rather than Nothing, and so empties the
    ''' cache.
    ''' </summary>
    Public Sub Init(dbStr As String)
        Try
            Dim listZip As System.Collections.Generic.List(Of ClassZipTerminalServer) =
                GetList(dbStr)

            ' GetList returns Nothing when the read failed, and the table then keeps its entries.
            If listZip IsNot Nothing Then
                ' Because the table is cleared before the rows are added back, a lookup that runs
                ' during a reload can get Nothing for a code that is about to be added back.
                zipHash.Clear()
                For Each zip As ClassZipTerminalServer In listZip
                    ' A duplicate zip keeps the first row, as GetClassByZipCode does.
                    If Not zipHash.ContainsKey(zip.Zip) Then
                        zipHash.Add(zip.Zip, zip)
                    End If
                Next
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalServerManager_init")
        End Try
    End Sub

    ''' <summary>
    ''' Reads only the cache, never the database, so a code that is not cached, or any code before
    ''' Init has run, gives Nothing. Keys are the Zip values exactly as read, untrimmed and
    ''' case-sensitive. A Nothing zipCode makes the Hashtable throw ArgumentNullException, which is
    ''' not caught here.
    ''' </summary>
    Public Function GetZipTerminalServerByZipCode(zipCode As String) As ClassZipTerminalServer
        Return zipHash(zipCode)
    End Function

    ''' <summary>
    ''' Opens its own connection for the read and disposes it. Nothing means either the connection
    ''' or the read inside the connection overload failed.
    ''' </summary>
    Public Function GetList(dbStr As String) As System.Collections.Generic.List(Of ClassZipTerminalServer)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalServerManager_GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the list of every table row. Rows that GetClassFromReader cannot map are skipped, so
    ''' the list can hold fewer entries than the table.
    ''' </summary>
    Public Function GetList(sqlConn As SqlClient.SqlConnection) As System.Collections.Generic.List(Of ClassZipTerminalServer)
        Try
            Dim sql As String = "select * from ZipTerminalServer"
            Dim list As System.Collections.Generic.List(Of ClassZipTerminalServer)
            Dim zipS As ClassZipTerminalServer
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sql, "ClassZipTerminalServerManager_GetList")
                list = New System.Collections.Generic.List(Of ClassZipTerminalServer)
                Do While r.Read
                    zipS = GetClassFromReader(r)
                    ' GetClassFromReader returns Nothing for a row with a NULL column. Skipping
                    ' those rows also keeps Nothing keys out of the cache that Init builds.
                    If zipS IsNot Nothing Then
                        list.Add(zipS)
                    End If
                Loop

                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZipTerminalServerManager_GetList")
        End Try
        Return Nothing
    End Function


    Public Function Delete(dbStr As String, t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Delete

    End Function

    Public Function Delete(sqlConn As SqlClient.SqlConnection, t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Delete

    End Function


    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).DeleteByFlag

    End Function

    Public Function DeleteByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).DeleteByFlag

    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassByFlag
        Return Nothing
    End Function


    ''' <summary>
    ''' Queries the database directly and bypasses the cache, so it sees rows added since the last
    ''' Init.
    ''' </summary>
    Public Function GetClassByZipCode(dbStr As String, zipCode As String) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByZipCode(sqlConn, zipCode)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByZipCode")
        End Try
        Return Nothing
    End Function


    Public Function GetClassByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassByFlag
        Return Nothing
    End Function


    Public Function GetClassByZipCode(sqlConn As SqlClient.SqlConnection, zipCode As String) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassByFlag
        Dim sql As String
        Try
            sql = "SELECT * FROM ZipTerminalServer where zip=@zip"
            Using cmd As New SqlClient.SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@zip", If(zipCode, String.Empty))
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader()

                    Do While r.Read
                        Return GetClassFromReader(r)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByZipCode")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Zip is not trimmed here, so cache keys keep whatever spacing the column returns. A NULL in
    ''' any of the four columns makes its conversion throw; the row is then logged and Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlClient.SqlDataReader) As ClassZipTerminalServer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetClassFromReader
        Try
            Dim zipServer As New ClassZipTerminalServer
            With zipServer
                .createDate = r("createDate")
                .Ip = r("Ip")
                .Port = r("Port")
                .Zip = r("Zip")
            End With
            Return zipServer
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassFromReader")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(dbStr As String, flag As Integer) As System.Collections.Generic.List(Of ClassZipTerminalServer) Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetListByFlag
        Return Nothing
    End Function


    Public Function GetListByZipCode(dbStr As String, zipCode As String) As System.Collections.Generic.List(Of ClassZipTerminalServer) Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetListByFlag
        Return Nothing

    End Function


    Public Function GetListByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As System.Collections.Generic.List(Of ClassZipTerminalServer) Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetListByFlag
        Return Nothing
    End Function


    Public Function GetListByFlag(sqlConn As SqlClient.SqlConnection, zipCode As String) As System.Collections.Generic.List(Of ClassZipTerminalServer) Implements InterfaceSqlCommon(Of ClassZipTerminalServer).GetListByFlag
        Return Nothing
    End Function


    Public Function Insert(dbStr As String, t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Insert

    End Function

    Public Function Insert(sqlConn As SqlClient.SqlConnection, t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Insert

    End Function

    Public Function Update(dbStr As String, t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Update

    End Function

    Public Function Update(sqlConn As SqlClient.SqlConnection, t As ClassZipTerminalServer) As Integer Implements InterfaceSqlCommon(Of ClassZipTerminalServer).Update

    End Function
End Class
