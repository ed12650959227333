''' <summary>
''' Keeps oil calibration curves for vehicles: it reads and writes the OilOmType, OilOm and oilOmTmp
''' tables, and caches each vehicle's curve in a synchronized hashtable keyed by vehicle number and
''' sensor type. Most database operations come in pairs, where the connection-string overload opens
''' and disposes a connection and hands it to the overload that takes an open connection, so callers
''' can run several operations on one connection. SynOilOm or SynOilOmByVsn loads OilOm rows and
''' sends each through SynOilOmRow to BatchSynOilOm, which sorts the point list and stores it in the
''' cache. GetOil reads only that cache, so it finds a curve only after a sync has run; it
''' interpolates between the two points around a reading and scales the result by the curve's
''' largest value. Errors are logged and become -1 for writers and GetOil, or Nothing for the
''' readers that return objects.
''' </summary>
Public Class ClassOilOmManager
    ''' <summary>
    ''' Cache of curves keyed by a boxed KeyValuePair of vsn and the sensor type as a Byte; the
    ''' struct's value equality lets GetOil find an entry that BatchSynOilOm stored with an equal
    ''' pair. Nothing in this class removes a key, and the Synchronized wrapper serializes writes
    ''' from several threads.
    ''' </summary>
    Dim oilOm As System.Collections.Hashtable = System.Collections.Hashtable.Synchronized(New System.Collections.Hashtable)
    ''' <summary>
    ''' An exception yields -1, as the other writers give.
    ''' </summary>
    Public Function DeleteOilType(ByVal dbStr As String, ByVal ot As ClassOilOm) As Integer
        Try
            ' Using disposes the connection even though the inner overload's Return leaves the
            ' block early.
            Using myConn = New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return DeleteOilType(myConn, ot)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteOilType")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Works on a connection the caller has already opened, and leaves it open.
    ''' </summary>
    Public Function DeleteOilType(ByVal sqlConn As SqlClient.SqlConnection, ByVal ot As ClassOilOm) As Integer
        Try
            ' Deletes every OilOmType row for the trimmed vehicle type; single quotes are doubled
            ' so a value such as A'B stays inside the literal. The result is whatever
            ' SqlExecuteNonQuery returns.
            Dim Sql As String =
                "delete from  OilOmType  where  vehicleType ='" & Replace(Trim(ot.VehicleType), "'", "''") & "'"
            Return SqlExecuteNonQuery(sqlConn, Sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteOilType")
        End Try
        Return -1
    End Function
    Public Function UpdateOilType(ByVal dbStr As String, ByVal ot As ClassOilOm) As Integer
        Try
            Using myConn = New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return UpdateOilType(myConn, ot)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateOilType")
        End Try
        Return -1
    End Function
    Public Function UpdateOilType(ByVal sqlConn As SqlClient.SqlConnection, ByVal ot As ClassOilOm) As Integer
        Try
            ' An empty vehicle type or curve text returns -1 before any SQL runs; a Nothing value
            ' throws on Length and the catch also gives -1.
            If ot.VehicleType.Length = 0 Then
                Return -1
            End If
            If ot.OilOmStr.Length = 0 Then
                Return -1
            End If
            ' oilOm gets the trimmed curve text and oilOm1 the text as passed, so the two columns
            ' can differ by surrounding spaces; rows are matched on the trimmed vehicle type.
            Dim Sql As String =
                "UPDATE OilOmType SET oilOm ='" & Replace(Trim(ot.OilOmStr), "'", "''") & "', " _
               & "oilOm1 ='" & Replace(ot.OilOmStr, "'", "''") & "' where  vehicleType ='" & Replace(Trim(ot.VehicleType), "'", "''") & "'"
            Return SqlExecuteNonQuery(sqlConn, Sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateOilType")
        End Try
        Return -1
    End Function
    Public Function InsertOilType(ByVal dbStr As String, ByVal ot As ClassOilOm) As Integer
        Try
            Using myConn = New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return InsertOilType(myConn, ot)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertOilType")
        End Try
        Return -1
    End Function
    Public Function InsertOilType(ByVal sqlConn As SqlClient.SqlConnection, ByVal ot As ClassOilOm) As Integer
        Try
            If ot.VehicleType.Length = 0 Then
                Return -1
            End If
            If ot.OilOmStr.Length = 0 Then
                Return -1
            End If
            ' Writes the trimmed curve text into both oilOm and oilOm1; sensorType is not set, so
            ' what GetOilOmTypeFromDataReader later reads from that column depends on the table.
            Dim Sql As String =
                "INSERT INTO OilOmType (oilOm, vehicleType, oilOm1) " _
                & " VALUES ('" & Replace(Trim(ot.OilOmStr), "'", "''") & "','" & Replace(Trim(ot.VehicleType), "'", "''") _
                & "','" & Replace(Trim(ot.OilOmStr), "'", "''") & "')"
            Return SqlExecuteNonQuery(sqlConn, Sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertOilType")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns Nothing when the connection cannot be opened, since the function reaches its end
    ''' after the catch without a Return.
    ''' </summary>
    Public Function GetOilTypeList(ByVal dbStr As String, ByVal ot As String) As ClassOilOm
        Try
            Using myConn = New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetOilTypeList(myConn, ot)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilTypeList")
        End Try
    End Function
    Public Function GetOilTypeList(ByVal sqlConn As SqlClient.SqlConnection, ByVal ot As String) As ClassOilOm
        Try
            ' The vehicle type is matched as passed, without the Trim that the writers apply.
            Dim Sql As String = "select * from OilOmType where vehicleType='" & Replace(ot, "'", "''") & "'"
            Using myReader = SqlGetReader(sqlConn, Sql, "GetOilTypeList")
                ' Returns the first row that maps to an object; rows that fail to map are skipped,
                ' and if none map the function ends with Nothing.
                While myReader.Read
                    Dim ob = GetOilOmTypeFromDataReader(myReader)
                    If ob IsNot Nothing Then
                        Return ob
                    End If
                End While
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilTypeList")
        End Try
    End Function
    Public Function GetOilTypeList(ByVal dbStr As String) As List(Of ClassOilOm)
        Try
            Using myConn = New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetOilTypeList(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilTypeList")
        End Try
    End Function
    Public Function GetOilTypeList(ByVal sqlConn As SqlClient.SqlConnection) As List(Of ClassOilOm)
        Try
            Dim Sql As String = "select * from OilOmType"
            ' Rows that GetOilOmTypeFromDataReader could not map are left out, so the list may be
            ' shorter than the table; it is empty, not Nothing, when the table has no rows.
            Dim omList As New List(Of ClassOilOm)
            Using myReader = SqlGetReader(sqlConn, Sql, "GetOilTypeList")
                While myReader.Read
                    Dim ob = GetOilOmTypeFromDataReader(myReader)
                    If ob IsNot Nothing Then
                        omList.Add(ob)
                    End If
                End While
            End Using
            Return omList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilTypeList")
        End Try
    End Function
    Public Function GetOilOmTypeFromDataReader(ByVal r As SqlClient.SqlDataReader) As ClassOilOm
        Try
            Dim ob As New ClassOilOm
            With ob
                ' Columns are read by name; a missing column or a DBNull that cannot convert
                ' throws, the catch makes the function return Nothing, and the list readers skip
                ' that row. CByte also throws for a sensorType above 255.
                .OilOmStr = r("oilOm")
                .VehicleType = r("vehicleType")
                .OilOmStr2 = r("oilOm1")
                .sensorType = CByte(r("sensorType"))
            End With
            Return ob
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilOmTypeFromDataReader")
        End Try
    End Function
    Public Function GetOilOmCount() As Integer
        ' Counts cache entries, not vehicles: after a sync, a vehicle with a row for only one
        ' sensor type still has two entries, one per type.
        Return oilOm.Count
    End Function

    ''' <summary>
    ''' Turns a reading om into a fraction for vehicle vsn using the cached curve of (om, oil)
    ''' points sorted by om. Example with points (100,0), (200,50), (300,100) and om 250: segment 1
    ''' is chosen, slope (50-100)/(200-300) = 0.5, intercept 50 - 0.5*200 = -50, oil -50 + 0.5*250 =
    ''' 75, and 75 / 100 gives 0.75. A vsn and type pair with no entry returns -1.
    ''' </summary>
    Public Function GetOil(ByVal vsn As Integer, ByVal om As Single, ByVal sensorType As EnumSensorType) As Single
        Try
            Dim key = New KeyValuePair(Of Integer, Byte)(vsn, sensorType)
            Dim v As ClassOilOm
            ' Hashtable.Item returns Nothing for a missing key instead of throwing, which the next
            ' check relies on.
            v = oilOm.Item(key)
            If v Is Nothing Then
                Return -1
            End If
            With v
                Dim i = GetNearPoint(.OilOmList, om)
                ' -1 means no segment holds om: om lies outside the curve, or the list has fewer
                ' than two points.
                If i = -1 Then
                    'maybe the value is out of range
                    Dim maxP As KeyValuePair(Of Single, Single)
                    Dim minP As KeyValuePair(Of Single, Single)
                    GetMinMaxOm(.OilOmList, minP, maxP)
                    'get the line's style..it can be increase or dec
                    Dim tanQ As Single = (minP.Value - maxP.Value) / (minP.Key - maxP.Key)
                    ' The slope between the lowest-om and highest-om points sets the direction: a
                    ' rising curve returns 1 above the range and 0 below it, a falling one the
                    ' reverse. With a single point the slope is 0/0, NaN in Single arithmetic,
                    ' which fails the >= test and takes the falling branch.
                    If tanQ >= 0 Then
                        If om > maxP.Key Then
                            Return 1.0F
                        ElseIf om < minP.Key Then
                            Return 0.0F
                        Else
                            'at the bottom
                            Return -1.0F
                        End If
                    Else
                        If om > maxP.Key Then
                            Return 0.0F
                        ElseIf om < minP.Key Then
                            Return 1.0F
                        Else
                            'at the bottom
                            Return -1.0F
                        End If
                    End If
                End If
                Dim oilValue As Single
                Dim tanQValue As Single
                Dim bValue As Single

                ' Line through points i and i+1; i+1 is valid because GetNearPoint returns only
                ' indexes below Count-1. Two adjacent points with the same om make the divisor
                ' zero, giving infinity or NaN instead of an exception.
                tanQValue = (.OilOmList(i).Value - .OilOmList(i + 1).Value) / (.OilOmList(i).Key - .OilOmList(i + 1).Key)
                bValue = .OilOmList(i).Value - tanQValue * .OilOmList(i).Key
                oilValue = bValue + tanQValue * om
                Dim maxoil As Single
                ' The top of the curve maps to 1. GetMaxOil starts from 0, so if no oil value is
                ' above 0 the divisor is 0, p becomes infinity or NaN, Convert.ToInt64 throws, and
                ' the catch returns -1.
                maxoil = GetMaxOil(.OilOmList)
                Dim p As Single = oilValue / maxoil
                ' Rounds to four decimals: 0.123456 becomes 1234.56, Convert.ToInt64 rounds that
                ' to 1235, with halves going to the even integer, and dividing gives 0.1235.
                p = Convert.ToInt64(p * 10000) / 10000
                Return p
            End With
        Catch ex As Exception
            ' The log text carries the message, vsn and om so a failed reading can be traced.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOil" & ex.Message & "-" & vsn & "-" & om)
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Scans for the largest oil value; an empty list, or one with no value above 0, returns 0.
    ''' </summary>
    Private Function GetMaxOil(ByVal omList As List(Of KeyValuePair(Of Single, Single))) As Single
        Try
            Dim maxOil As Single = 0
            For Each value In omList
                If value.Value > maxOil Then
                    maxOil = value.Value
                End If
            Next
            Return maxOil
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMaxOil" & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Finds the smallest-om and largest-om points by scanning, so the result does not depend on
    ''' sort order. An empty list throws on omList(0), and the catch leaves both ByRef outputs as
    ''' the caller passed them.
    ''' </summary>
    Private Sub GetMinMaxOm(ByVal omList As List(Of KeyValuePair(Of Single, Single)), ByRef minOilOm As KeyValuePair(Of Single, Single), ByRef maxOilOm As KeyValuePair(Of Single, Single))
        Try
            maxOilOm = omList(0)
            minOilOm = omList(0)
            For Each omPoint In omList
                If omPoint.Key > maxOilOm.Key Then
                    maxOilOm = omPoint
                End If
                If omPoint.Key < minOilOm.Key Then
                    minOilOm = omPoint
                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMaxOil" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first j with Key(j) &lt;= om &lt;= Key(j+1), which depends on the ascending
    ''' order that BatchSynOilOm sets. For keys 100, 200, 300 and om 200, j is 0; both segments give
    ''' the same value at a shared key. Lists with fewer than two points skip the loop and return
    ''' -1.
    ''' </summary>
    Private Function GetNearPoint(ByVal omList As List(Of KeyValuePair(Of Single, Single)), ByVal om As Single) As Integer
        Try
            Dim j As Integer = 0
            Do While j < omList.Count - 1
                If omList.Item(j).Key <= om And omList.Item(j + 1).Key >= om Then
                    Return j
                End If
                j += 1
            Loop

            Return -1
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetNearPoint" & ex.Message)
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Refreshes the cache for one vehicle from its OilOm rows on a connection the caller has
    ''' opened. If the vsn has no rows, its existing cache entries stay as they were.
    ''' </summary>
    Public Sub SynOilOmByVsn(ByVal myConn As SqlClient.SqlConnection, ByVal vsn As Integer)
        Try
            Dim o As List(Of ClassOilOm) = GetOilOmFromDBByVsn(myConn, vsn)
            If o IsNot Nothing Then
                For Each oo As ClassOilOm In o
                    ' Each row is cached under its own sensor type, and also under the other
                    ' type when this vsn has no row for that type; those entries share one list.
                    SynOilOmRow(o, oo)
                Next
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SynOilOm4")
        End Try
    End Sub
    ''' <summary>
    ''' sensorType defaults to 油量传感器; this overload passes every argument unchanged to the
    ''' open-connection overload.
    ''' </summary>
    Public Function InsertOilOmByVsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal oilOm As String, ByVal VehicleType As String, Optional ByVal sensorType As EnumSensorType = EnumSensorType.油量传感器) As Integer
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return InsertOilOmByVsn(myConn, vsn, oilOm, VehicleType, sensorType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertOilOmByVsn")
        End Try
        Return -1
    End Function
    Public Function InsertOilOmByVsn(ByVal myconn As SqlClient.SqlConnection, ByVal vsn As Integer, ByVal oilOm As String, ByVal VehicleType As String, Optional ByVal sensorType As EnumSensorType = EnumSensorType.油量传感器) As Integer
        Try
            ' vsn and the sensor byte are concatenated unquoted as numbers, and the text values
            ' have their quotes doubled. The cache is not touched, so GetOil sees the new curve
            ' only after a sync such as SynOilOmByVsn.
            Dim Sql As String =
                "INSERT INTO OilOm (vsn, oilOm, VehicleType, sensorType) " _
                & "VALUES (" & vsn & ",'" & Replace(oilOm, "'", "''") & "', '" & Replace(Trim(VehicleType), "'", "''") & "'," & CByte(sensorType) & ")"
            Return SqlExecuteNonQuery(myconn, Sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "InsertOilOmByVsn")
        End Try
        Return -1
    End Function
    Public Function UpdateOilOmByVsn(ByVal dbStr As String, ByVal vsn As Integer, ByVal oilOm As String, Optional ByVal VehicleType As String = "", Optional ByVal sensorType As EnumSensorType = EnumSensorType.油量传感器) As Integer
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return UpdateOilOmByVsn(myConn, vsn, oilOm, VehicleType, sensorType)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateOilOmByVsn")
        End Try
        Return -1
    End Function
    Public Function UpdateOilOmByVsn(ByVal myconn As SqlClient.SqlConnection, ByVal vsn As Integer, ByVal oilOm As String, Optional ByVal VehicleType As String = "", Optional ByVal sensorType As EnumSensorType = EnumSensorType.油量传感器) As Integer
        Try
            Dim Sql As String =
                "UPDATE OilOm SET  oilOm = '" & Replace(oilOm, "'", "''") & "', VehicleType='" & Replace(Trim(VehicleType), "'", "''") & "' WHERE  vsn = " & vsn & " and sensorType=" & CByte(sensorType)
            ' An empty VehicleType drops that column from the SET list, so the stored value is
            ' kept. A value of only spaces passes this check and is written as an empty string
            ' after Trim. Rows are matched on both vsn and sensor type.
            If VehicleType.Length = 0 Then
                Sql = "UPDATE OilOm SET  oilOm = '" & Replace(oilOm, "'", "''") & "' WHERE  vsn = " & vsn & " and sensorType=" & CByte(sensorType)
            End If
            Return SqlExecuteNonQuery(myconn, Sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateOilOmByVsn")
        End Try
        Return -1
    End Function
    Public Function DeleteOilOmFromDBTmp(ByVal dbStr As String) As Integer
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return DeleteOilOmFromDBTmp(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteOilOmFromDBTmp")
        End Try
        Return -1
    End Function
    Public Function DeleteOilOmFromDBTmp(ByVal myConn As SqlClient.SqlConnection) As Integer
        Try
            ' Clears every row of oilOmTmp with no filter.
            Dim Sql As String = "truncate table oilOmTmp "
            Return SqlExecuteNonQuery(myConn, Sql)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteOilOmFromDBTmp")
        End Try
        Return -1
    End Function
    Public Function GetOilOmFromDBTmp(ByVal dbStr As String) As List(Of ClassOilOm)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetOilOmFromDBTmp(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilOmFromDBTmp")
        End Try
    End Function
    Public Function GetOilOmFromDBTmp(ByVal myConn As SqlClient.SqlConnection) As List(Of ClassOilOm)
        Try
            ' This SELECT has no oilOm1 column, so GetOilOmTmpFromReader is called with True to
            ' read vsn instead.
            Dim Sql As String = "SELECT vsn, oilOm, oprState, sensorType FROM oilOmTmp "
            Using myReader As SqlClient.SqlDataReader = SqlGetReader(myConn, Sql, "GetOilOmFromDBTmp")
                ' A Nothing reader from SqlGetReader gives Nothing, unlike an empty table, which
                ' gives an empty list.
                If myReader Is Nothing Then
                    Return Nothing
                End If
                Dim oolist As New List(Of ClassOilOm)
                While myReader.Read
                    Dim oilOmObj = GetOilOmTmpFromReader(myReader, True)
                    If oilOmObj IsNot Nothing Then
                        ' oprState is set here because GetOilOmTmpFromReader never reads it.
                        oilOmObj.DBOprState = CByte(myReader("oprState"))
                        oolist.Add(oilOmObj)
                    End If
                End While
                Return oolist
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilOmFromDBTmp")
        End Try
    End Function
    ''' <summary>
    ''' isContainsVsn chooses between the vsn column and the oilOm1 column, so the query must return
    ''' the chosen one together with oilOm and sensorType. A missing column throws, and the function
    ''' returns Nothing.
    ''' </summary>
    Public Function GetOilOmTmpFromReader(ByVal r As SqlClient.SqlDataReader, ByVal isContainsVsn As Boolean) As ClassOilOm
        Try
            Dim ob As New ClassOilOm
            With ob
                .OilOmStr = r("oilOm")
                If isContainsVsn Then
                    .Vsn = r("vsn")
                Else
                    .OilOmStr2 = r("oilOm1")
                End If
                .sensorType = CByte(r("sensorType"))
            End With
            Return ob
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilOmFromReader")
        End Try
    End Function
    Public Function GetOilOmFromDBByVsn(ByVal dbStr As String, ByVal vsn As Integer) As List(Of ClassOilOm)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetOilOmFromDBByVsn(myConn, vsn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilOmFromDBByVsn")
        End Try
    End Function
    Public Function GetOilOmFromDBByVsn(ByVal myConn As SqlClient.SqlConnection, ByVal vsn As Integer) As List(Of ClassOilOm)
        Try
            ' vsn is an Integer, so it is concatenated without quotes; the vehicle can have
            ' several rows, for example one per sensor type.
            Dim Sql As String = "SELECT * FROM OilOm where vsn=" & vsn
            Using myReader As SqlClient.SqlDataReader = SqlGetReader(myConn, Sql, "GetOilOmFromDBByVsn")
                If myReader Is Nothing Then
                    Return Nothing
                End If
                Dim oolist As New List(Of ClassOilOm)
                While myReader.Read
                    Dim oilOmObj = GetOilOmFromReader(myReader)
                    If oilOmObj IsNot Nothing Then
                        oolist.Add(oilOmObj)
                    End If
                End While
                Return oolist
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SynOilOm4")
        End Try
    End Function
    ''' <summary>
    ''' Maps a full OilOm row, including createDate; a missing or unconvertible column makes it
    ''' return Nothing, and callers skip that row.
    ''' </summary>
    Public Function GetOilOmFromReader(ByVal r As SqlClient.SqlDataReader) As ClassOilOm
        Try
            Dim ob As New ClassOilOm
            With ob
                .OilOmStr = r("oilOm")
                .Vsn = r("vsn")
                .VehicleType = r("VehicleType")
                .sensorType = CByte(r("sensorType"))
                .createDate = r("createDate")
            End With
            Return ob
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetOilOmFromReader")
        End Try
    End Function
    Public Function GetAllOilOmFromDB(ByVal dbStr As String) As List(Of ClassOilOm)
        Try
            Using myConn As New SqlClient.SqlConnection(dbStr)
                myConn.Open()
                Return GetAllOilOmFromDB(myConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllOilOmFromDB")
        End Try
    End Function
    Public Function GetAllOilOmFromDB(ByVal myConn As SqlClient.SqlConnection) As List(Of ClassOilOm)
        Try
            ' Returns Nothing when SqlGetReader does; otherwise it returns a list that may be
            ' empty.
            Dim Sql As String = "SELECT * FROM OilOm"
            Using myReader = SqlGetReader(myConn, Sql, "GetAllOilOmFromDB")
                If myReader Is Nothing Then
                    Return Nothing
                End If
                Dim oolist As New List(Of ClassOilOm)
                While myReader.Read
                    Dim oilOmObj = GetOilOmFromReader(myReader)
                    If oilOmObj IsNot Nothing Then
                        oolist.Add(oilOmObj)
                    End If
                End While
                Return oolist
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAllOilOmFromDB")
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the cache from every OilOm row on the caller's open connection. The full list goes
    ''' to SynOilOmRow so each row can check whether its vehicle has a row for the other sensor
    ''' type. Cached vehicles that are no longer in the table keep their entries.
    ''' </summary>
    Public Sub SynOilOm(ByVal myConn As SqlClient.SqlConnection)
        Try
            Dim oollist As List(Of ClassOilOm) = GetAllOilOmFromDB(myConn)
            If oollist IsNot Nothing Then
                For Each value In oollist
                    With value
                        ' Every vehicle gets an entry for both sensor types. A type with no row
                        ' of its own shares the list of the vehicle's other row.
                        SynOilOmRow(oollist, value)
                    End With
                Next
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "synOilOm" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores row under its own sensor type. Then, for each type in the array that differs from it
    ''' and has no row in rows for this vsn, it stores the same list under that type too. Example:
    ''' vsn 7 with only a 称量传感器 row gets two entries holding one list. A later row with the same vsn
    ''' and type overwrites the earlier entry.
    ''' </summary>
    Private Sub SynOilOmRow(ByVal rows As List(Of ClassOilOm), ByVal row As ClassOilOm)
        BatchSynOilOm(row.Vsn, row.OilOmList, row.sensorType)
        For Each st As EnumSensorType In {EnumSensorType.油量传感器, EnumSensorType.称量传感器}
            If st <> row.sensorType AndAlso
               Not rows.Exists(Function(x) x.Vsn = row.Vsn AndAlso x.sensorType = st) Then
                BatchSynOilOm(row.Vsn, row.OilOmList, st)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stores one curve under the pair (vsn, SensorType) and replaces any entry with that key. The
    ''' list is sorted in place and kept by reference, so the caller's list is reordered and entries
    ''' that share it see the same points. A Nothing list throws on Sort, is only logged, and leaves
    ''' the cache unchanged.
    ''' </summary>
    Public Sub BatchSynOilOm(ByVal vsn As Integer, ByVal oOlist As List(Of KeyValuePair(Of Single, Single)), Optional ByVal SensorType As EnumSensorType = EnumSensorType.油量传感器)
        Try
            Dim oo As New ClassOilOm
            oo.Vsn = vsn

            ' GetNearPoint needs the keys in ascending order to find the segment around a reading.
            oOlist.Sort(Function(a, b) a.Key.CompareTo(b.Key))

            oo.OilOmList = oOlist
            oo.sensorType = SensorType
            Dim key = New KeyValuePair(Of Integer, Byte)(vsn, SensorType)
            If oilOm.ContainsKey(key) Then
                oilOm.Item(key) = oo
            Else
                oilOm.Add(key, oo)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SynOilOm2" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the text through ClassOilOm.BatchFromTxt and passes unformatStr to it by reference;
    ''' an exception returns Nothing.
    ''' </summary>
    Public Function GetFromStreamReader(ByVal sr As System.IO.StreamReader, ByRef unformatStr As String) As List(Of ClassOilOm)
        Try
            Dim index As Integer = 0
            With New ClassOilOm()
                Return .BatchFromTxt(sr, unformatStr)
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFromStreamReader")
        End Try
    End Function
    ''' <summary>
    ''' A missing file returns Nothing without opening anything; otherwise the reader is disposed
    ''' after parsing, even though the Return leaves the Using block.
    ''' </summary>
    Public Function GetFromTxtFile(ByVal fileName As String, ByRef unformatStr As String) As List(Of ClassOilOm)
        Try
            With My.Computer.FileSystem
                If .FileExists(fileName) Then
                    Using sr = .OpenTextFileReader(fileName)
                        Return GetFromStreamReader(sr, unformatStr)
                    End Using
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetFromTxtFile")
        End Try
    End Function
End Class
