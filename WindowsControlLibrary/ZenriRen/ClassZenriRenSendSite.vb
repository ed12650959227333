' Reads and writes rows of the ZenriRenSendSite table through ADO.NET, carrying each row as a
' ClassZenriRenSendSite. Most operations come in two overloads. The one taking a connection string
' opens its own connection and hands it to the one taking an open SqlConnection, which does the
' work. Writes go through ExecuteSendSiteCommand, which binds the four text parameters. Reads go
' through GetCityListWithParameters or GetCityListCommon, which map each row with
' GetSendSiteFromReader. Errors are logged and swallowed, so callers get 0 or Nothing instead of
' an exception. A read that finds no rows also returns Nothing rather than an empty list.
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Namespace ZenriRen
Public Class ClassZenriRenSendSiteManager
    ''' <summary>
    ''' Returns the number of rows affected. If opening the connection or the update fails, the
    ''' exception is logged and the function falls through to the default 0, the same value as when
    ''' no id matches.
    ''' </summary>
    Public Function UpdateCity(ByVal dbStr As String, sc As ClassZenriRenSendSite) As Integer
        Try
            ' The Using closes the connection whether the inner call returns or throws.
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return UpdateCity(sqlconn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateCity")
        End Try
    End Function
    ''' <summary>
    ''' The row is chosen by sc.id, and deleted is written into the text as a number; for id 42 and
    ''' deleted 1, the command ends with "deleted=1 where id =42". The four text columns come from
    ''' parameters bound in ExecuteSendSiteCommand.
    ''' </summary>
    Public Function UpdateCity(ByVal sqlConn As SqlConnection, sc As ClassZenriRenSendSite) As Integer
        Try
            Dim sqlComm As String
            With sc
                sqlComm = "UPDATE ZenriRenSendSite SET Type_Code =@Type_Code, Send_Id =@Send_Id, Send_Name =@Send_Name" &
                ", Send_Site_Name =@Send_Site_Name, deleted=" & CStr(.deleted) & " where id =" & sc.id
            End With
            Return ExecuteSendSiteCommand(sqlConn, sqlComm, sc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateCity")
        End Try
    End Function
    Public Function UpdateCityByTypeCodeSendId(ByVal dbStr As String, sc As ClassZenriRenSendSite) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return UpdateCityByTypeCodeSendId(sqlconn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateCityByTypeCodeSendId")
        End Try
    End Function

    ''' <summary>
    ''' Every row sharing the trimmed Type_Code and Send_Id is updated, so the returned count can
    ''' exceed 1.
    ''' </summary>
    Public Function UpdateCityByTypeCodeSendId(ByVal sqlConn As SqlConnection, sc As ClassZenriRenSendSite) As Integer
        Try
            Dim sqlComm As String
            With sc
                ' Unlike UpdateCity, this selects the rows by Type_Code and Send_Id, so id is
                ' neither matched nor written.
                sqlComm = "UPDATE ZenriRenSendSite SET Type_Code =@Type_Code, Send_Id =@Send_Id, Send_Name =@Send_Name" &
                ", Send_Site_Name =@Send_Site_Name ,deleted=" & CStr(.deleted) & " where Type_Code =@Type_Code and Send_Id =@Send_Id"
            End With
            Return ExecuteSendSiteCommand(sqlConn, sqlComm, sc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateCityByTypeCodeSendId")
        End Try
    End Function

    Public Function WriteSendNameList(ByVal dbStr As String, sc As ClassZenriRenSendSite) As Integer
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return WriteSendNameList(sqlconn, sc)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteSendNameList")
        End Try
    End Function

    ''' <summary>
    ''' Inserts one row, with sc.id and sc.deleted written into the text as numbers. Sn and
    ''' createDate are not in the column list, so the object's values for them are not stored.
    ''' Returns 1 after a successful insert, or 0 after any logged failure.
    ''' </summary>
    Public Function WriteSendNameList(ByVal sqlConn As SqlConnection, sc As ClassZenriRenSendSite) As Integer
        Try
            Dim sqlComm As String
            With sc
                sqlComm = "INSERT INTO ZenriRenSendSite " & _
                " " & _
                " (Type_Code, Send_Id, Send_Name, Send_Site_Name, id, deleted) VALUES (" & _
                "@Type_Code,@Send_Id,@Send_Name,@Send_Site_Name,"
                sqlComm += CStr(.id) & " , " & CStr(.deleted) & ")"
            End With
            Return ExecuteSendSiteCommand(sqlConn, sqlComm, sc)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "WriteSendNameList")
        End Try
    End Function

    ''' <summary>
    ''' Has no Catch of its own, so SQL errors surface in the calling method's handler. Type_Code,
    ''' Send_Name and Send_Site_Name are trimmed, and Trim turns Nothing into an empty string.
    ''' Send_Id is passed untrimmed, with Nothing replaced by an empty string.
    ''' </summary>
    Private Function ExecuteSendSiteCommand(ByVal sqlConn As SqlConnection, sqlComm As String, sc As ClassZenriRenSendSite) As Integer
        Using cmd As New SqlCommand(sqlComm, sqlConn)
            cmd.Parameters.AddWithValue("@Type_Code", Trim(sc.Type_Code))
            cmd.Parameters.AddWithValue("@Send_Id", If(sc.Send_Id, ""))
            cmd.Parameters.AddWithValue("@Send_Name", Trim(sc.Send_Name))
            cmd.Parameters.AddWithValue("@Send_Site_Name", Trim(sc.Send_Site_Name))
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function GetSendNameListByName(ByVal dbStr As String, Send_Name As String) As List(Of ClassZenriRenSendSite)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetSendNameListByName(sqlconn, Send_Name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendNameListByName")
        End Try
    End Function
    Public Function GetSendNameListByName(ByVal sqlConn As SqlConnection, Send_Name As String) As List(Of ClassZenriRenSendSite)
        Try
            ' This is a substring match: the trimmed name is wrapped in % on the server. An empty
            ' name therefore matches every row with a non-null Send_Name, and any % or _ in the
            ' input acts as a wildcard.
            Dim sqlComm As String = "select * from ZenriRenSendSite where Send_Name like '%' + @Send_Name + '%'"
            Return GetCityListWithParameters(sqlConn, sqlComm, New SqlParameter("@Send_Name", Trim(Send_Name)))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendNameListByName")
        End Try
    End Function
    Public Function GetSendSiteNameListByName(ByVal dbStr As String, Send_Name As String) As List(Of ClassZenriRenSendSite)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetSendSiteNameListByName(sqlconn, Send_Name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendSiteNameListByName")
        End Try
    End Function
    Public Function GetSendSiteNameListByName(ByVal sqlConn As SqlConnection, Send_Name As String) As List(Of ClassZenriRenSendSite)
        Try
            ' Uses the same pattern as GetSendNameListByName but matches against Send_Site_Name;
            ' the parameter keeps the name @Send_Name.
            Dim sqlComm As String = "select * from ZenriRenSendSite where Send_Site_Name like '%' + @Send_Name + '%'"
            Return GetCityListWithParameters(sqlConn, sqlComm, New SqlParameter("@Send_Name", Trim(Send_Name)))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendSiteNameListByName")
        End Try
    End Function

    Public Function GetSendNameBySendNameSendSiteName(ByVal dbStr As String, Send_Name As String, sendSiteName As String) As List(Of ClassZenriRenSendSite)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetSendNameBySendNameSendSiteName(sqlconn, Send_Name, sendSiteName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendNameBySendNameSendSiteName")
        End Try
    End Function
    Public Function GetSendNameBySendNameSendSiteName(ByVal sqlConn As SqlConnection, Send_Name As String, sendSiteName As String) As List(Of ClassZenriRenSendSite)
        Try
            ' Requires an exact match on both trimmed names, unlike the LIKE searches above.
            Dim sqlComm As String = "select * from ZenriRenSendSite where Send_Name = @Send_Name and send_site_name=@Send_Site_Name"
            Return GetCityListWithParameters(sqlConn, sqlComm, New SqlParameter("@Send_Name", Trim(Send_Name)), New SqlParameter("@Send_Site_Name", Trim(sendSiteName)))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendNameBySendNameSendSiteName")
        End Try
    End Function

    ''' <summary>依Send_Name從資料庫中檢索出所有的該名稱的列，然後資料重複的只取一行
    ''' </summary>
    Public Function GetDistinctSendNameListByName(ByVal dbStr As String, Send_Name As String) As List(Of ClassZenriRenSendSite)
        Try
            Using sqlconn As New SqlConnection(dbStr)
                sqlconn.Open()
                Return GetDistinctSendNameListByName(sqlconn, Send_Name)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistinctSendNameListByName")
        End Try
    End Function
    ''' <summary>
    ''' Runs the same substring search as GetSendNameListByName, then keeps only the first row seen
    ''' for each exact Send_Name, in reader order. For rows named A, B, A, the result holds the
    ''' first A and B. uniqueList is scanned once per row, so the cost grows with the square of the
    ''' row count.
    ''' </summary>
    Public Function GetDistinctSendNameListByName(ByVal sqlConn As SqlConnection, Send_Name As String) As List(Of ClassZenriRenSendSite)
        Try
            Dim sqlComm As String = "select * from ZenriRenSendSite where Send_Name like '%' + @Send_Name + '%'"
            Dim backList = GetCityListWithParameters(sqlConn, sqlComm, New SqlParameter("@Send_Name", Trim(Send_Name)))
            If backList IsNot Nothing Then
                Dim uniqueList As New List(Of ClassZenriRenSendSite)
                For Each sc In backList
                    If Not IsContainsSendName(sc.Send_Name, uniqueList) Then
                        uniqueList.Add(sc)
                    End If
                Next
                If uniqueList.Count > 0 Then
                    Return uniqueList
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDistinctSendNameListByName")
        End Try
    End Function
    ''' <summary>
    ''' Scans the list linearly with the VB = operator, under which Nothing and an empty string
    ''' compare equal.
    ''' </summary>
    Private Function IsContainsSendName(sendName As String, sendNameList As List(Of ClassZenriRenSendSite)) As Boolean
        For Each sendSite In sendNameList
            If sendSite.Send_Name = sendName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs the raw command text through SqlGetReader with no parameters, so any values must
    ''' already be part of cmdTxt. Rows that fail to map are skipped, and zero mapped rows gives
    ''' Nothing.
    ''' </summary>
    Public Function GetCityListCommon(ByVal sqlConn As SqlConnection, cmdTxt As String) As List(Of ClassZenriRenSendSite)
        Try
            Dim backList As New List(Of ClassZenriRenSendSite)
            Using r = SqlGetReader(sqlConn, cmdTxt, "GetCityListCommon")
                While r.Read
                    Dim sc = GetSendSiteFromReader(r)
                    If sc IsNot Nothing Then
                        backList.Add(sc)
                    End If
                End While
            End Using
            If backList.Count > 0 Then
                Return backList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCityList")
        End Try
    End Function
    ''' <summary>
    ''' The caller's SqlParameter objects are added to this command, so each caller builds new ones
    ''' per call. Only the command and the reader are disposed here; the connection stays open for
    ''' the caller.
    ''' </summary>
    Private Function GetCityListWithParameters(ByVal sqlConn As SqlConnection, cmdTxt As String, ParamArray parameters As SqlParameter()) As List(Of ClassZenriRenSendSite)
        Try
            Dim backList As New List(Of ClassZenriRenSendSite)
            Using cmd As New SqlCommand(cmdTxt, sqlConn)
                cmd.Parameters.AddRange(parameters)
                Using r = cmd.ExecuteReader()
                    While r.Read
                        Dim sc = GetSendSiteFromReader(r)
                        If sc IsNot Nothing Then
                            backList.Add(sc)
                        End If
                    End While
                End Using
            End Using
            If backList.Count > 0 Then
                Return backList
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Logs under the tag GetCityList, the same tag GetCityListCommon uses.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetCityList")
        End Try
    End Function
    ''' <summary>
    ''' A column that is missing or holds DBNull makes its assignment throw. The error is then
    ''' logged and Nothing is returned, which both list readers skip, so one bad column drops the
    ''' whole row.
    ''' </summary>
    Public Function GetSendSiteFromReader(r As SqlDataReader) As ClassZenriRenSendSite
        Try
            Dim sc As New ClassZenriRenSendSite
            With sc
                .createDate = r("createDate")
                .Send_Id = r("Send_Id")
                .Send_Name = r("Send_Name")
                .Send_Site_Name = r("Send_Site_Name")
                .Type_Code = r("Type_Code")
                .Sn = r("sn")
                .id = r("id")
                .deleted = r("deleted")
            End With
            Return sc
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetSendSiteFromReader")
        End Try
    End Function

End Class
''' <summary>
''' Represents one send-site row; ToString and FromStr share an eight-field comma order.
''' </summary>
Public Class ClassZenriRenSendSite
    Sub New()
        With Me
            .createDate = Now
            ' Send_Id is text, so -1 is stored as "-1"; Sn starts at -1 and deleted at 0.
            .Send_Id = -1
            .Send_Name = ""
            .Send_Site_Name = ""
            .Sn = -1
            .Type_Code = ""
            .id = -1
            .deleted = 0
        End With
    End Sub
    Public Property id As Integer
    Public Property deleted As Byte
    Public Property Sn As Integer
    Public Property Send_Site_Name As String
    Public Property Send_Name As String
    Public Property Send_Id As String
    Public Property Type_Code As String
    Public Property createDate As DateTime
    Public Overrides Function ToString() As String
        With Me
            ' Writes eight fields in the order FromStr reads them, starting with createDate as
            ' text from ConvertDateToUtcMs. A comma inside any name shifts the later fields.
            Return ConvertDateToUtcMs(.createDate) & "," & .Send_Id & "," & .Send_Name & "," & .Send_Site_Name & "," & .Sn & "," & .Type_Code & "," & .id & "," & .deleted

        End With
    End Function
    ''' <summary>
    ''' Returns False only when fewer than five elements arrive. Indices up to 7 are read, and
    ''' nothing here catches index or conversion errors, so those reach the caller after the earlier
    ''' fields have already changed.
    ''' </summary>
    Public Function FromStr(myRecStr As String()) As Boolean
        Dim myStr = myRecStr
        If myStr.Length < 5 Then Return False
        Dim posStr As Integer
        With Me
            posStr = 0
            .createDate = GetDateFromUtcMs(myStr(posStr))
            posStr += 1
            .Send_Id = myStr(posStr)
            posStr += 1
            .Send_Name = myStr(posStr)
            posStr += 1
            .Send_Site_Name = myStr(posStr)
            posStr += 1
            ' Sn, id and deleted are converted from text implicitly, and deleted must fit a Byte
            ' (0 to 255).
            .Sn = myStr(posStr)
            posStr += 1

            .Type_Code = myStr(posStr)
            posStr += 1

            .id = myStr(posStr)
            posStr += 1
            .deleted = myStr(posStr)
        End With
        Return True
    End Function


End Class
End Namespace
