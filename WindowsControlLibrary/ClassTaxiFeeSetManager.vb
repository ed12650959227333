' Reads and writes rows of the TaxiFeeSet table, keyed by terminalid, and turns a stored fee set
' into a fixed byte block. Most operations come in two overloads: the one taking a connection
' string opens a SqlConnection, calls the overload that takes an already open connection, and on
' an exception logs it at Critical level before returning a fallback value. SQL text is built by
' concatenation, with single quotes doubled inside string literals and timestamps taken from this
' machine's clock. A row's feeSetJsonStr holds a serialized ClassTaxiFeeSet;
' ClassTaxiFeeSetReport.ToTaxiFeeSet deserializes it and ClassTaxiFeeSet.ToBytes packs its fields
' as BCD.
Imports System.Text
Imports System.Data.SqlClient


''' <summary>
''' Several interface members are bound to private overloads that take a terminal id string in place
''' of the Integer flag and forward to GetClassByTid or GetListByTidList, so those lookups are
''' reachable through an InterfaceSqlCommon reference even though they are private here.
''' </summary>
Public Class ClassTaxiFeeSetManager
    Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport)

    ''' <summary>
    ''' The connection is opened here and closed by the Using block once the inner Delete returns;
    ''' an exception from opening or deleting is logged and -1 is returned.
    ''' </summary>
    Public Function Delete(dbStr As String, t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Delete
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()

                Return Delete(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Delete")
        End Try

        ' Reached only after an exception has been logged.
        Return -1
    End Function

    Public Function Delete(sqlConn As SqlConnection, t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Delete

    End Function

    Public Function DeleteByFlag(dbStr As String, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).DeleteByFlag

    End Function

    Public Function DeleteByFlag(sqlConn As SqlConnection, flag As Integer) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).DeleteByFlag

    End Function

    Public Function GetClassByFlag(dbStr As String, flag As Integer) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassByFlag

        Return Nothing
    End Function


    ''' <summary>
    ''' Looks up one row on a connection opened and disposed here; the result is Nothing when no row
    ''' matches or when anything throws.
    ''' </summary>
    Public Function GetClassByTid(dbStr As String, terminalid As String) As ClassTaxiFeeSetReport
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)

                sqlConn.Open()
                Return GetClassByTid(sqlConn, terminalid)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetClassByTid")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Private in the class but bound to the interface's GetClassByFlag, so an interface caller
    ''' passing the terminal id as a string gets the terminal-id lookup.
    ''' </summary>
    Private Function GetClassByFlag(dbStr As String, terminalid As String) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassByFlag
        Return GetClassByTid(dbStr, terminalid)
    End Function

    Public Function GetClassByFlagNotUse(sqlConn As SqlConnection, flag As Integer) As ClassTaxiFeeSetReport

        Return Nothing

    End Function

    ''' <summary>
    ''' Interface route for the Integer flag; it forwards to GetClassByFlagNotUse, which returns
    ''' Nothing.
    ''' </summary>
    Private Function GetClassByFlag(sqlConn As SqlConnection, flag As Integer) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassByFlag
        Return GetClassByFlagNotUse(sqlConn, flag)
    End Function

    Public Function GetClassByTid(sqlConn As SqlConnection, terminalid As String) As ClassTaxiFeeSetReport
        Try
            ' Quotes inside the id are doubled, so an id O'B is sent as 'O''B' and stays one
            ' literal.
            Dim sql As String = "select * from TaxiFeeSet where terminalid='" & Replace(terminalid, "'", "''") & "'"
            Using reader As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "ClassTaxiFeeSetManager_ GetClassByTid")
                ' The Return inside the loop stops after the first row, so when several rows share
                ' a terminalid only the first one the reader yields comes back; the Using still
                ' disposes the reader on the way out.
                While reader.Read
                    Return GetClassFromReader(reader)
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetClassByTid")
        End Try

        Return Nothing
    End Function

    Private Function GetClassByFlag(sqlConn As SqlConnection, terminalid As String) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassByFlag
        Return GetClassByTid(sqlConn, terminalid)
    End Function

    ''' <summary>
    ''' Maps columns by name onto a new report, each value going through implicit conversion to the
    ''' property type; a value that cannot convert, such as a NULL into a String or Date, throws, is
    ''' logged, and makes the method return Nothing.
    ''' </summary>
    Public Function GetClassFromReader(r As SqlDataReader) As ClassTaxiFeeSetReport Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetClassFromReader
        Try
            Dim report = New ClassTaxiFeeSetReport()
            With report
                .createDate = r("createDate")
                .feeSetJsonStr = r("feeSetJsonStr")
                ' Insert and UpdateAcked store the enum's numeric value as text, and it is
                ' converted back to the enum here.
                .isAcked = r("isAcked")
                .oprMan = r("oprMan")
                .terminalid = r("terminalid")
                .updateDate = r("updateDate")
                .vehicleNo = r("vehicleNo")
            End With
            Return report
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetClassFromReader")
        End Try

        Return Nothing
    End Function


    Public Function GetListByFlag(dbStr As String, flag As Integer) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport) Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetListByFlag

        Return Nothing
    End Function

    Public Function GetListByTidList(dbStr As String, tidList As String) As List(Of ClassTaxiFeeSetReport)
        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()

                Return GetListByTidList(sqlConn, tidList)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetListByTidList")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Forwards a comma-separated id list arriving through the interface to GetListByTidList.
    ''' </summary>
    Private Function GetListByFlag(dbStr As String, tidList As String) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport) Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetListByFlag
        Return GetListByTidList(dbStr, tidList)
    End Function

    Public Function GetListByFlagNotUse(sqlConn As SqlConnection, flag As Integer) As List(Of ClassTaxiFeeSetReport)

        Return Nothing
    End Function

    ''' <summary>
    ''' Interface route for the Integer flag; it forwards to GetListByFlagNotUse, which returns
    ''' Nothing.
    ''' </summary>
    Private Function GetListByFlag(sqlConn As SqlConnection, flag As Integer) As System.Collections.Generic.List(Of ClassTaxiFeeSetReport) Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetListByFlag
        Return GetListByFlagNotUse(sqlConn, flag)
    End Function

    ''' <summary>
    ''' Fetches every row whose terminalid appears in a comma-separated list, in the order the
    ''' database returns them.
    ''' </summary>
    Public Function GetListByTidList(sqlConn As SqlConnection, tidListStr As String) As List(Of ClassTaxiFeeSetReport)
        Try
            ' Empty entries are dropped, so "A1,,B2," yields A1 and B2; entries are not trimmed,
            ' so a space after a comma stays part of the id.
            Dim tidArray = tidListStr.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries)
            Dim sbList = New StringBuilder()

            For Each tid In tidArray
                ' Each id is quoted with its own quotes doubled: "A1,B'2" builds 'A1','B''2', with
                ' one trailing comma.
                sbList.Append(String.Format("'{0}',", Replace(tid, "'", "''")))
            Next
            Dim tidStr = sbList.ToString

            ' Removes that trailing comma. With no entries tidStr stays empty, the query ends in
            ' in(), the server rejects it, and the catch returns Nothing.
            If tidStr.EndsWith(",") Then
                tidStr = Left(tidStr, tidStr.Length - 1)
            End If

            Dim sql As String = "select * from TaxiFeeSet where terminalid" & " in(" & tidStr & ")"

            Dim list = New List(Of ClassTaxiFeeSetReport)

            Using reader As SqlDataReader = ModuleSql.SqlGetReader(sqlConn, sql, "ClassTaxiFeeSetManager_ GetListByTidList")
                While reader.Read
                    Dim report = GetClassFromReader(reader)
                    ' GetClassFromReader returns Nothing for a row it cannot map, so such rows are
                    ' skipped and the list can be shorter than the number of rows read.
                    If report IsNot Nothing Then
                        list.Add(report)
                    End If
                End While
            End Using

            ' An empty list means no id matched; Nothing from this method means an exception was
            ' logged.
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ GetListByTidList")
        End Try

        Return Nothing
    End Function

    Private Function GetListByFlag(sqlConn As SqlConnection, tidListStr As String) As List(Of ClassTaxiFeeSetReport) Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).GetListByFlag
        Return GetListByTidList(sqlConn, tidListStr)
    End Function


    Public Function Insert(dbStr As String, t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Insert

        Try
            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Insert")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' Runs one INSERT for t on the caller's open connection and returns whatever
    ''' ModuleSql.SqlExecuteNonQuery returns, or -1 after logging an exception.
    ''' </summary>
    Public Function Insert(sqlConn As SqlConnection, t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Insert
        Try
            With t
                ' createDate and updateDate are both stamped from this machine's clock as
                ' invariant ISO 8601 text, so the dates carried by t are ignored. Text fields are
                ' trimmed before quoting. isAcked is written with CStr, which gives the enum's
                ' numeric value.
                Dim sql = "INSERT INTO TaxiFeeSet " & _
                " (terminalid, vehicleNo, feeSetJsonStr, createDate, updateDate, oprMan, isAcked) " & _
                " VALUES     " & _
                "('" & Replace(Trim(.terminalid), "'", "''") & "','" & Replace(Trim(.vehicleNo), "'", "''") & "','" & Replace(Trim(.feeSetJsonStr), "'", "''") & "','" & ToSqlDateText(Now()) & "','" & ToSqlDateText(Now()) & "','" & Replace(Trim(.oprMan), "'", "''") & "','" & Trim(CStr(.isAcked)) & "')"

                Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Insert")
        End Try

        Return -1
    End Function

    ''' <summary>
    ''' The catch has no Return after it, so on an exception the function falls through and the
    ''' caller receives 0 rather than -1.
    ''' </summary>
    Public Function Update(dbStr As String, t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Update
        Try

            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return Update(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Update")
        End Try
    End Function

    ''' <summary>
    ''' Rewrites feeSetJsonStr, oprMan and updateDate for every row with t.terminalid, leaving
    ''' vehicleNo, isAcked and createDate as stored. Only feeSetJsonStr is trimmed, so spaces around
    ''' terminalid must match the stored key exactly; an exception is logged and the function
    ''' returns 0.
    ''' </summary>
    Public Function Update(sqlConn As SqlConnection, t As ClassTaxiFeeSetReport) As Integer Implements InterfaceSqlCommon(Of ClassTaxiFeeSetReport).Update
        Try
            With t
                Dim sql = "UPDATE   " & _
                " TaxiFeeSet " & _
                " SET feeSetJsonStr ='" & Replace(Trim(t.feeSetJsonStr), "'", "''") & "', updateDate ='" & ToSqlDateText(Now()) & "', oprMan ='" & Replace(.oprMan, "'", "''") & "' where terminalid='" & Replace(t.terminalid, "'", "''") & "'"

                Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ Update")
        End Try

    End Function

    ''' <summary>
    ''' Like the Update wrapper, an exception here is logged and the caller receives 0.
    ''' </summary>
    Public Function UpdateAcked(dbStr As String, tid As String, acked As GBPlatform.EnumTiaoJiaResult) As Integer
        Try

            Using sqlConn As SqlConnection = New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateAcked(sqlConn, tid, acked)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ UpdateAcked")
        End Try
    End Function

    ''' <summary>
    ''' Changes only isAcked, written as the enum's numeric text, for every row with the given
    ''' terminal id; the return value comes from ModuleSql.SqlExecuteNonQuery, or is 0 after a
    ''' logged exception.
    ''' </summary>
    Public Function UpdateAcked(sqlConn As SqlConnection, tid As String, acked As GBPlatform.EnumTiaoJiaResult) As Integer
        Try
            Dim sql = "UPDATE   " & _
                " TaxiFeeSet " & _
                " SET isAcked='" & CStr(acked) & "' where terminalid='" & Replace(tid, "'", "''") & "'"

            Return ModuleSql.SqlExecuteNonQuery(sqlConn, sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiFeeSetManager_ UpdateAcked")
        End Try


    End Function

End Class

''' <summary>
''' Row shape of TaxiFeeSet as GetClassFromReader fills it and Insert and Update read it;
''' feeSetJsonStr carries the fee set that ToTaxiFeeSet deserializes.
''' </summary>
Public Class ClassTaxiFeeSetReport

    Public Property isAcked As GBPlatform.EnumTiaoJiaResult
    Public Property oprMan As String
    Public Property updateDate As Date = Now

    Public Property createDate As Date = Now
    Public Property feeSetJsonStr As String
    Public Property vehicleNo As String
    Public Property terminalid As String

    ''' <summary>
    ''' Gives every string property an empty value and both dates the current time, so a new report
    ''' has no Nothing fields; isAcked starts as 调价失败. The constructor runs after the property
    ''' initializers and sets both dates again.
    ''' </summary>
    Public Sub New()
        With Me
            .createDate = Now
            .feeSetJsonStr = ""
            .isAcked = GBPlatform.EnumTiaoJiaResult.调价失败
            .oprMan = ""
            .terminalid = ""
            .updateDate = Now
            .vehicleNo = ""
        End With
    End Sub

    Public Function ToTaxiFeeSet() As ClassTaxiFeeSet
        Dim taxiFeeSet = New ClassTaxiFeeSet
        Dim jsonUtil = New ClassJSONHelper

        ' The JSON text and a fresh instance go to ClassJSONHelper.JsonDeserializer, and whatever
        ' it returns becomes the result.
        taxiFeeSet = jsonUtil.JsonDeserializer(Of ClassTaxiFeeSet)(Me.feeSetJsonStr, taxiFeeSet)
        Return taxiFeeSet

    End Function
End Class

''' <summary>
''' Fee parameters carried as JSON in feeSetJsonStr; ToBytes packs them into a fixed-layout BCD
''' block.
''' </summary>
Public Class ClassTaxiFeeSet

    Public Property dayPrice As Decimal
    Public Property nightPrice As Decimal
    Public Property dayEmptyPrice As Decimal
    Public Property nightEmptyPrice As Decimal
    Public Property dayStartPrice As Decimal
    Public Property nightStartPrice As Decimal
    Public Property distance As Decimal
    Public Property startDistance As Decimal
    Public Property oneWayDistance As Decimal
    Public Property emptyDistance As Decimal
    Public Property dayWaitPrice As Decimal
    Public Property nightWaitPrice As Decimal
    Public Property waitTimeFree As Integer
    Public Property increasePriceTime As Integer
    ''' <summary>
    ''' Default to empty strings because ToBytes calls Replace on them, which would throw on
    ''' Nothing.
    ''' </summary>
    Public Property nightStartTime As String = ""
    Public Property nightEndTime As String = ""
    ''' <summary>
    ''' Text that CDate must parse in ToBytes; text it cannot parse throws out of ToBytes, which has
    ''' no handler.
    ''' </summary>
    Public Property paraEnableDate As String
    Public Property dayGBPrice As Decimal
    Public Property nightGBPrice As Decimal

    ''' <summary>
    ''' Builds a 127-byte block (result(126) spans indices 0 to 126): 5 bytes of enable date,
    ''' fourteen amounts of 4 BCD bytes each, then four time fields. If every helper returns the
    ''' requested length, data fills bytes 0 to 76 and the rest stay zero; a copy running past index
    ''' 126 throws.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim result(126) As Byte

        Dim pos = 0

        ' Only the first five bytes of the converted date are copied, so the returned array must
        ' hold at least five.
        Dim enablesArray = ConvertDateToBcd(CDate(Me.paraEnableDate))

        Array.Copy(enablesArray, 0, result, pos, 5)
        pos = pos + 5

        ' Amounts are sent in hundredths: 12.5 becomes 1250 before packing into 4 BCD bytes.
        enablesArray = GetBCDArrayInt((dayGBPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((nightGBPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        ' dayGBPrice and nightGBPrice precede dayPrice in the block although declared after it;
        ' the output order follows these copies, not the property order.
        enablesArray = GetBCDArrayInt((dayPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((nightPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((dayEmptyPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((nightEmptyPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((dayStartPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((nightStartPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        ' Distances use the same scaling, so 3.2 is sent as 320.
        enablesArray = GetBCDArrayInt((distance * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((startDistance * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((oneWayDistance * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((emptyDistance * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((dayWaitPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArrayInt((nightWaitPrice * 100), 4)

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        ' Splits waitTimeFree by 60 into two 2-digit parts: 150 gives "02" and "30", so "0230". A
        ' value of 6000 or more makes the first part three digits and the string five characters.
        Dim wait = (waitTimeFree \ 60).ToString("d2") + (waitTimeFree Mod 60).ToString("d2")

        enablesArray = GetBCDArray(wait, 4, "classTaxiFeeSet")

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        ' Same split for increasePriceTime: 75 gives "0115".
        Dim inc = (increasePriceTime \ 60).ToString("d2") + (increasePriceTime Mod 60).ToString("d2")

        enablesArray = GetBCDArray(inc, 4, "classTaxiFeeSet1")

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        ' Colons are stripped, so "22:30" is packed as "2230"; nightEndTime below is handled the
        ' same way.
        enablesArray = GetBCDArray(nightStartTime.Replace(":", ""), 4, "classTaxiFeeSet2")

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        enablesArray = GetBCDArray(nightEndTime.Replace(":", ""), 4, "classTaxiFeeSet3")

        Array.Copy(enablesArray, 0, result, pos, enablesArray.Length)
        pos = pos + enablesArray.Length

        Return result
    End Function

End Class
