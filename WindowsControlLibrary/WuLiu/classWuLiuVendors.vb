' Reads and writes rows of the wuLiuVendors table and maps them to ClassWuLiuVendors objects. Each
' operation comes in pairs: the overload taking a connection string opens its own SqlConnection
' inside Using and hands it to the overload taking a connection, which builds and runs the SQL.
' Failures are logged and returned as -1 or Nothing instead of being thrown. Single and list
' lookups share GetClassFromReader for mapping rows. The entity can also be written as one
' comma-separated line by ToString and read back by FromStr, which use the same field order.
Namespace WuLiu
    ''' <summary>
    ''' Holds no state between calls. A connection passed to the connection overloads must already
    ''' be open, and those overloads never close it; the caller keeps ownership.
    ''' </summary>
    Public Class ClassWuLiuVendorsManager
        Implements InterfaceSqlCommon(Of ClassWuLiuVendors)
        ''' <summary>
        ''' Deletes the row whose sn equals t.sn and returns the affected row count, so 0 means no
        ''' such row. An exception while opening the connection, or a t of Nothing failing in the
        ''' inner overload, ends as -1.
        ''' </summary>
        Public Function Delete(dbStr As String, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Delete
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    ' Returning from inside Using still disposes the connection after the inner
                    ' call has finished.
                    Return Me.Delete(sqlConn, t)
                End Using

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManagerDelete_sn")
            End Try
            Return -1
        End Function

        Public Function Delete(sqlConn As SqlClient.SqlConnection, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Delete
            Try

                Dim m_sqlCmd As String

                ' sn is an Integer, so for sn 42 the text becomes "delete from wuLiuVendors where
                ' sn=42".
                m_sqlCmd = "delete from wuLiuVendors where sn=" & t.sn

                Return ModuleSql.SqlExecuteNonQuery(sqlConn, m_sqlCmd)
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManagerDelete_sn")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Runs the same statement as Delete but takes the sn directly, so no entity is needed to
        ''' remove a row.
        ''' </summary>
        Function DeleteByFlag(dbStr As String, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).DeleteByFlag
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return DeleteByFlag(sqlConn, sn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManagerDeleteByFlag_sn")
            End Try
            Return -1
        End Function
        ''' <summary>
        ''' 删除数据库某条获取类
        ''' </summary>
        ''' <param name="sqlConn">数据库连接</param>
        ''' <param name="sn">sn </param>
        ''' <returns></returns>
        ''' <remarks>成功返回影响行数 0或1 ，失败返回-1</remarks>
        Function DeleteByFlag(sqlConn As SqlClient.SqlConnection, sn As Integer) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).DeleteByFlag
            Try


                Dim m_sqlCmd As String
                m_sqlCmd = "delete from wuLiuVendors where sn=" & sn
                Return ModuleSql.SqlExecuteNonQuery(sqlConn, m_sqlCmd)

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManagerDeleteByFlag_sn")

            End Try
            Return -1
        End Function
        ''' <summary>
        ''' 获取单个类
        ''' </summary>
        ''' <param name="dbStr">连接字符串</param>
        ''' <param name="sn">sn自增字段</param>
        ''' <returns>成功返回类 否则返回Nothing</returns>
        ''' <remarks></remarks>
        Function GetClassByFlag(dbStr As String, sn As Integer) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassByFlag
            ' Keyed on the Integer sn; the sibling overload taking a String looks up by vendorID,
            ' and the argument's type picks between them.
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetClassByFlag(sqlConn, sn)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassByFlag2")

            End Try
            Return Nothing
        End Function

        Function GetClassByFlag(dbStr As String, vendorID As String) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassByFlag
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetClassByFlag(sqlConn, vendorID)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassByFlag22")

            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' 获取单个类
        ''' </summary>
        ''' <param name="sqlConn">数据库连接</param>
        ''' <param name="sn">自增字段</param>
        ''' <returns>成功返回类 否则返回Nothing</returns>
        ''' <remarks></remarks>
        Function GetClassByFlag(sqlConn As SqlClient.SqlConnection, sn As Integer) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassByFlag
            Try
                ' The loop returns on the first Read, so it works as an If: the first row is
                ' mapped, and no row falls through to Nothing. A row that fails mapping also gives
                ' Nothing.
                Dim m_sqlCmd As String = "SELECT * FROM  wuLiuVendors where sn=" & sn & ""
                Using r = ModuleSql.SqlGetReader(sqlConn, m_sqlCmd, "ClassWuLiuVendorsManager_GetClassByFlag2")
                    While r.Read
                        Return GetClassFromReader(r)
                    End While
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassByFlag2")

            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' 获取单个类
        ''' </summary>
        ''' <param name="sqlConn">数据库连接</param>
        ''' <param name="vendorID">供应商编号</param>
        ''' <returns>成功返回类 否则返回Nothing</returns>
        ''' <remarks></remarks>
        Function GetClassByFlag(sqlConn As SqlClient.SqlConnection, vendorID As String) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassByFlag
            Try
                Dim m_sqlCmd As String = "SELECT * FROM  wuLiuVendors where vendorID=@vendorID"
                Using cmd As New SqlClient.SqlCommand(m_sqlCmd, sqlConn)
                    ' Nothing is replaced by an empty string so the parameter always has a value;
                    ' a Nothing vendorID then matches only rows whose vendorID is empty. This is
                    ' an exact match, and when several rows share a vendorID only the first one
                    ' returned is mapped.
                    cmd.Parameters.AddWithValue("@vendorID", If(vendorID, String.Empty))
                    Using r = cmd.ExecuteReader()
                        While r.Read
                            Return GetClassFromReader(r)
                        End While
                    End Using
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassByFlag1")

            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Reads each column by name and relies on implicit conversion into the properties. A
        ''' missing column, or a NULL that cannot convert (such as a NULL text column), throws
        ''' inside the Try, so the whole row comes back as Nothing rather than half filled.
        ''' </summary>
        Function GetClassFromReader(r As SqlClient.SqlDataReader) As ClassWuLiuVendors Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetClassFromReader
            Try
                Dim t As New ClassWuLiuVendors
                With t

                    .createDate = r("createDate")
                    .other = r("other")
                    .sn = r("sn")
                    .vendorId = r("vendorId")
                    .vendorTel = r("vendorTel")
                    .vendorName = r("vendorName")

                End With
                Return t
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetClassFromReader")
            End Try
            Return Nothing
        End Function

        Function GetListByFlag(dbStr As String, vendorID As String) As System.Collections.Generic.List(Of ClassWuLiuVendors) Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetListByFlag
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return GetListByFlag(sqlConn, vendorID)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetListByFlag1")
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Substring match: "12" matches vendorIDs such as "12" and "A120", and an empty or Nothing
        ''' vendorID gives the pattern '%%', which matches every non-NULL vendorID. Characters such
        ''' as % or _ in the input act as wildcards.
        ''' </summary>
        Function GetListByFlag(sqlConn As SqlClient.SqlConnection, vendorID As String) As System.Collections.Generic.List(Of ClassWuLiuVendors) Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetListByFlag
            Try
                Dim m_sqlCmd As String = "SELECT * FROM  wuLiuVendors where vendorID like '%' + @vendorID + '%'"
                Using cmd As New SqlClient.SqlCommand(m_sqlCmd, sqlConn)
                    cmd.Parameters.AddWithValue("@vendorID", If(vendorID, String.Empty))
                    Using r = cmd.ExecuteReader()
                        Dim lst As New List(Of ClassWuLiuVendors)
                        While r.Read
                            Dim s = GetClassFromReader(r)
                            ' Rows that fail mapping are skipped, so one bad row does not cancel
                            ' the list.
                            If s IsNot Nothing Then
                                lst.Add(s)
                            End If
                        End While
                        ' An empty list means no match; Nothing is returned only after an
                        ' exception.
                        Return lst
                    End Using
                End Using

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_GetListByFlag1")

            End Try
            Return Nothing
        End Function

        Public Function Insert(dbStr As String, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Insert
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return Me.Insert(sqlConn, t)
                End Using
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_Insert")
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' The four text fields are trimmed, and Strings.Trim turns Nothing into an empty string.
        ''' createDate is always the current time, whatever t.createDate holds. sn is not in the
        ''' column list, and t.sn is not updated with the value the row receives. The result is the
        ''' affected row count, -1 on error.
        ''' </summary>
        Public Function Insert(sqlConn As SqlClient.SqlConnection, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Insert
            Try
                With t
                    Dim m_msg As String = "INSERT INTO wuLiuVendors  (vendorId, vendorName, vendorTel, other, createDate)  VALUES (@vendorId,@vendorName,@vendorTel,@other,@createDate)"
                    Using cmd As New SqlClient.SqlCommand(m_msg, sqlConn)
                        cmd.Parameters.AddWithValue("@vendorId", Trim(.vendorId))
                        cmd.Parameters.AddWithValue("@vendorName", Trim(.vendorName))
                        cmd.Parameters.AddWithValue("@vendorTel", Trim(.vendorTel))
                        cmd.Parameters.AddWithValue("@other", Trim(.other))
                        cmd.Parameters.AddWithValue("@createDate", Now)
                        Return cmd.ExecuteNonQuery()
                    End Using
                End With
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_Insert")

            End Try
            Return -1
        End Function

        Public Function Update(dbStr As String, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Update
            Try
                Using sqlConn As New SqlClient.SqlConnection(dbStr)
                    sqlConn.Open()
                    Return Me.Update(sqlConn, t)
                End Using

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_update")
            End Try
            Return -1
        End Function

        Public Function Update(sqlConn As SqlClient.SqlConnection, t As ClassWuLiuVendors) As Integer Implements InterfaceSqlCommon(Of ClassWuLiuVendors).Update
            Try

                With t

                    ' Only the four text fields are written; createDate is never changed by an
                    ' update. A t.sn that matches no row gives 0.
                    Dim m_msg As String = "UPDATE wuLiuVendors  SET       vendorId =@vendorId, vendorName =@vendorName, vendorTel =@vendorTel, other =@other where sn=" & t.sn & ""
                    Using cmd As New SqlClient.SqlCommand(m_msg, sqlConn)
                        cmd.Parameters.AddWithValue("@vendorId", Trim(.vendorId))
                        cmd.Parameters.AddWithValue("@vendorName", Trim(.vendorName))
                        cmd.Parameters.AddWithValue("@vendorTel", Trim(.vendorTel))
                        cmd.Parameters.AddWithValue("@other", Trim(.other))
                        Return cmd.ExecuteNonQuery()
                    End Using
                End With

            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendorsManager_update")

            End Try
            Return -1
        End Function

        Function GetListByFlag1(dbStr As String, flag As Integer) As System.Collections.Generic.List(Of ClassWuLiuVendors) Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetListByFlag
            Return Nothing

        End Function

        Function GetListByFlag1(sqlConn As System.Data.SqlClient.SqlConnection, flag As Integer) As System.Collections.Generic.List(Of ClassWuLiuVendors) Implements InterfaceSqlCommon(Of ClassWuLiuVendors).GetListByFlag
            Return Nothing
        End Function


    End Class
    ''' <summary>
    ''' One vendor record. Its properties match the columns read by GetClassFromReader, and sn is
    ''' the key used by Delete and Update.
    ''' </summary>
    Public Class ClassWuLiuVendors
        Sub New()

            With Me

                ' Without a leading dot this still sets Me.createDate. A new object gets the
                ' current time, the placeholder "无" in the text fields except vendorId, which is
                ' empty, and sn 0.
                createDate = Now
                .other = "无"
                .vendorId = ""
                .vendorTel = "无"
                .vendorName = "无"
            End With
        End Sub
        Public Property vendorName As String

        Public Property createDate As Date


        Public Property other As String
        Public Property vendorTel As String
        Public Property vendorId As String

        Public Property sn As Integer

        ''' <summary>
        ''' Field order is createDate (via ConvertDateToUtcMs), other, sn, vendorId, vendorTel,
        ''' vendorName, exactly the order FromStr reads. Fields are joined without escaping, so text
        ''' fields must contain no comma for a split line to yield the six parts FromStr expects.
        ''' </summary>
        Public Overrides Function ToString() As String
            With Me
                Return ConvertDateToUtcMs(.createDate) & "," & .other & "," & .sn & "," & .vendorId & "," & .vendorTel & "," & .vendorName

            End With
        End Function
        ''' <summary>
        ''' Expects the six parts of a ToString line, usually after splitting on commas. Fewer than
        ''' six returns False with nothing changed, and extra parts are ignored. Fields are assigned
        ''' one by one, so a failure part way leaves earlier fields changed. For example, an sn part
        ''' of "abc" makes CInt throw after createDate and other are already overwritten, and the
        ''' result is False. A Nothing array throws on Length inside the Try and also gives False.
        ''' </summary>
        Function FromStr(myStr As String()) As Boolean
            Try
                If myStr.Length < 6 Then Return False

                With Me
                    Dim cnt As Integer = 0

                    .createDate = GetDateFromUtcMs(CLng(myStr(cnt)))
                    cnt += 1
                    .other = myStr(cnt)
                    cnt += 1
                    .sn = CInt(myStr(cnt))
                    cnt += 1
                    .vendorId = myStr(cnt)
                    cnt += 1
                    .vendorTel = myStr(cnt)
                    cnt += 1
                    .vendorName = myStr(cnt)
                End With
                Return True
            Catch ex As Exception
                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassWuLiuVendors_FromStr")
            End Try
            Return False
        End Function


    End Class
End Namespace
