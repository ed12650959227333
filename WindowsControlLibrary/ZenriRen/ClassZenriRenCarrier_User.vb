' Maps rows of the ZenrirenCarrierUser table to ClassZenriRenCarrierUser objects and writes them
' back using SQL text built by string concatenation. Almost every operation comes as a pair of
' overloads. The one taking a connection string opens its own SqlConnection, calls the overload
' that takes an open connection, and closes the connection when its Using block ends, so callers
' making several calls can share one open connection instead. Every read passes each row through
' GetSendCarrierFromReader, so each query must return the columns that method reads. Errors are
' logged as critical through My.Application.Log and not rethrown; the read methods then return
' Nothing, while Update and Write return 0.
Imports System.Data.SqlClient

Namespace ZenriRen
''' <summary>
''' One row of ZenrirenCarrierUser. createDate starts as the construction time and is replaced when
''' the object is read from the database.
''' </summary>
Public Class ClassZenriRenCarrierUser

    Public Property username_lms() As String = ""
    Public Property loadManager() As Int32 = -1
    Public Property phone_lms() As String = ""
    Public Property createDate() As DateTime = Now
    ''' <summary>
    ''' Update finds its row by this value, and Write inserts it explicitly, so it must be set
    ''' before either call; otherwise the default -1 is used.
    ''' </summary>
    Public Property User_Id() As Int32 = -1
    Public Property User_Name() As String = ""
    ''' <summary>
    ''' Joins to ZenrirenCarrier.carrier_id in GetCarrierByCarrierName and filters the rows in
    ''' GetListByCarrier_id.
    ''' </summary>
    Public Property Carrier_Id() As Int32 = -1


End Class

''' <summary>
''' Has no fields, so one instance can serve any number of calls and connections.
''' </summary>
Public Class ClassZenriRenCarrierUserManager
    Public Function GetCarrierByCarrierName(ByVal dbStr As String, ByVal carrierName As String) As List(Of ClassZenriRenCarrierUser)
        Try
            ' Returning from inside the Using block still disposes the connection, so it is closed
            ' before the result reaches the caller.
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetCarrierByCarrierName(sqlConn, carrierName)
            End Using
        Catch ex As Exception
            ' This catch only sees failures in creating or opening the connection, because the
            ' inner overload catches and logs its own query errors.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierByCarrierName")

        End Try
        Return Nothing
    End Function

    Public Function GetCarrierByCarrierName(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal carrierName As String) As List(Of ClassZenriRenCarrierUser)
        Try
            ' Trims the name and doubles each single quote so it stays one string literal. For
            ' example, " ab'c " becomes 'ab''c'. The inner join means only users with a matching
            ' carrier row are returned.
            Dim cmdTxt As String = "SELECT     ZenrirenCarrierUser.*  FROM ZenrirenCarrierUser INNER JOIN  ZenrirenCarrier ON ZenrirenCarrierUser.Carrier_Id = ZenrirenCarrier.carrier_id  where ZenrirenCarrier.carrier_name='" & Replace(Trim(carrierName), "'", "''") & "'"
            Dim ql As New List(Of ClassZenriRenCarrierUser)
            ' A row that fails to map comes back as Nothing and is skipped, so the list can be
            ' shorter than the result set. If no carrier has this name, the result is an empty
            ' list rather than Nothing.
            Using dataReader = SqlGetReader(sqlConn, cmdTxt, "GetCarrierByCarrierName")
                Do While (dataReader.Read())
                    Dim carrierUser As ClassZenriRenCarrierUser = GetSendCarrierFromReader(dataReader)
                    If carrierUser IsNot Nothing Then
                        ql.Add(carrierUser)
                    End If

                Loop
            End Using

            Return ql
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierByCarrierName")
        End Try
        Return Nothing
    End Function
    Public Function Update(ByVal dbStr As String, ByVal sc As ClassZenriRenCarrierUser) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, sc)
            End Using
        Catch ex As Exception
            ' No Return follows the catch, so after a failure the function reaches its end and
            ' returns the Integer default of 0.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUserManager_Update")
        End Try
    End Function
    Public Function Update(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal sc As ClassZenriRenCarrierUser) As Integer
        Try

            ' Overwrites every column except createDate and the User_Id key. Text values are
            ' trimmed and their quotes doubled, while numbers are concatenated as digits, so a
            ' loadManager left at -1 is stored as -1. If no row has this User_Id, nothing changes.
            Dim cmdText As String = "UPDATE ZenrirenCarrierUser SET  User_Name ='" & Replace(Trim(sc.User_Name), "'", "''") & "',phone_lms='" & Replace(Trim(sc.phone_lms), "'", "''") & "',loadManager=" & sc.loadManager & ",username_lms='" & Replace(Trim(sc.username_lms), "'", "''") & "',Carrier_Id=" & sc.Carrier_Id & " where User_Id =" & sc.User_Id
            Return SqlExecuteNonQuery(sqlConn, cmdText)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUserManager_Update")
        End Try

    End Function

    Public Function Write(ByVal dbStr As String, ByVal sc As ClassZenriRenCarrierUser) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Write(sqlConn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUser_Write")
        End Try

    End Function

    Public Function Write(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal sc As ClassZenriRenCarrierUser) As Integer
        Try

            ' createDate is left out of the column list, so the construction time held by the
            ' object is never written. Each text value is trimmed and its quotes doubled, just as
            ' in Update.
            Dim cmdText As String = "INSERT INTO ZenrirenCarrierUser  (Carrier_Id, User_Name, User_Id, phone_lms, loadManager, username_lms) " & _
            " VALUES(" & sc.Carrier_Id & ",'" & Replace(Trim(sc.User_Name), "'", "''") & "' ," & sc.User_Id & " ,'" & Replace(Trim(sc.phone_lms), "'", "''") & "', " & sc.loadManager & ", '" & Replace(Trim(sc.username_lms), "'", "''") & "')"
            Return SqlExecuteNonQuery(sqlConn, cmdText)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUser_Write")
        End Try
    End Function

    Public Function GetList(ByVal dbStr As String) As List(Of ClassZenriRenCarrierUser)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUser_GetList")
        End Try
        Return Nothing
    End Function

    Public Function GetList(ByVal sqlConn As System.Data.SqlClient.SqlConnection) As List(Of ClassZenriRenCarrierUser)
        Try

            ' Has no filter, so every row of the table is mapped.
            Dim cmdText As String = "select * from ZenrirenCarrierUser"
            Return GetCarrierListCommon(sqlConn, cmdText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierUser_GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' carrier_id is an Int32 here but a String in the connection overload, so the call converts it
    ''' implicitly: 42 is passed as "42" and parsed back below.
    ''' </summary>
    Public Function GetListByCarrier_id(ByVal dbStr As String, ByVal carrier_id As Int32) As List(Of ClassZenriRenCarrierUser)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

                Return GetListByCarrier_id(sqlConn, carrier_id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCarrier_id")
        End Try
        Return Nothing
    End Function
    Public Function GetListByCarrier_id(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal carrier_id As String) As List(Of ClassZenriRenCarrierUser)
        Try

            Dim carrierIdValue As Long
            ' The text is trimmed and parsed as a Long, so " 42 " becomes 42. Text such as "abc"
            ' or an empty string makes the method return Nothing without running a query. Only the
            ' parsed number is concatenated, so the SQL receives digits only.
            If Not Long.TryParse(Trim(carrier_id), carrierIdValue) Then Return Nothing
            Dim cmdText As String = "select * from ZenrirenCarrierUser where carrier_id =" & carrierIdValue

            Using sqlReader = SqlGetReader(sqlConn, cmdText, "GetCarrierUserListCommon")
                Dim cl As New List(Of ClassZenriRenCarrierUser)
                While (sqlReader.Read())
                    Dim cf As ClassZenriRenCarrierUser = GetSendCarrierFromReader(sqlReader)
                    If cf IsNot Nothing Then
                        cl.Add(cf)
                    End If
                End While
                ' Returning inside the Using block still disposes the reader. If no rows match,
                ' the list is empty.
                Return cl
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCarrier_id")
        End Try
        Return Nothing
    End Function

    Public Function GetListByUser_Name(ByVal dbStr As String, ByVal User_Name As String) As List(Of ClassZenriRenCarrierUser)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByUser_Name(sqlConn, User_Name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByUser_Name")
        End Try
        Return Nothing
    End Function
    Public Function GetListByUser_Name(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal user_name As String) As List(Of ClassZenriRenCarrierUser)
        Try

            ' The % on both sides makes this a substring match: "an" finds every User_Name
            ' containing "an". Input that is empty after trimming gives LIKE '%%', which matches
            ' every non-null User_Name.
            Dim cmdText As String = "select * from ZenrirenCarrierUser where User_Name like '%" & Replace(Trim(user_name), "'", "''") & "%'"
            Return GetCarrierListCommon(sqlConn, cmdText)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByUser_Name")

        End Try
        Return Nothing
    End Function




    Public Function GetCarrierUserByUser_Name(ByVal dbStr As String, ByVal User_Name As String) As ClassZenriRenCarrierUser
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

                Return GetCarrierUserByUser_Name(sqlConn, User_Name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierUserByUser_Name")
        End Try
        Return Nothing
    End Function

    Public Function GetCarrierUserByUser_Name(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal user_name As String) As ClassZenriRenCarrierUser
        Try

            ' Uses exact equality, unlike the LIKE search in GetListByUser_Name, because only one
            ' object is returned.
            Dim cmdText As String = "select * from ZenrirenCarrierUser where User_Name ='" & Replace(Trim(user_name), "'", "''") & "'"

            Using sqlReader = SqlGetReader(sqlConn, cmdText, "GetCarrierUserByUser_Name")
                ' The loop body returns on its first pass, so at most the first row is mapped. The
                ' query has no ORDER BY, so when several rows share a name, the database decides
                ' which one comes first. With no rows, control reaches Return Nothing.
                While (sqlReader.Read())
                    Return GetSendCarrierFromReader(sqlReader)
                End While

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierUserByUser_Name")
        End Try
        Return Nothing
    End Function


    Public Function GetCarrierUserByUser_id(ByVal dbStr As String, ByVal user_id As String) As ClassZenriRenCarrierUser
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()

                Return GetCarrierUserByUser_id(sqlConn, user_id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierUserByUser_id")
        End Try
        Return Nothing
    End Function
    Public Function GetCarrierUserByUser_id(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal user_id As String) As ClassZenriRenCarrierUser
        Try

            Dim userIdValue As Long
            ' The same parse as in GetListByCarrier_id: " 7 " finds user 7, and non-numeric text
            ' returns Nothing without querying.
            If Not Long.TryParse(Trim(user_id), userIdValue) Then Return Nothing
            Dim cmdText As String = "select * from ZenrirenCarrierUser where user_id =" & userIdValue

            Using sqlReader = SqlGetReader(sqlConn, cmdText, "GetCarrierUserByUser_id")
                While (sqlReader.Read())
                    Return GetSendCarrierFromReader(sqlReader)
                End While

            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierUserByUser_id")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' This runs any caller-supplied SELECT on ZenrirenCarrierUser. Every row must have the columns
    ''' read by GetSendCarrierFromReader.
    ''' </summary>
    Public Function GetCarrierListCommon(ByVal sqlConn As System.Data.SqlClient.SqlConnection, ByVal cmdTxt As String) As List(Of ClassZenriRenCarrierUser)
        Try
            Dim ql As New List(Of ClassZenriRenCarrierUser)
            ' cmdTxt is run exactly as given. Each caller in this class has already trimmed its
            ' text values and doubled their quotes.
            Using dataReader = SqlGetReader(sqlConn, cmdTxt, "GetCarrierUserListCommon")
                Do While (dataReader.Read())
                    Dim carrierUser As ClassZenriRenCarrierUser = GetSendCarrierFromReader(dataReader)
                    If carrierUser IsNot Nothing Then
                        ql.Add(carrierUser)
                    End If

                Loop
            End Using
            ' When nothing matches, the result is an empty list; Nothing is returned only after an
            ' exception.
            Return ql
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierUserListCommon")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Maps only the current row and never advances the reader, so callers must call Read first.
    ''' Each column value arrives as an Object and is converted implicitly. If a conversion or a
    ''' column lookup throws, the error is logged and Nothing is returned, which the list methods
    ''' skip.
    ''' </summary>
    Public Function GetSendCarrierFromReader(ByVal r As SqlDataReader) As ClassZenriRenCarrierUser
        Try

            Dim carrierUser As New ClassZenriRenCarrierUser
            With carrierUser
                ' Replaces the construction-time default with the stored value, so objects read
                ' from the database carry the database's createDate.
                .createDate = r.Item("createDate")
                .Carrier_Id = r.Item("carrier_id")
                .User_Id = r.Item("User_Id")
                .User_Name = CType(r.Item("User_Name"), String)
                .phone_lms = CType(r.Item("phone_lms"), String)
                .loadManager = r.Item("loadManager")
                .username_lms = CType(r.Item("username_lms"), String)
            End With
            Return carrierUser
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendCarrierUserFromReader")
        End Try
        Return Nothing
    End Function

End Class
End Namespace
