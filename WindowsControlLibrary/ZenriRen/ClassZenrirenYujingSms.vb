Namespace ZenriRen
''' <summary>
''' Reads and writes ZenrirenYujingSms rows. Each connection-string overload opens its own
''' connection and delegates to the SqlConnection overload, which expects a connection the caller
''' has already opened.
''' </summary>
Public Class ClassZenrirenYujingSmsManager
    Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms)

    Public Function Delete(dbStr As String, t As ClassZenrirenYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).Delete

    End Function

    Public Function Delete(sqlConn As SqlClient.SqlConnection, t As ClassZenrirenYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).Delete

    End Function

    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).DeleteByFlag

    End Function

    Public Function DeleteByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).DeleteByFlag

    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassZenrirenYujingSms Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(dbStr As String, flag As String) As ClassZenrirenYujingSms Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As ClassZenrirenYujingSms Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetClassByFlag
        Return Nothing
    End Function

    Public Function GetClassByFlag(sqlConn As SqlClient.SqlConnection, flag As String) As ClassZenrirenYujingSms Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetClassByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' The Using block disposes the connection even though Return sits inside it. Any failure,
    ''' including Open, is logged and returns Nothing, so callers must tell Nothing (error) apart
    ''' from an empty list (no rows).
    ''' </summary>
    Public Function GetList(dbStr As String, st As Date, et As Date, rcvNamesListStr As String, carriersListStr As String, docsListStr As String) As List(Of ClassZenrirenYujingSms)
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return GetList(sqlConn, st, et, rcvNamesListStr, carriersListStr, docsListStr)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenYujingSmsManager_ GetList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one SELECT that joins SMS rows to FiveData on doc_Number and keeps rows whose
    ''' createDate lies between st and et, inclusive at both ends. A list for which
    ''' GetSQLStatementsSplitWithComma returns an empty string adds no condition.
    ''' </summary>
    Public Function GetList(sqlConn As SqlClient.SqlConnection, st As Date, et As Date, rcvNamesListStr As String, carriersListStr As String, docsListStr As String) As List(Of ClassZenrirenYujingSms)
        Try
            ' Because of the INNER JOIN, an SMS row whose doc_Number has no FiveData row never
            ' appears in the result.
            Dim strCmd As String = "SELECT     ZenrirenYujingSms.*, FiveData.Carrier_Name, FiveData.Send_Site_Name, FiveData.Rcv_Name  FROM  ZenrirenYujingSms INNER JOIN    FiveData ON ZenrirenYujingSms.doc_Number = FiveData.Doc_Number  where ZenrirenYujingSms.createDate>='" & ToSqlDateText(st) & "' and ZenrirenYujingSms.createDate<='" & ToSqlDateText(et) & "' "
            Dim quotedList As String = GetSQLStatementsSplitWithComma(rcvNamesListStr)
            ' The conditions are joined with AND, so a row must match every list that produced a
            ' condition.
            If (quotedList.Length > 0) Then
                strCmd += " and  FiveData.Rcv_Name in (" & quotedList & ")"
            End If
            quotedList = GetSQLStatementsSplitWithComma(carriersListStr)
            If (quotedList.Length > 0) Then
                strCmd += " and  FiveData.Carrier_Name in (" & quotedList & ")"
            End If

            quotedList = GetSQLStatementsSplitWithComma(docsListStr)
            If (quotedList.Length > 0) Then
                strCmd += " and  ZenrirenYujingSms.doc_Number in (" & quotedList & ")"
            End If
            Dim res As New List(Of ClassZenrirenYujingSms)

            Using reader = ModuleSql.SqlGetReader(sqlConn, strCmd, "ClassZenrirenYujingSmsManager_ GetList")
                While reader.Read
                    Dim t = GetClassFromReader(reader)
                    ' GetClassFromReader returns Nothing for a row it cannot convert, for example
                    ' one with a NULL column that CStr or CInt rejects. Such rows are skipped, and
                    ' the remaining rows are still returned.
                    If t IsNot Nothing Then
                        res.Add(t)
                    End If
                End While
            End Using

            Return res

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenYujingSmsManager_ GetList")
        End Try
        ' Reached only after an exception; any rows collected before a mid-read failure are
        ' discarded.
        Return Nothing
    End Function

    ''' <summary>
    ''' Expects the joined columns Rcv_Name, Send_Site_Name and Carrier_Name, so it fits readers
    ''' from the GetList query. A DBNull in any mapped column makes its conversion throw, which is
    ''' logged and yields Nothing.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlClient.SqlDataReader) As ClassZenrirenYujingSms Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetClassFromReader
        Try
            Dim t As New ClassZenrirenYujingSms
            With t
                .sn = CInt(r("sn"))
                .createDate = CDate(r("createDate"))
                ' Doc_Number, Rcv_Name, Send_Site_Name and Carrier_Name are not declared in
                ' ClassZenrirenYujingSms and come from ClassFiveData.
                .Doc_Number = CStr(r("doc_Number"))
                .yuJingSite = CStr(r("yuJingSite"))
                .yuJingContent = CStr(r("yuJingContent"))
                .rcvPhone = CStr(r("rcvPhone"))
                .userName = CStr(r("userName"))
                .userRole = CInt(r("userRole"))
                .Rcv_Name = CStr(r("Rcv_Name"))
                .Send_Site_Name = CStr(r("Send_Site_Name"))
                .Carrier_Name = CStr(r("Carrier_Name"))

            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenYujingSmsManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(dbStr As String, flag As Integer) As List(Of ClassZenrirenYujingSms) Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(dbStr As String, flag As String) As List(Of ClassZenrirenYujingSms) Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlConn As SqlClient.SqlConnection, flag As Integer) As List(Of ClassZenrirenYujingSms) Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetListByFlag
        Return Nothing
    End Function

    Public Function GetListByFlag(sqlConn As SqlClient.SqlConnection, flag As String) As List(Of ClassZenrirenYujingSms) Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).GetListByFlag
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns -1 if opening the connection or the insert fails; otherwise it passes back the row
    ''' count from the connection overload.
    ''' </summary>
    Public Function Insert(dbStr As String, t As ClassZenrirenYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).Insert
        Try
            Using sqlConn As New SqlClient.SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenYujingSmsManager_ Insert")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' sn is not written by this insert. createDate is set from Now at insert time rather than from
    ''' t.createDate, so the stored time is when the row was written.
    ''' </summary>
    Public Function Insert(sqlConn As SqlClient.SqlConnection, t As ClassZenrirenYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).Insert
        Try
            With t
                Dim strCmd As String = "INSERT INTO ZenrirenYujingSms  (createDate, doc_Number, yuJingSite, yuJingContent, rcvPhone, userName, userRole)  VALUES  (@createDate, @doc_Number, @yuJingSite, @yuJingContent, @rcvPhone, @userName, @userRole)"

                Using cmd As New SqlClient.SqlCommand(strCmd, sqlConn)
                    cmd.Parameters.AddWithValue("@createDate", Now)
                    ' If(x, "") sends an empty string in place of Nothing, so no parameter goes
                    ' out without a value. Those columns also come back as text that
                    ' GetClassFromReader's CStr accepts.
                    cmd.Parameters.AddWithValue("@doc_Number", If(.Doc_Number, ""))
                    cmd.Parameters.AddWithValue("@yuJingSite", If(.yuJingSite, ""))
                    cmd.Parameters.AddWithValue("@yuJingContent", If(.yuJingContent, ""))
                    cmd.Parameters.AddWithValue("@rcvPhone", If(.rcvPhone, ""))
                    cmd.Parameters.AddWithValue("@userName", If(.userName, ""))
                    ' userRole is an Integer, so it needs no fallback; an unset role is stored as
                    ' 0.
                    cmd.Parameters.AddWithValue("@userRole", .userRole)
                    ' Returns the affected row count from ExecuteNonQuery, normally 1 for this
                    ' single-row INSERT.
                    Return cmd.ExecuteNonQuery()
                End Using

            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenYujingSmsManager_ Insert")
        End Try
        Return -1

    End Function

    Public Function Update(dbStr As String, t As ClassZenrirenYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).Update

    End Function

    Public Function Update(sqlConn As SqlClient.SqlConnection, t As ClassZenrirenYujingSms) As Integer Implements InterfaceSqlCommon(Of ClassZenrirenYujingSms).Update

    End Function
End Class

''' <summary>
''' Extends ClassFiveData with the SMS fields. Its strings start as "" and createDate as the
''' construction time, so a fresh instance goes through Insert with empty text columns.
''' </summary>
Public Class ClassZenrirenYujingSms
    Inherits ClassFiveData
    Public Property userRole As Integer
    Public Property userName As String = ""
    Public Property rcvPhone As String = ""
    Public Property yuJingContent As String = ""
    Public Property yuJingSite As String = ""
    ''' <summary>
    ''' Insert ignores this value, and GetClassFromReader overwrites it with the stored one.
    ''' </summary>
    Public Property createDate As Date = Now

End Class
End Namespace
