' Reads and writes TaxiFei rows on SQL Server, turning each result row into a ClassTaxiFei through
' GetClassFromReader. Operations come in pairs. The overload taking a connection string opens a
' SqlConnection, passes it to the overload taking an open connection, and disposes it on return.
' That second overload builds the SQL text and runs it through SqlGetReader or SqlExecuteNonQuery.
' Query methods catch and log exceptions, returning Nothing for reads and -1 for writes. Private
' members satisfy InterfaceSqlCommon by forwarding to the public tid, centre and company lookups.
Imports System.Data.SqlClient
Public Class ClassTaxiFeiManager
    Implements InterfaceSqlCommon(Of ClassTaxiFei)


#Region "Operation"

#Region "Delete"
    '删除记录 
    Public Overloads Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Delete
      
    End Function
    Public Overloads Function DeleteNotUse(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiFei) As Integer
       
    End Function
 
    Private Overloads Function Delete(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Delete
        Return DeleteNotUse(sqlConn, t)
    End Function

    Public Overloads Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).DeleteByFlag
       
    End Function
    Public Overloads Function DeleteByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As Integer
      
    End Function
 
    Private Overloads Function DeleteByFlag(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).DeleteByFlag
        Return DeleteByFlagNotUse(sqlConn, flag)
    End Function
#End Region

#Region "GetClass"
    Public Overloads Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassByFlag
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing both when no row matches and when the connection or query fails, so callers
    ''' cannot tell the two cases apart.
    ''' </summary>
    Public Overloads Function GetClassByTid(ByVal dbStr As String, ByVal tid As String) As ClassTaxiFei
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByTid(sqlConn, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetClassByTid")
        End Try
        Return Nothing
    End Function
 
    ''' <summary>
    ''' This method is private, so it can be reached only through an InterfaceSqlCommon reference.
    ''' There, the String overload of GetClassByFlag is routed to the by-tid lookup.
    ''' </summary>
    Private Overloads Function GetClassByFlag(ByVal dbStr As String, ByVal tid As String) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassByFlag
        Return GetClassByTid(dbStr, tid)
    End Function

    Public Overloads Function GetClassByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As ClassTaxiFei
 
        Return Nothing
    End Function
 
    Private Overloads Function GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassByFlag
        Return GetClassByFlagNotUse(sqlConn, flag)
    End Function


    ''' <summary>
    ''' Expects sqlConn to be open already. Because of the inner join, a TaxiFei row whose TID
    ''' matches no Vehicle.TerminalID is not found.
    ''' </summary>
    Public Overloads Function GetClassByTid(ByVal sqlConn As SqlConnection, ByVal tid As String) As ClassTaxiFei
        Try
            ' tid is trimmed, then its single quotes are doubled so the value stays one literal.
            ' For example, A'1 becomes 'A''1'.
            Dim sqlstr As String = "SELECT     TaxiFei.*, Vehicle.VehicleNO  FROM         TaxiFei INNER JOIN  Vehicle ON TaxiFei.TID = Vehicle.TerminalID where TaxiFei.TID='" & Replace(Trim(tid), "'", "''") & "'"
            Using theReader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetClassByTid")
                ' Returns on the first row read and ignores any further rows for the same TID. The
                ' Using block disposes the reader before the value reaches the caller.
                Do While theReader.Read
                    Return GetClassFromReader(theReader)
                Loop
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetClassByTid")
        End Try
        Return Nothing
    End Function

    Private Overloads Function GetClassByFlag(ByVal sqlConn As SqlConnection, ByVal tid As String) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassByFlag
        Return GetClassByTid(sqlConn, tid)
    End Function
    ''' <summary>
    ''' Needs the row to contain companyId, yuE, operateUser, oprDate, oprIp, tid, VehicleNO and
    ''' ackCount. Every query in this class supplies them through TaxiFei.* plus the joined vehicle
    ''' number.
    ''' </summary>
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassTaxiFei Implements InterfaceSqlCommon(Of ClassTaxiFei).GetClassFromReader
        ' Any conversion failure, such as a NULL column that cannot become a String, Double, Date
        ' or Integer, is logged and turns the row into Nothing. The list readers then skip that
        ' row.
        Try
            Dim t As New ClassTaxiFei
            With t
                .companyId = Trim(r.Item("companyId"))
                .yuE = r.Item("yuE")
                .operateUser = Trim(r.Item("operateUser"))
                .oprDate = r.Item("oprDate")
                ' oprIp is stored untrimmed, unlike the other string columns.
                .oprIp = r.Item("oprIp")
                .tid = Trim(r.Item("tid"))
                .vno = Trim(r.Item("VehicleNO"))
                .ackCount = r.Item("ackCount")
 
            End With
            Return t
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetClassFromReader")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCentersnTid(ByVal dbStr As String, ByVal centersn As Int32, ByVal tidList As String) As List(Of ClassTaxiFei)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByCentersnTid(sqlConn, centersn, tidList)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCentersnTid")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' tidList is a comma-separated list of terminal ids that narrows the centre's vehicles. An
    ''' empty string applies no narrowing and returns every TaxiFei row of the centre.
    ''' </summary>
    Public Function GetListByCentersnTid(ByVal sqlConn As SqlConnection, ByVal centersn As Int32, ByVal tidList As String) As List(Of ClassTaxiFei)
        Try
            ' centersn is an Int32, so concatenating it adds only digits and an optional minus
            ' sign to the text.
            Dim sqlstr As String = "SELECT     TaxiFei.*,vehicle.vehicleno  FROM   _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiFei ON Vehicle.TerminalID = TaxiFei.TID  WHERE     (_Grouping.CenterSN = " & centersn & ")"
            If tidList.Length > 0 Then
                Dim tid() As String = tidList.Split(New Char() {","c})
                Dim tidstr As String = ""
                For Each t As String In tid
                    ' Each id is trimmed, has its quotes doubled, and adds an OR term with a
                    ' leading " or". A blank item, such as the one after a trailing comma, adds a
                    ' TerminalID='' term.
                    tidstr &= " or Vehicle.TerminalID='" & Replace(Trim(t), "'", "''") & "'"
                Next
                If tidstr.Length > 0 Then
                    ' Mid is 1-based, so starting at 4 drops the first " or". For "A,B", the text
                    ' " or Vehicle.TerminalID='A' or Vehicle.TerminalID='B'" keeps everything from
                    ' the space before the first Vehicle. It is then parenthesised and ANDed onto
                    ' the centre filter, so the OR terms stay inside that filter.
                    tidstr = Mid(tidstr, 4)
                    sqlstr &= " and (" & tidstr & ")"
                End If
            End If
            ' An empty list means no rows matched, while Nothing below means the query failed.
            Dim c As New List(Of ClassTaxiFei)
            Using theReader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetListByCentersnTid")
                Do While theReader.Read
                    Dim v As ClassTaxiFei = GetClassFromReader(theReader)
                    ' Rows that GetClassFromReader could not convert are dropped, and reading
                    ' continues with the next row.
                    If v IsNot Nothing Then c.Add(v)
                Loop
            End Using
            Return c
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCentersnTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Implements the interface's GetListByFlag by treating the integer as a centre number. It
    ''' returns the rows for the vehicles grouped under that centre.
    ''' </summary>
    Public Overloads Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Int32) As List(Of ClassTaxiFei) Implements InterfaceSqlCommon(Of ClassTaxiFei).GetListByFlag
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByCentersn(sqlConn, centersn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Uses the same joins as GetListByCentersnTid but without the terminal filter. _Grouping picks
    ''' the centre's VehicleSN values, Vehicle maps them to TerminalID, and TaxiFei is matched on
    ''' TID.
    ''' </summary>
    Public Function GetListByCentersn(ByVal sqlConn As SqlConnection, ByVal centersn As Int32) As List(Of ClassTaxiFei)
        Try
            Dim sqlstr As String = "SELECT     TaxiFei.*,vehicle.vehicleno  FROM         _Grouping INNER JOIN  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN  TaxiFei ON Vehicle.TerminalID = TaxiFei.TID  WHERE     (_Grouping.CenterSN = " & centersn & ")"
            Dim c As New List(Of ClassTaxiFei)
            Using theReader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetListByCentersn")
                Do While theReader.Read
                    Dim v As ClassTaxiFei = GetClassFromReader(theReader)
                    If v IsNot Nothing Then c.Add(v)
                Loop
            End Using
            Return c
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCentersn")
        End Try
        Return Nothing
    End Function

    Private Overloads Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal centersn As Int32) As List(Of ClassTaxiFei) Implements InterfaceSqlCommon(Of ClassTaxiFei).GetListByFlag
        Return GetListByCentersn(sqlConn, centersn)
    End Function
    Public Function GetListByCompanyId(ByVal dbStr As String, ByVal companyId As String) As List(Of ClassTaxiFei)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByCompanyId(sqlConn, companyId)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCompanyId")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Interface binding for a String flag, which is taken as a company id.
    ''' </summary>
    Private Overloads Function GetListByFlag(ByVal dbStr As String, ByVal companyId As String) As List(Of ClassTaxiFei) Implements InterfaceSqlCommon(Of ClassTaxiFei).GetListByFlag
        Return GetListByCompanyId(dbStr, companyId)
    End Function
     
    Public Function GetListByUserName(ByVal dbStr As String, ByVal userName As String) As List(Of ClassTaxiFei)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByUserName(sqlConn, userName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function
    Public Function GetListByUserName(ByVal sqlconn As SqlConnection, ByVal userName As String) As List(Of ClassTaxiFei)
        Try
            ' Finds the user's centre through UserInfo.Centersn, then follows the same grouping
            ' joins as GetListByCentersn. The result is the rows for every vehicle in that user's
            ' centre.
            Dim sqlstr As String = "SELECT     TaxiFei.*,vehicle.vehicleno  FROM         UserInfo INNER JOIN _Grouping ON UserInfo.Centersn = _Grouping.CenterSN INNER JOIN Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN TaxiFei ON Vehicle.TerminalID = TaxiFei.TID WHERE     (UserInfo.UserName = '" & Replace(Trim(userName), "'", "''") & "')"

            Dim c As New List(Of ClassTaxiFei)
            Using theReader As SqlDataReader = SqlGetReader(sqlconn, sqlstr, "GetListByUserName")
                Do While theReader.Read
                    Dim v As ClassTaxiFei = GetClassFromReader(theReader)
                    If v IsNot Nothing Then c.Add(v)
                Loop
            End Using
            Return c
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByUserName")
        End Try
        Return Nothing
    End Function

    Public Function GetListByCompanyId(ByVal sqlConn As SqlConnection, ByVal companyId As String) As List(Of ClassTaxiFei)
        Try
            ' Filters on TaxiFei's own companyid column. Rows without a matching Vehicle are still
            ' dropped by the inner join.
            Dim sqlstr As String = "SELECT     TaxiFei.*, Vehicle.VehicleNO  FROM         TaxiFei INNER JOIN  Vehicle ON TaxiFei.TID = Vehicle.TerminalID where TaxiFei.companyid='" & Replace(Trim(companyId), "'", "''") & "'"
           
            Dim c As New List(Of ClassTaxiFei)
            Using theReader As SqlDataReader = SqlGetReader(sqlConn, sqlstr, "GetListByCompanyId")
                Do While theReader.Read
                    Dim v As ClassTaxiFei = GetClassFromReader(theReader)
                    If v IsNot Nothing Then c.Add(v)
                Loop
            End Using
            Return c
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ GetListByCompanyId")
        End Try
        Return Nothing
    End Function

    Private Overloads Function GetListByFlag(ByVal sqlConn As SqlConnection, ByVal companyId As String) As List(Of ClassTaxiFei) Implements InterfaceSqlCommon(Of ClassTaxiFei).GetListByFlag
        Return GetListByCompanyId(sqlConn, companyId)
    End Function

#End Region
#Region "Insert"
    ''' <summary>
    ''' Returns whatever the connection overload returns, or -1 if the connection cannot be opened.
    ''' </summary>
    Public Overloads Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Insert
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ Insert")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' oprDate is always written as the current time (Now), not t.oprDate. ackCount and VehicleNO
    ''' are not written. yuE goes in as an unquoted number in the invariant culture, and Now as
    ''' quoted invariant ISO 8601 text.
    ''' </summary>
    Public Overloads Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Insert
        Try

            With t
                ' t.tid becomes the row's TID, and UpdateAckCount and Update later find the row by
                ' that value.
                Dim sqlstr As String = "INSERT INTO TaxiFei " & " (TID, companyId, yuE, operateUser, oprDate, oprIp) " & "  VALUES " & " ('" & Replace(Trim(.tid), "'", "''") & "','" & Replace(Trim(.companyId), "'", "''") & "'," & .yuE.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",'" & Replace(Trim(.operateUser), "'", "''") & "','" & ToSqlDateText(Now) & "','" & Replace(Trim(.oprIp), "'", "''") & "')"
                Return SqlExecuteNonQuery(sqlConn, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ Insert")
        End Try
        Return -1
    End Function

#End Region
#Region "Update"
    Public Function UpdateAckCount(ByVal dbStr As String, ByVal ackCount As Integer, ByVal tid As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateAckCount(sqlConn, ackCount, tid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateAckCount")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Sets only ackCount, on every row whose tid matches. Neither Insert nor Update writes this
    ''' column, so among this class's writes only this method changes it.
    ''' </summary>
    Public Function UpdateAckCount(ByVal sqlConn As SqlConnection, ByVal ackCount As Integer, ByVal tid As String) As Integer
        Try
            Dim sqlstr As String = "UPDATE    TaxiFei  SET  ackCount =" & ackCount & " where tid='" & Replace(Trim(tid), "'", "''") & "'"
            Return SqlExecuteNonQuery(sqlConn, sqlstr)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateAckCount")
        End Try
        Return -1
    End Function

    Public Function Update(ByVal dbStr As String, ByVal t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Update
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ Update")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Overwrites yuE, operateUser, oprIp and companyid from t and sets oprDate to the current
    ''' time, on every row whose tid matches t.tid. ackCount and the object's own oprDate are not
    ''' used.
    ''' </summary>
    Public Function Update(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiFei) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFei).Update
        Try
            With t
                ' yuE uses the invariant culture, so 12.5 is written as 12.5, not 12,5, under a
                ' comma-decimal locale. Here companyId has its quotes doubled but is not trimmed,
                ' unlike the other strings and unlike in Insert.
                Dim sqlstr As String = "UPDATE    TaxiFei  SET  yuE =" & .yuE.ToString(System.Globalization.CultureInfo.InvariantCulture) & ", operateUser ='" & Replace(Trim(t.operateUser), "'", "''") & "', oprDate ='" & ToSqlDateText(Now) & "', oprIp ='" & Replace(Trim(.oprIp), "'", "''") & "' ,companyid='" & Replace(t.companyId, "'", "''") & "' where tid='" & Replace(Trim(.tid), "'", "''") & "'"
                Return SqlExecuteNonQuery(sqlConn, sqlstr)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiManager_ Update")
        End Try
        Return -1
    End Function
#End Region

#End Region

End Class
