''' <summary>
''' Models a taxi call record (ClassTaxiCallMsg) and the rows of the TaxiCallPhoneBlack table in SQL
''' Server (ClassTaxiCallPhoneBlack), which ClassTaxiCallPhoneBlackManager reads and writes. Most
''' manager operations come in pairs: the connection-string overload opens a SqlConnection inside
''' Using and delegates to the overload that takes an already open connection. Every shown read maps
''' each row through GetClassFromReader. Failures are logged as Critical through My.Application.Log
''' and reach callers only as -1 for counts or Nothing for objects and lists, so callers must check
''' for both.
''' </summary>
Public Class ClassTaxiCallMsg
    Public Property navDistance As Decimal
    ''' <summary>
    ''' yuYueDate and ackDate are not touched by the constructor, so they keep the time the object
    ''' was created until a caller sets them.
    ''' </summary>
    Public Property yuYueDate As Date = Now()
    Public Property personCount As Integer
    Public Property companyID As String
    Public Property ackDate As Date = Now()
    ''' <summary>
    ''' isAcked is an enum, not a Boolean, and the constructor leaves it at the enum's zero value.
    ''' </summary>
    Public Property isAcked As Voice.EnumTaxiCallAckResult
    Public Property ackVno As String
    Public Property oprState As EnumDatabaseOprState
    Public Property success As Boolean
    Public Property destLat As Double
    Public Property destLng As Double
    Public Property sn As Integer
    Public Property depAddr As String
    Public Property depLng As Double
    Public Property depLat As Double
    Public Property destAddr As String
    Public Property callPhone As String
    Public Property callContent As String
    Public Property callType As EnumTaxiCallType
    ''' <summary>
    ''' callDate and createDate get Now here and again in the constructor, so they end up holding
    ''' the moment New ran.
    ''' </summary>
    Public Property callDate As Date = Now()
    Public Property createDate As Date = Now()
    Public Property callSrc As EnumAccessDeviceType
    Public Property callLng As Double
    Public Property callLat As Double
    Public Property xiaoFei As Double
    Public Property callID As Integer

    ''' <summary>
    ''' Sets every string except ackVno to "" so ToString and callers don't meet Nothing there;
    ''' navDistance, personCount, sn, success, oprState, isAcked and ackVno keep their type
    ''' defaults.
    ''' </summary>
    Public Sub New()
        With Me
            .callContent = ""
            .callDate = Now
            ' callID starts at -1 rather than 0.
            .callID = -1
            .callLat = 0
            .callLng = 0
            .callPhone = ""
            ' Any caller that doesn't override callSrc and callType gets these two enum members.
            .callSrc = EnumAccessDeviceType.未知
            .callType = EnumTaxiCallType.及时叫车
            .createDate = Now
            .depAddr = ""
            .depLat = 0
            .depLng = 0
            .destAddr = ""
            .xiaoFei = 0
            .destLng = 0
            .destLat = 0
            .companyID = ""
        End With
    End Sub

    ''' <summary>
    ''' Formats 19 of the 26 properties; navDistance, yuYueDate, personCount, companyID, ackDate,
    ''' isAcked and ackVno are left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            ' Placeholder indexes must line up with the argument order, so a new field needs both
            ' a new {n} and an argument in the same position; dates and numbers use the current
            ' culture.
            Return String.Format("callContent:{0}, callDate:{1}, callID:{2}, callLat:{3}, callLng:{4}, callPhone:{5}, callSrc:{6}, callType:{7}, createDate:{8}, depAddr:{9}, depLat:{10}, depLng:{11}, destAddr:{12}, destLat:{13}, destLng:{14}, oprState:{15}, sn:{16}, success:{17}, xiaoFei:{18}", .callContent, .callDate, .callID, .callLat, .callLng, .callPhone, .callSrc, .callType, .createDate, .depAddr, .depLat, .depLng, .destAddr, .destLat, .destLng, .oprState, .sn, .success, .xiaoFei)
        End With

    End Function
End Class


Public Class ClassTaxiCallPhoneBlackManager
    Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack)

    ''' <summary>
    ''' Returns the row count from the connection overload, or -1 if opening the connection throws;
    ''' the inner overload also returns -1 on its own failure, so -1 doesn't say which step failed.
    ''' </summary>
    Public Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Delete

        Try
            Using cmdSqlConnection As New SqlClient.SqlConnection(dbStr)
                cmdSqlConnection.Open()
                ' Returning inside Using still disposes the connection before the value reaches
                ' the caller.
                Return Delete(cmdSqlConnection, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function Delete(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Delete
        Try
            ' Only t.id is used; with t.id = 5 the text becomes "delete from TaxiCallPhoneBlack
            ' where id=5", and a Nothing t throws inside Try and yields -1.
            Dim sqlStr As String = "delete from TaxiCallPhoneBlack where id=" & t.id
            ' The count from SqlExecuteNonQuery is passed back unchanged.
            Return SqlExecuteNonQuery(sqlConn, sqlStr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' The flag argument is treated as the row id and handed to DeleteByID.
    ''' </summary>
    Public Function DeleteByFlag(ByVal dbStr As String, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).DeleteByFlag
        Try
            Using cmdSqlConnection As New SqlClient.SqlConnection(dbStr)
                cmdSqlConnection.Open()
                Return DeleteByID(cmdSqlConnection, id)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Delete")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Same delete as the object overload, but keyed by a raw id instead of t.id.
    ''' </summary>
    Public Function DeleteByID(ByVal sqlConn As SqlClient.SqlConnection, ByVal id As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).DeleteByFlag
        Try
            Dim sqlStr As String = "delete from TaxiCallPhoneBlack where id=" & id
            Return SqlExecuteNonQuery(sqlConn, sqlStr)

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Delete")
        End Try
        Return -1
    End Function

    Public Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassByFlag

    End Function

    ''' <summary>
    ''' Nothing means either no matching row or a failure; the two cases look the same to the
    ''' caller.
    ''' </summary>
    Public Function GetClassByPhoneNum(ByVal dbStr As String, ByVal phoneNum As String) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassByFlag
        Try
            Using cmdSqlConnection As New SqlClient.SqlConnection(dbStr)
                cmdSqlConnection.Open()
                Return GetClassByPhoneNum(cmdSqlConnection, phoneNum)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetClassByPhoneNum")
        End Try
        Return Nothing
    End Function

    Public Function GetClassByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As Integer) As WindowsControlLibrary.ClassTaxiCallPhoneBlack Implements WindowsControlLibrary.InterfaceSqlCommon(Of WindowsControlLibrary.ClassTaxiCallPhoneBlack).GetClassByFlag

    End Function

    Public Function GetClassByPhoneNum(ByVal sqlConn As SqlClient.SqlConnection, ByVal phoneNum As String) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassByFlag
        Try
            ' The phone number is bound as @tel and trimmed first, so surrounding spaces in the
            ' input don't stop a match.
            Dim sqlStr As String = "select * from TaxiCallPhoneBlack where tel=@tel"
            Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                cmd.Parameters.AddWithValue("@tel", Trim(phoneNum))
                Using r As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    ' Returning inside the loop yields only the first matching row; with no ORDER
                    ' BY, which row is first among duplicates is up to the server, and no rows
                    ' falls through to Nothing.
                    While r.Read
                        Return GetClassFromReader(r)
                    End While
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetClassByPhoneNum")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Needs the reader positioned on a row with createDate, id, oprUser, reason and tel columns;
    ''' if a conversion throws, for example on a NULL value, the error is logged and Nothing is
    ''' returned instead of a partial object.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlClient.SqlDataReader) As ClassTaxiCallPhoneBlack Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetClassFromReader
        Try
            Dim temp As New ClassTaxiCallPhoneBlack
            With temp
                .createDate = r("createDate")
                .id = r("id")
                .oprUser = r("oprUser")
                ' reason and tel are trimmed on the way out, matching the trimming Insert does on
                ' the way in.
                .reason = Trim(r("reason"))
                .tel = Trim(r("tel"))
            End With
            Return temp
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlag(ByVal dbStr As String, ByVal flag As String) As List(Of ClassTaxiCallPhoneBlack) Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetListByFlag

        Return Nothing
    End Function

    ''' <summary>
    ''' An empty table gives an empty list, while a failure gives Nothing.
    ''' </summary>
    Public Function GetList(ByVal dbStr As String) As List(Of ClassTaxiCallPhoneBlack)
        Try
            Using cmdSqlConnection As New SqlClient.SqlConnection(dbStr)
                cmdSqlConnection.Open()
                Return GetList(cmdSqlConnection)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetList")
        End Try
        Return Nothing
    End Function

    Public Function GetList(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassTaxiCallPhoneBlack)
        Try
            Dim sqlStr As String = "select * from TaxiCallPhoneBlack "
            ' The reader is disposed by this Using before the caller's connection closes.
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetList")
                Dim rValue As New List(Of ClassTaxiCallPhoneBlack)
                While r.Read
                    Dim temp As ClassTaxiCallPhoneBlack = GetClassFromReader(r)
                    ' Rows that GetClassFromReader can't map are skipped, so the list can be
                    ' shorter than the number of rows read.
                    If temp IsNot Nothing Then
                        rValue.Add(temp)
                    End If
                End While
                Return rValue
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens its own connection and returns the rows whose oprUser equals csn, or Nothing on
    ''' failure.
    ''' </summary>
    Public Function GetListByCsn(ByVal dbStr As String, ByVal csn As Integer) As List(Of ClassTaxiCallPhoneBlack) Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetListByFlag
        Try
            Using cmdSqlConnection As New SqlClient.SqlConnection(dbStr)
                cmdSqlConnection.Open()
                Return GetListByCsn(cmdSqlConnection, csn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetListByCsn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCsn(ByVal sqlConn As SqlClient.SqlConnection, ByVal csn As Integer) As List(Of ClassTaxiCallPhoneBlack) Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).GetListByFlag
        Try
            ' With csn = 12 the query is "select * from TaxiCallPhoneBlack where oprUser=12".
            Dim sqlStr As String = "select * from TaxiCallPhoneBlack where oprUser=" & csn
            Using r As SqlClient.SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetListByCsn")
                Dim rValue As New List(Of ClassTaxiCallPhoneBlack)
                While r.Read
                    Dim temp As ClassTaxiCallPhoneBlack = GetClassFromReader(r)
                    If temp IsNot Nothing Then
                        rValue.Add(temp)
                    End If
                End While
                Return rValue
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ GetListByCsn")
        End Try
        Return Nothing
    End Function

    Public Function GetListByFlagNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal flag As String) As List(Of WindowsControlLibrary.ClassTaxiCallPhoneBlack) Implements WindowsControlLibrary.InterfaceSqlCommon(Of WindowsControlLibrary.ClassTaxiCallPhoneBlack).GetListByFlag

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the inserted row count, or -1 if the connection can't be opened or the insert fails.
    ''' </summary>
    Public Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Insert
        Try
            Using cmdSqlConnection As New SqlClient.SqlConnection(dbStr)
                cmdSqlConnection.Open()
                Return Insert(cmdSqlConnection, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Insert(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Insert
        Try
            With t
                ' The table is named with its database and schema, so the insert goes to
                ' serverdatanew.dbo whatever database the connection string selects; id is not
                ' inserted and t.id is not updated afterwards.
                Dim sqlStr As String = "INSERT INTO [serverdatanew].[dbo].[TaxiCallPhoneBlack] " & _
                " ([tel]           ,[createDate]           ,[oprUser]           ,[reason]) " & _
                " VALUES (@tel, @createDate, @oprUser, @reason)"
                Using cmd As New SqlClient.SqlCommand(sqlStr, sqlConn)
                    cmd.Parameters.AddWithValue("@tel", Trim(.tel))
                    ' createDate is taken from Now at insert time; the value in t.createDate is
                    ' ignored.
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    cmd.Parameters.AddWithValue("@oprUser", .oprUser)
                    cmd.Parameters.AddWithValue("@reason", Trim(.reason))
                    ' ExecuteNonQuery gives the affected row count, 1 for a single insert.
                    Return cmd.ExecuteNonQuery()
                End Using
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiCallPhoneBlackManager_ Insert")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiCallPhoneBlack) As Integer Implements InterfaceSqlCommon(Of ClassTaxiCallPhoneBlack).Update

    End Function

    Public Function UpdateNotUse(ByVal sqlConn As SqlClient.SqlConnection, ByVal t As WindowsControlLibrary.ClassTaxiCallPhoneBlack) As Integer Implements WindowsControlLibrary.InterfaceSqlCommon(Of WindowsControlLibrary.ClassTaxiCallPhoneBlack).Update

    End Function
End Class

''' <summary>
''' One row of TaxiCallPhoneBlack, filled by GetClassFromReader and written by Insert; oprUser is
''' the column GetListByCsn filters on.
''' </summary>
Public Class ClassTaxiCallPhoneBlack
    Public Property id As Integer
    Public Property tel As String
    Public Property createDate As Date = Now
    Public Property oprUser As Integer
    Public Property reason As String
    ''' <summary>
    ''' MemberwiseClone makes a shallow copy; all members are value types or strings, so changing
    ''' the copy's properties leaves the original unchanged.
    ''' </summary>
    Public Function Clone() As ClassTaxiCallPhoneBlack
        Return MemberwiseClone()
    End Function
End Class
