''' <summary>
''' Reads and writes rows of the CAR_FLOW_EXCHANGE table and maps each row to a
''' ClassCAR_FLOW_EXCHANGE. Most operations come in pairs. One overload takes a connection string,
''' opens a SqlConnection in a Using block and delegates to the overload that takes an already-open
''' connection, which lets a caller run several statements on one connection. SQL is built by string
''' concatenation: string values are trimmed and have their single quotes doubled, while Integer
''' values are inserted bare. Errors are logged through My.Application.Log at Critical level and
''' turned into -1 for writes or Nothing for reads, never rethrown. GetClassFromReader is the only
''' place where columns are mapped to properties.
''' </summary>
Public Class ClassCAR_FLOW_EXCHANGEManager
    Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE)

    ''' <summary>
    ''' The connection is closed when the Using block ends, even on the early Return. A -1 here can
    ''' come from a failed Open or be passed through from the inner overload's own catch.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, _
                           ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Delete
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Deletes by t.ID alone and ignores the other fields of t. ID is an Integer, so an ID of 42
    ''' produces "delete from CAR_FLOW_EXCHANGE where id=42" with no quoting. If t is Nothing, the
    ''' exception is logged and -1 is returned.
    ''' </summary>
    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, _
                           ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Delete
        Try
            Dim sqlState As String = "delete from CAR_FLOW_EXCHANGE where id=" & t.ID
            Return SqlExecuteNonQuery(sqlConn, sqlState)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Although it implements the interface's DeleteByFlag member, this overload treats its
    ''' argument as a row ID and passes it to DeleteByID on a new connection.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, _
                              ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).DeleteByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteByID(sqlConn, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ DeleteByID")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Runs the same statement as Delete but takes a bare ID, so the caller does not need to build
    ''' a ClassCAR_FLOW_EXCHANGE first.
    ''' </summary>
    Public Function DeleteByID(ByVal sqlConn As SqlClient.SqlConnection, _
                              ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).DeleteByFlag
        Try
            Dim sqlState As String = "delete from CAR_FLOW_EXCHANGE where id=" & id
            Return SqlExecuteNonQuery(sqlConn, sqlState)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ DeleteByID")
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' The interface's GetClassByFlag member is satisfied here by an ID lookup that delegates to
    ''' the connection overload.
    ''' </summary>
    Public Function GetClassByID(ByVal dbStr As String, ByVal id As Integer) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByID(sqlConn, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As String) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first row read for the ID. It returns Nothing when no row matches, when mapping
    ''' the row fails, or after a logged error. Returning from inside the While and Using blocks
    ''' still disposes the reader.
    ''' </summary>
    Public Function GetClassByID(ByVal sqlConn As SqlClient.SqlConnection, _
                               ByVal id As Integer) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassByFlag
        Try
            Dim sqlState As String = "SELECT  * FROM CAR_FLOW_EXCHANGE where id=" & id
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlState, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByID")
                ' The loop body returns on its first pass, so at most one row is ever mapped.
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlag(ByVal sqlConn As SqlClient.SqlConnection, _
                              ByVal flag As String) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Passes the inner overload's result through unchanged: an empty list means no matching rows,
    ''' and Nothing means an error was logged.
    ''' </summary>
    Public Function GetListByFlowID(ByVal dbStr As String, _
                          ByVal flowID As String) As List(Of ClassCAR_FLOW_EXCHANGE)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByFlowID(sqlConn, flowID)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetListByFlowID")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlowID(ByVal sqlConn As SqlClient.SqlConnection, _
                           ByVal flowID As String) As List(Of ClassCAR_FLOW_EXCHANGE)
        Try
            ' Single quotes in flowID are doubled so the value stays a single string literal; for
            ' example, a'b becomes 'a''b'. Unlike the three-key lookup, this one does not trim
            ' flowID. Rows are returned in ascending NODE_LEVEL, so the nodes of a flow come back
            ' in level order.
            Dim sqlState As String = "select * from CAR_FLOW_EXCHANGE where FLOW_ID='" & Replace(flowID, "'", "''") & "' order by NODE_LEVEL"
            Dim list As New List(Of ClassCAR_FLOW_EXCHANGE)
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlState, "ClassCAR_FLOW_EXCHANGEManager_ GetListByFlowID")
                While reader.Read
                    Dim t As ClassCAR_FLOW_EXCHANGE = GetClassFromReader(reader)
                    ' A row that GetClassFromReader could not map comes back as Nothing and is
                    ' skipped, so the list can be shorter than the number of rows read.
                    If Not t Is Nothing Then list.Add(t)
                End While
            End Using
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetListByFlowID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection for one lookup by flow, node and organisation code; the matching rules
    ''' are in the connection overload.
    ''' </summary>
    Public Function GetClassByFlowIDNodeIDOrgID(ByVal dbStr As String, _
                      ByVal flowID As String, ByVal flow_Node_ID As String, ByVal ORG_CODE As String) As ClassCAR_FLOW_EXCHANGE
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByFlowIDNodeIDOrgID(sqlConn, flowID, flow_Node_ID, ORG_CODE)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByFlowIDNodeIDOrgID")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlowIDNodeIDOrgID(ByVal sqlConn As SqlClient.SqlConnection, _
                           ByVal flowID As String, ByVal flow_Node_ID As String, ByVal ORG_CODE As String) As ClassCAR_FLOW_EXCHANGE
        Try
            ' All three inputs are trimmed before their quotes are doubled, which agrees with
            ' Insert and Update because they also store trimmed values. For example, a flowID of "
            ' F1 " is compared as 'F1'. There is no ORDER BY, so if several rows match, the server
            ' decides which one is read first.
            Dim sqlState As String = "select * from CAR_FLOW_EXCHANGE where FLOW_ID='" & Replace(Trim(flowID), "'", "''") & "' and flow_Node_ID='" & Replace(Trim(flow_Node_ID), "'", "''") & "' and ORG_CODE='" & Replace(Trim(ORG_CODE), "'", "''") & "' "
            Using reader As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlState, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByFlowIDNodeIDOrgID")
                While reader.Read
                    ' Only the first matching row is mapped and returned. If nothing matches, the
                    ' method falls through to Nothing.
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassByFlowIDNodeIDOrgID")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Every query here uses this mapping. String columns are trimmed; ID is cast to Integer, while
    ''' NODE_LEVEL and LIMIT_TIME depend on implicit conversion. Any failed read or conversion is
    ''' logged and the method returns Nothing: single-row lookups pass that Nothing on, and
    ''' GetListByFlowID skips the row.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassCAR_FLOW_EXCHANGE Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetClassFromReader
        Try
            Dim t As New ClassCAR_FLOW_EXCHANGE
            With t
                .FLOW_ID = Trim(r("FLOW_ID"))
                .FLOW_NODE_ID = Trim(r("FLOW_NODE_ID"))
                .FLOW_NODE_NAME = Trim(r("FLOW_NODE_NAME"))
                .ID = CType(r("ID"), Integer)
                .FLOW_NODE_DESC = Trim(r("FLOW_NODE_DESC"))
                .NODE_LEVEL = r("NODE_LEVEL")
                .LIMIT_TIME = r("LIMIT_TIME")
                .ORG_CODE = Trim(r("ORG_CODE"))
                .ORG_NAME = Trim(r("ORG_NAME"))
                .USER_CODE = Trim(r("USER_CODE"))
                .USER_NAME = Trim(r("USER_NAME"))
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function


    Public Function GetListByFlag(ByVal dbStr As String, _
                              ByVal flag As Integer) As List(Of ClassCAR_FLOW_EXCHANGE) Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, _
                          ByVal flag As String) As List(Of ClassCAR_FLOW_EXCHANGE) Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetListByFlag
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Delete")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, _
                          ByVal flag As Integer) As List(Of ClassCAR_FLOW_EXCHANGE) Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetListByFlag

        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal sqlConn As SqlClient.SqlConnection, _
                          ByVal flag As String) As List(Of ClassCAR_FLOW_EXCHANGE) Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens a connection, inserts through the connection overload and disposes the connection. A
    ''' return of -1 means a failure was logged.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Builds one INSERT from every property except ID. The ID column is not sent, and t.ID is left
    ''' unchanged by this call. Because VB's Trim turns Nothing into an empty string, an unset
    ''' string property is stored as ''.
    ''' </summary>
    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, _
                          ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Insert
        Try
            With t
                ' LIMIT_TIME and NODE_LEVEL are Integers and are written unquoted. For example,
                ' LIMIT_TIME 3 and NODE_LEVEL 2 produce the sequence 'org name',3,'user
                ' code','user name',2,'desc' in the VALUES list.
                Dim sqlState As String = "INSERT INTO CAR_FLOW_EXCHANGE " & _
                                         " (FLOW_ID, FLOW_NODE_ID, FLOW_NODE_NAME, ORG_CODE, ORG_NAME, LIMIT_TIME, USER_CODE, USER_NAME, " & _
                                         " NODE_LEVEL, FLOW_NODE_DESC) VALUES ('" & Replace(Trim(.FLOW_ID), "'", "''") & "','" & _
                                         Replace(Trim(.FLOW_NODE_ID), "'", "''") & "','" & _
                                         Replace(Trim(.FLOW_NODE_NAME), "'", "''") & "','" & _
                                         Replace(Trim(.ORG_CODE), "'", "''") & "','" & _
                                         Replace(Trim(.ORG_NAME), "'", "''") & "'," & _
                                         (.LIMIT_TIME) & ",'" & _
                                         Replace(Trim(.USER_CODE), "'", "''") & "','" & _
                                         Replace(Trim(.USER_NAME), "'", "''") & "'," & _
                                         .NODE_LEVEL & ",'" & _
                                         Replace(Trim(.FLOW_NODE_DESC), "'", "''") & "')"
                ' Returns whatever SqlExecuteNonQuery returns. The -1 below is reached only
                ' through the catch.
                Return SqlExecuteNonQuery(sqlConn, sqlState)

            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Opens a connection for a single update and passes the inner overload's result through.
    ''' </summary>
    Public Function Update(ByVal dbStr As String, ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Update
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Update")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Rewrites every column except ID on the row whose id equals t.ID. This means t must hold a
    ''' complete record: an empty or Nothing string property overwrites the stored value with ''.
    ''' Trimming, quote doubling and bare Integers follow the same rules as in Insert.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlClient.SqlConnection, _
                            ByVal t As ClassCAR_FLOW_EXCHANGE) As Integer Implements InterfaceSqlCommon(Of ClassCAR_FLOW_EXCHANGE).Update
        Try
            With t
                Dim sqlState As String = "UPDATE CAR_FLOW_EXCHANGE " & _
                              " SET FLOW_ID ='" & Replace(Trim(.FLOW_ID), "'", "''") & "'," & _
                              " FLOW_NODE_ID ='" & Replace(Trim(.FLOW_NODE_ID), "'", "''") & "'," & _
                              " FLOW_NODE_NAME ='" & Replace(Trim(.FLOW_NODE_NAME), "'", "''") & "'," & _
                              " ORG_CODE ='" & Replace(Trim(.ORG_CODE), "'", "''") & "'," & _
                              " ORG_NAME ='" & Replace(Trim(.ORG_NAME), "'", "''") & "'," & _
                              " LIMIT_TIME =" & .LIMIT_TIME & "," & _
                              " USER_CODE ='" & Replace(Trim(.USER_CODE), "'", "''") & "'," & _
                              " USER_NAME ='" & Replace(Trim(.USER_NAME), "'", "''") & "'," & _
                              " NODE_LEVEL =" & .NODE_LEVEL & "," & _
                              " FLOW_NODE_DESC = '" & Replace(Trim(.FLOW_NODE_DESC), "'", "''") & "' where id=" & t.ID
                ' If no row has t.ID, the statement changes nothing and the database raises no
                ' error.
                Return SqlExecuteNonQuery(sqlConn, sqlState)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassCAR_FLOW_EXCHANGEManager_ Update")
        End Try
        Return -1
    End Function
End Class

''' <summary>
''' Holds one CAR_FLOW_EXCHANGE row. Each property mirrors one column that GetClassFromReader reads
''' and that Insert and Update write, and the Integer fields start at 0 until they are set.
''' </summary>
Public Class ClassCAR_FLOW_EXCHANGE
    ''' <summary>
    ''' The row key used by Delete, GetClassByID and the where clause in Update. Insert does not
    ''' send it.
    ''' </summary>
    Private IDValue As Integer
    Private FLOW_IDValue As String
    Private FLOW_NODE_IDValue As String
    Private FLOW_NODE_NAMEValue As String
    Private ORG_CODEValue As String
    Private ORG_NAMEValue As String
    ''' <summary>
    ''' Integer, so it is concatenated into SQL without quotes, and an unset value is written as 0.
    ''' </summary>
    Private LIMIT_TIMEValue As Integer
    Private USER_CODEValue As String
    Private USER_NAMEValue As String
    ''' <summary>
    ''' The sort key for GetListByFlowID, which orders a flow's nodes by ascending level.
    ''' </summary>
    Private NODE_LEVELValue As Integer
    Private FLOW_NODE_DESCValue As String
    Public Property ID() As Integer
        Get
            Return IDValue
        End Get
        Set(ByVal value As Integer)
            IDValue = value
        End Set
    End Property
    Public Property FLOW_ID() As String
        Get
            Return FLOW_IDValue
        End Get
        Set(ByVal value As String)
            FLOW_IDValue = value
        End Set
    End Property
    Public Property FLOW_NODE_ID() As String
        Get
            Return FLOW_NODE_IDValue
        End Get
        Set(ByVal value As String)
            FLOW_NODE_IDValue = value
        End Set
    End Property
    Public Property FLOW_NODE_NAME() As String
        Get
            Return FLOW_NODE_NAMEValue
        End Get
        Set(ByVal value As String)
            FLOW_NODE_NAMEValue = value
        End Set
    End Property
    Public Property ORG_CODE() As String
        Get
            Return ORG_CODEValue
        End Get
        Set(ByVal value As String)
            ORG_CODEValue = value
        End Set
    End Property
    Public Property ORG_NAME() As String
        Get
            Return ORG_NAMEValue
        End Get
        Set(ByVal value As String)
            ORG_NAMEValue = value
        End Set
    End Property
    Public Property LIMIT_TIME() As Integer
        Get
            Return LIMIT_TIMEValue
        End Get
        Set(ByVal value As Integer)
            LIMIT_TIMEValue = value
        End Set
    End Property
    Public Property USER_CODE() As String
        Get
            Return USER_CODEValue
        End Get
        Set(ByVal value As String)
            USER_CODEValue = value
        End Set
    End Property
    Public Property USER_NAME() As String
        Get
            Return USER_NAMEValue
        End Get
        Set(ByVal value As String)
            USER_NAMEValue = value
        End Set
    End Property
    Public Property NODE_LEVEL() As Integer
        Get
            Return NODE_LEVELValue
        End Get
        Set(ByVal value As Integer)
            NODE_LEVELValue = value
        End Set
    End Property
    Public Property FLOW_NODE_DESC() As String
        Get
            Return FLOW_NODE_DESCValue
        End Get
        Set(ByVal value As String)
            FLOW_NODE_DESCValue = value
        End Set
    End Property
End Class
