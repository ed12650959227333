' Reads and writes rows of the ZenriRenCarrier table as ClassZenriRenCarrier objects. Each
' operation comes as a pair of overloads. The overload taking a connection string opens a
' SqlConnection, hands it to the overload taking an open connection, and disposes it when that
' returns, so a caller already holding a connection can run several calls on it. SQL text is built
' by concatenation, with text values trimmed and single quotes doubled. Failures are logged and
' come back as -1 for writes or Nothing for reads.
Imports System.Data.SqlClient

Namespace ZenriRen
Public Class ClassZenriRenCarrierManager
    ''' <summary>
    ''' Returning from inside Using still closes the connection. If Open throws, the inner overload
    ''' never runs and -1 comes back after the log entry.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal sc As ClassZenriRenCarrier) As Int32
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierManager_Update")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal sqlConn As SqlConnection, ByVal sc As ClassZenriRenCarrier) As Int32
        Try
            ' Each text field is trimmed and has its single quotes doubled so it stays inside its
            ' literal; for example O'Neil becomes 'O''Neil'. carrier_num and carrier_id go in
            ' unquoted, so their text must read as numbers. The row changed is the one whose
            ' carrier_id equals sc.carrier_id.
            Dim cmdTxt As String = "UPDATE ZenriRenCarrier SET  carrier_name ='" & Replace(Trim(sc.carrier_name), "'", "''") & "',carrier_status='" & Replace(Trim(sc.carrier_status), "'", "''") & "' ,carrier_type='" & Replace(Trim(sc.carrier_type), "'", "''") & "' ,carrier_num=" & Trim(sc.carrier_num) & " where carrier_id =" & sc.carrier_id

            ' Whatever SqlExecuteNonQuery returns is passed straight back; the -1 below only marks
            ' an exception in this method.
            Return SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrierManager_Update") '此处若写错时，将影响写入日志
        End Try
        Return -1

    End Function

    Public Function Write(ByVal dbStr As String, ByVal sc As ClassZenriRenCarrier) As Int32
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return Write(sqlConn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrier_Write")
        End Try
        Return -1
    End Function

    Public Function Write(ByVal sqlConn As SqlConnection, ByVal sc As ClassZenriRenCarrier) As Int32
        Try
            ' Inserts five columns, with carrier_id supplied by the caller. createDate is not
            ' written here, although GetSendCarrierFromReader reads it back.
            Dim cmdTxt As String = "INSERT INTO ZenrirenCarrier  (carrier_id, carrier_num, carrier_type, carrier_status, carrier_name) " & _
             " VALUES(" & sc.carrier_id & "," & sc.carrier_num & " ,'" & Replace(Trim(sc.carrier_type), "'", "''") & "' , '" & Replace(Trim(sc.carrier_status), "'", "''") & "', '" & Replace(Trim(sc.carrier_name), "'", "''") & "')"
            Return SqlExecuteNonQuery(sqlConn, cmdTxt)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrier_Write")
        End Try
        Return -1

    End Function

    Public Function GetList(ByVal dbStr As String) As List(Of ClassZenriRenCarrier)
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrier_GetList")
        End Try
        Return Nothing
    End Function

    Public Function GetList(ByVal sqlConn As SqlConnection) As List(Of ClassZenriRenCarrier)
        Try
            ' Loads every row with no filter; an empty table gives an empty list, not Nothing.
            Dim cmdTxt As String = "select * from ZenrirenCarrier"
            Return GetCarrierListCommon(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenCarrier_GetList")
        End Try

        Return Nothing
    End Function

    Public Function GetByCarrier_id(ByVal dbStr As String, ByVal carrier_id As Integer) As ClassZenriRenCarrier
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                ' The integer id becomes text for the string overload, which quotes it in the
                ' WHERE clause; id 7 ends the query with carrier_id ='7'.
                Return GetByCarrier_id(sqlConn, CStr(carrier_id))
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetByCarrier_id")
        End Try
        Return Nothing
    End Function

    Public Function GetByCarrier_id(ByVal sqlConn As SqlConnection, ByVal carrier_id As String) As ClassZenriRenCarrier
        Try

            Dim cmdTxt As String = "select * from ZenrirenCarrier where carrier_id ='" & Replace(Trim(carrier_id), "'", "''") & "'"
            ' Only the first row is mapped: the Return inside the loop leaves on the first Read,
            ' and Using still disposes the reader. No row gives Nothing, the same as an error.
            Using sdr = SqlGetReader(sqlConn, cmdTxt, "GetByCarrier_id")
                While sdr.Read
                    Return GetSendCarrierFromReader(sdr)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetByCarrier_id")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCarrier_name(ByVal dbStr As String, ByVal carrier_name As String) As List(Of ClassZenriRenCarrier)
        Try
            Using sqlConn = New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByCarrier_name(sqlConn, carrier_name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCarrier_name")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCarrier_name(ByVal sqlConn As SqlConnection, ByVal carrier_name As String) As List(Of ClassZenriRenCarrier)
        Try
            ' Matches names containing the trimmed text anywhere, so abc becomes like '%abc%'. An
            ' empty name gives '%%', which matches every row whose carrier_name is not NULL.
            Dim cmdTxt As String = "select distinct * from ZenrirenCarrier where carrier_name like '%" & Replace(Trim(carrier_name), "'", "''") & "%'"
            Return GetCarrierListCommon(sqlConn, cmdTxt)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByCarrier_name")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Shared by GetList and GetListByCarrier_name. It runs any SELECT whose columns include those
    ''' GetSendCarrierFromReader reads, and collects one object per row.
    ''' </summary>
    Public Function GetCarrierListCommon(ByVal sqlConn As SqlConnection, ByVal cmdTxt As String) As List(Of ClassZenriRenCarrier)
        Try
            Dim ls As New List(Of ClassZenriRenCarrier)

            Using sdr = SqlGetReader(sqlConn, cmdTxt, "GetCarrierListCommon")
                While sdr.Read
                    Dim item = GetSendCarrierFromReader(sdr)
                    ' Rows the mapper could not convert come back as Nothing and are skipped, so
                    ' the list can be shorter than the query result.
                    If item IsNot Nothing Then
                        ls.Add(item)
                    End If
                End While
            End Using

            ' No rows gives an empty list; Nothing comes back only when the query or reader
            ' throws.
            Return ls

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCarrierListCommon")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Reads six columns by name, so the query must select createDate, carrier_id, carrier_name,
    ''' carrier_num, carrier_status and carrier_type. A missing column, or a value that cannot
    ''' convert to its property, throws; the exception is logged and the method gives Nothing.
    ''' </summary>
    Public Function GetSendCarrierFromReader(ByVal r As SqlDataReader) As ClassZenriRenCarrier
        Try
            Dim o As New ClassZenriRenCarrier
            With o
                .createDate = r.Item("createDate")
                .carrier_id = r.Item("carrier_id")
                .carrier_name = r.Item("carrier_name")
                .carrier_num = r.Item("carrier_num")
                .carrier_status = r.Item("carrier_status")
                .carrier_type = r.Item("carrier_type")
            End With

            Return o
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendCarrierFromReader")
        End Try
        Return Nothing
    End Function
End Class
End Namespace
