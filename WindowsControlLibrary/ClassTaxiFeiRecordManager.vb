' Reads and writes TaxiFeiRecord rows, each joined through _Grouping and Vehicle so that it
' carries the vehicle number of its terminal. Most operations come in pairs: the connection-string
' overload opens and disposes a SqlConnection, and the SqlConnection overload builds the SQL, runs
' it on the caller's open connection and turns each row into a record through GetClassFromReader.
' Every implemented method catches its own exceptions, logs them through My.Application.Log, and
' returns Nothing or -1 instead of throwing. Option Strict Off is what lets reader values and enum
' values be assigned to typed fields and concatenated into SQL without explicit casts.
Option Strict Off
Imports System
Imports System.Data
Imports System.Data.SqlClient
Public Class ClassTaxiFeiRecordManager
    Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord)
#Region " Common Function "
	Function Delete(ByVal dbStr As String, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Delete
	End Function
	Function DeleteNotUse(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Delete
	End Function
	Function DeleteByFlag(ByVal dbStr As String, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).DeleteByFlag
	End Function
	Function DeleteByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).DeleteByFlag
	End Function
	Function GetClassByFlag(ByVal dbStr As String, ByVal flag As Integer) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassByFlag
		Return Nothing
	End Function

	Function GetClassByFlagNotUse(ByVal dbStr As String, ByVal flag As String) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassByFlag
		Return Nothing
	End Function

	Function GetClassByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As Integer) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassByFlag
		Return Nothing
	End Function

	Function GetClassByFlagNotUse(ByVal sqlConn As SqlConnection, ByVal flag As String) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassByFlag
		Return Nothing
	End Function

	''' <summary>
	''' Expects every column of TaxiFeiRecord plus vehicleno, which is exactly what each SELECT here
	''' returns (TaxiFeiRecord.* plus vehicle.vehicleno). A value that fails to convert throws; the
	''' exception is logged and Nothing is returned, so callers drop that row and keep reading.
	''' ackCount is not read here.
	''' </summary>
	Function GetClassFromReader(ByVal r As SqlDataReader) As ClassTaxiFeiRecord Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetClassFromReader
		Try
			Dim c As New ClassTaxiFeiRecord
			With c
				' companyId and operateUser are trimmed; the other string columns keep any padding
				' they have in the database.
				.companyId = Trim(r("companyId"))
                .fei = r("fei")
                .feiType = r("feiType")
				.operateUser = Trim(r("operateUser"))
				.oprDate = r("oprDate")
				.oprIp = r("oprIp")
				.tid = r("tid")
                .yuE = r("yuE")
                .vno = r("vehicleno")
                .addr = r("addr")
                .callID = r("callID")
            End With
			Return c
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetClassFromReader")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' The inner overload catches its own errors, so this catch mostly sees failures from creating
	''' or opening the connection. Using closes the connection after the inner result is returned.
	''' </summary>
	Function GetListByCentersnDateType(ByVal dbStr As String, ByVal centersn As Integer, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal ft As EnumTaxiFeiType, ByVal tidList As String) As List(Of ClassTaxiFeiRecord)
		Try
			Using c As New SqlClient.SqlConnection(dbStr)
				c.Open()
                Return GetListByCentersnDateType(c, centersn, startTime, endTime, ft, tidList)
			End Using
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByCentersnDateType")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Both ends of the date range are inclusive. centersn is an Integer, so concatenating it can
	''' only add digits to the SQL. The caller owns sqlConn: it must already be open, and it is left
	''' open.
	''' </summary>
	Function GetListByCentersnDateType(ByVal sqlConn As SqlConnection, ByVal centersn As Integer, ByVal startTime As DateTime, ByVal endTime As DateTime, ByVal ft As EnumTaxiFeiType, ByVal tidList As String) As List(Of ClassTaxiFeiRecord)
		Try
			Dim sqlStr As String = "SELECT     TaxiFeiRecord.*,vehicle.vehicleno " & _
                        " FROM         _Grouping INNER JOIN " & _
                         "  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                         "  TaxiFeiRecord ON Vehicle.TerminalID = TaxiFeiRecord.TID " & _
 " WHERE     (_Grouping.CenterSN = " & centersn & ") and (oprDate>='" & ToSqlDateText(startTime) & "' and oprDate<='" & ToSqlDateText(endTime) & "')"
            ' The enum's numeric value, narrowed to Byte, is what gets appended to the SQL as the
            ' feiType filter.
            Dim ftbyte As Byte = ft
            ' Only 充值 and 扣费 add a feiType filter. 所有, and any other value, return records of
            ' every type.
            Select Case ft
                Case EnumTaxiFeiType.充值, EnumTaxiFeiType.扣费
                    sqlStr &= " and TaxiFeiRecord.feiType=" & ftbyte
                Case EnumTaxiFeiType.所有
                    '不加过滤条件 
            End Select
            '查询轿顶上下线所包含的所有车辆

            Using cmd As New SqlCommand()
                ' An empty tidList means no terminal filter. A tidList of Nothing throws here, and
                ' the method returns Nothing.
                If tidList.Length > 0 Then
                    Dim array() As String = tidList.Split(",")
                    Dim subStr As String = ""
                    For Each ttid As String In array
                        ' Naming each parameter after the current parameter count gives unique
                        ' names, because each AddWithValue raises the count: @tid0, @tid1, and so
                        ' on.
                        Dim pName As String = "@tid" & cmd.Parameters.Count
                        subStr &= " or Vehicle.TerminalID=" & pName
                        cmd.Parameters.AddWithValue(pName, Trim(ttid))
                    Next
                    If subStr.Length > 0 Then
                        ' Mid from position 4 drops the leading " or". For example, "A, B" yields
                        ' " and ( Vehicle.TerminalID=@tid0 or Vehicle.TerminalID=@tid1)" with
                        ' @tid0='A' and @tid1='B'.
                        subStr = Mid(subStr, 4)
                        sqlStr &= " and (" & subStr & ")"
                    End If
                End If
                Dim lst As New List(Of ClassTaxiFeiRecord)
                cmd.CommandText = sqlStr
                cmd.Connection = sqlConn
                Using r As SqlDataReader = cmd.ExecuteReader()
                    Do While r.Read
                        Dim t As ClassTaxiFeiRecord = GetClassFromReader(r)
                        If Not t Is Nothing Then
                            lst.Add(t)
                        End If
                    Loop
                End Using
                Return lst
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByCentersnDateType")
        End Try
        ' Nothing means the query failed. An empty list means it succeeded but no rows matched.
        Return Nothing
    End Function
    '获取呼叫上下线汇总记录-----必须选择充值记录
    Function GetCallTotalByCentersnDateType(ByVal dbStr As String, ByVal centersn As Integer, ByVal startTime As DateTime, ByVal endTime As DateTime) As List(Of ClassTaxiFeiRecord)
        ' Opens its own connection for the grouped recharge summary and disposes it once the inner
        ' overload returns.
        Try
            Using c As New SqlClient.SqlConnection(dbStr)
                c.Open()
                Return GetCallTotalByCentersnDateType(c, centersn, startTime, endTime)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetCallTotalByCentersnDateType")
        End Try
        Return Nothing
    End Function
    '获取呼叫上下线汇总记录-----必须选择充值记录
    Function GetCallTotalByCentersnDateType(ByVal sqlConn As SqlConnection, ByVal centersn As Integer, ByVal startTime As DateTime, ByVal endTime As DateTime) As List(Of ClassTaxiFeiRecord)
        ' Reads the center's 充值 records in the date range, then collapses them to one record per
        ' tid.
        Try
            Dim sqlStr As String = "SELECT     TaxiFeiRecord.*,vehicle.vehicleno " & _
                        " FROM         _Grouping INNER JOIN " & _
                         "  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                         "  TaxiFeiRecord ON Vehicle.TerminalID = TaxiFeiRecord.TID " & _
                         " WHERE     (_Grouping.CenterSN = " & centersn & ") and (oprDate>='" & ToSqlDateText(startTime) & "' and oprDate<='" & ToSqlDateText(endTime) & "')"
            ' The type is fixed, so records of any other feiType never reach the grouping.
            Dim ftbyte As Byte = EnumTaxiFeiType.充值
            sqlStr &= " and TaxiFeiRecord.feiType=" & ftbyte
            Dim lst1 As New List(Of ClassTaxiFeiRecord)
            Using r As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetCallTotalByCentersnDateType")
                Do While r.Read
                    Dim t As ClassTaxiFeiRecord = GetClassFromReader(r)
                    If Not t Is Nothing Then
                        lst1.Add(t)
                    End If
                Loop
            End Using
            '按照每个tid进行分组统计 
            Dim lst As New List(Of ClassTaxiFeiRecord)
            If lst1.Count > 0 Then
                ' Each distinct tid yields exactly one output record, in the order its first
                ' record appeared.
                Dim slst As List(Of String) = lst1.Select(Function(ctfr As ClassTaxiFeiRecord) ctfr.tid).Distinct.ToList
                For Each s As String In slst
                    ' Sorting by ackCount descending puts the highest value first and the lowest
                    ' last.
                    Dim lc As List(Of ClassTaxiFeiRecord) = (From ctfr As ClassTaxiFeiRecord In lst1 Where ctfr.tid = s Order By ctfr.ackCount Descending).ToList
                    If Not lc Is Nothing Then
                        If lc.Count > 1 Then
                            ' The span of ackCount values, counted inclusively, overwrites the
                            ' first record's own ackCount. For example, values 7, 5 and 3 give 7 -
                            ' 3 + 1 = 5. The record objects read above are mutated, not copied.
                            Dim ackc As Integer = lc(0).ackCount - lc(lc.Count - 1).ackCount + 1
                            lc(0).ackCount = ackc
                            lst.Add(lc(0))
                        Else
                            ' A tid with a single record counts as 1.
                            Dim ackc As Integer = 1
                            lc(0).ackCount = ackc
                            lst.Add(lc(0))
                        End If
                    Else
                        Dim tmp As New ClassTaxiFeiRecord
                        With tmp
                            .tid = s
                            .ackCount = 0
                        End With
                        lst.Add(tmp)
                    End If
                Next
                Return lst
            End If
            ' Reached only when no rows were read, so the caller gets an empty list rather than
            ' Nothing.
            Return lst1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetCallTotalByCentersnDateType")
        End Try
        Return Nothing
    End Function
	''' <summary>
	''' The flag argument is treated as a center number and passed to GetListByCentersn on a freshly
	''' opened connection.
	''' </summary>
	Function GetListByFlag(ByVal dbStr As String, ByVal centersn As Integer) As List(Of ClassTaxiFeiRecord) Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetListByFlag
		Try
			Using c As New SqlClient.SqlConnection(dbStr)
				c.Open()
				Return GetListByCentersn(c, centersn)
			End Using
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByCentersn")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Same join as the date query, but with no date or type filter, so it returns every record for
	''' the center.
	''' </summary>
	Function GetListByCentersn(ByVal sqlConn As SqlConnection, ByVal centersn As Integer) As List(Of ClassTaxiFeiRecord) Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetListByFlag
		Try
            Dim sqlStr As String = "SELECT     TaxiFeiRecord.*,vehicle.vehicleno " & _
                        " FROM         _Grouping INNER JOIN " & _
                         "  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                         "  TaxiFeiRecord ON Vehicle.TerminalID = TaxiFeiRecord.TID " & _
 " WHERE     (_Grouping.CenterSN = " & centersn & ") "
            Dim lst As New List(Of ClassTaxiFeiRecord)
			Using r As SqlDataReader = SqlGetReader(sqlConn, sqlStr, "GetListByCentersn")
				Do While r.Read
					Dim t As ClassTaxiFeiRecord = GetClassFromReader(r)
					If Not t Is Nothing Then
						lst.Add(t)
					End If
				Loop
			End Using
			Return lst
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByCentersn")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Opens a connection for the user-name lookup and disposes it after the inner overload
	''' returns.
	''' </summary>
	Function GetListByUserName(ByVal dbStr As String, ByVal userName As String) As List(Of ClassTaxiFeiRecord) Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetListByFlag
		Try
			Using c As New SqlClient.SqlConnection(dbStr)
				c.Open()
				Return GetListByUserName(c, userName)
			End Using
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByUserName")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' The join on UserInfo.Centersn returns the records of every vehicle in the user's center.
	''' </summary>
	Function GetListByUserName(ByVal sqlConn As SqlConnection, ByVal userName As String) As List(Of ClassTaxiFeiRecord) Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).GetListByFlag
		Try
			Dim sqlStr As String = "SELECT     TaxiFeiRecord.*,vehicle.vehicleno " & _
                        " FROM         _Grouping INNER JOIN " & _
                         "  Vehicle ON _Grouping.VehicleSN = Vehicle.VehicleSN INNER JOIN " & _
                         "  TaxiFeiRecord ON Vehicle.TerminalID = TaxiFeiRecord.TID INNER JOIN " & _
                         "  UserInfo ON _Grouping.CenterSN = UserInfo.Centersn " & _
 " WHERE     (UserInfo.UserName = @userName)"
            Dim lst As New List(Of ClassTaxiFeiRecord)
			Using cmd As New SqlCommand(sqlStr, sqlConn)
				' A Nothing userName is sent as an empty string, so the parameter always has a
				' value.
				cmd.Parameters.AddWithValue("@userName", If(userName, ""))
				Using r As SqlDataReader = cmd.ExecuteReader()
					Do While r.Read
						Dim t As ClassTaxiFeiRecord = GetClassFromReader(r)
						If Not t Is Nothing Then
							lst.Add(t)
						End If
					Loop
				End Using
			End Using
			Return lst
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ GetListByUserName")
		End Try
		Return Nothing
	End Function

	''' <summary>
	''' Returns the inner overload's row count, or -1 if the connection could not be opened.
	''' </summary>
	Function Insert(ByVal dbStr As String, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Insert
		Try
			Using c As New SqlClient.SqlConnection(dbStr)
				c.Open()
				Return Insert(c, t)
			End Using
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ Insert")
		End Try
		Return -1
	End Function

	''' <summary>
	''' Returns the number of rows affected on success and -1 on any failure.
	''' </summary>
	Function Insert(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Insert
		Try
			With t
                Dim sqlstr As String = "INSERT INTO TaxiFeiRecord " & _
                     " (TID, companyId, yuE, operateUser, oprDate, oprIp, fei, feiType, addr, callID) " & _
                     " VALUES     (@tid,@companyId," & .yuE.ToString(System.Globalization.CultureInfo.InvariantCulture) & ",@operateUser,'" & ToSqlDateText(Now) & "',@oprIp," & .fei.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & .feiType & ",@addr," & .callID & ")"
                Using cmd As New SqlCommand(sqlstr, sqlConn)
                    cmd.Parameters.AddWithValue("@tid", Trim(.tid))
                    cmd.Parameters.AddWithValue("@companyId", Trim(.companyId))
                    ' A Nothing operateUser or addr is stored as an empty string.
                    cmd.Parameters.AddWithValue("@operateUser", If(.operateUser, ""))
                    cmd.Parameters.AddWithValue("@oprIp", Trim(.oprIp))
                    cmd.Parameters.AddWithValue("@addr", If(.addr, ""))
                    Return cmd.ExecuteNonQuery()
                End Using
			End With
		Catch ex As Exception
			My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeiRecordManager_ Insert")
		End Try
		Return -1
	End Function

	Function Update(ByVal dbStr As String, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Update
	End Function

	Function UpdateNotUse(ByVal sqlConn As SqlConnection, ByVal t As ClassTaxiFeiRecord) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeiRecord).Update
	End Function
#End Region

End Class
