' Moves weather-alert rows between the ZenriRenWeatherYuJing table and
' ClassZenrirenWeatherYuJingWeek objects, and filters them by a user role's level configuration.
' Most operations come in pairs: the overload taking a connection string opens a SqlConnection,
' calls the overload taking an open connection, and disposes it on return. Every row becomes an
' object through GetClassFromReader, which also runs ConvertResult. Errors are logged, not thrown;
' methods returning objects then give Nothing, and methods returning counts give -1. init must run
' before the cache can fill, since it stores the connection string the timer handler reads and
' creates that timer with hours 10 and 22.
Imports System.Data.SqlClient
Namespace ZenriRen
''' <summary>
''' Reads and writes the ZenriRenWeatherYuJing table. Also keeps an in-memory copy keyed by
''' infoName, which only the timer handler fills.
''' </summary>
Public Class ClassZenriRenWeatherYuJingDBManager
    ''' <summary>
    ''' Starts empty, so a lookup before the first timer event finds nothing; each refresh replaces
    ''' the whole reference instead of editing it.
    ''' </summary>
    Private weatherYuJingHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    Dim WithEvents syncTimer As ClassExcuteOnHours
    Dim _dbStr As String

    ''' <summary>
    ''' The stored string is read only by the timer handler, since the other methods take their own
    ''' dbStr or connection; calling init again replaces the timer.
    ''' </summary>
    Public Sub init(dbStr As String)
        _dbStr = dbStr
        Dim hours As New List(Of Integer)
        hours.Add(10)
        hours.Add(22)
        syncTimer = New ClassExcuteOnHours(hours, Nothing)

    End Sub
    Private Sub syncTimer_TimeArrial(o As Object, tag As Object) Handles syncTimer.TimeArrial
        Try
            ' Rows come through GetYuJingList, so the cached objects have already had
            ' ConvertResult applied.
            Dim listAll As List(Of ClassZenrirenWeatherYuJingWeek) = GetYuJingList(_dbStr)
            ' A load that fails keeps the previous entries. A new cache is filled aside and then
            ' swapped in, so a lookup during the refill sees the old entries.
            If listAll Is Nothing Then Return
            Dim newHash As Hashtable = Hashtable.Synchronized(New Hashtable)
            For Each yjw As ClassZenrirenWeatherYuJingWeek In listAll
                ' When several rows share an infoName, the first in the loaded list stays and
                ' later ones are dropped; rows "A" with sn 3 and "A" with sn 7, loaded in that
                ' order, leave sn 3 cached.
                If Not newHash.ContainsKey(yjw.infoName) Then
                    newHash.Add(yjw.infoName, yjw)
                End If
            Next
            weatherYuJingHash = newHash
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenriRenWeatherYuJingDBManager_syncTimer_TimeArrial")
        End Try

    End Sub

    Public Function GetYuJingWeekByRegionFromHash(regionName As String) As ClassZenrirenWeatherYuJingWeek

        ' A Hashtable indexer gives Nothing for a missing key, so an unknown region or an empty
        ' cache returns Nothing rather than throwing; keys are compared exactly against the stored
        ' infoName.
        Return weatherYuJingHash(regionName)

    End Function


    Public Function GetYuJingByRole(ByVal sqlConn As SqlConnection, yuJingLevelConf As ClassZenriRenWeatherYujingLevelConf) As List(Of ClassZenrirenWeatherYuJingWeek)
        Try
            ' Loads every row; if that load fails it returns Nothing, the For Each below throws,
            ' and the Catch turns that into a Nothing result.
            Dim list As List(Of ClassZenrirenWeatherYuJingWeek) = GetListByFlag(sqlConn)
            Dim listResult As New List(Of ClassZenrirenWeatherYuJingWeek)
            For Each yjw As ClassZenrirenWeatherYuJingWeek In list
                ' ConvertResult has already run in GetClassFromReader and is applied again before
                ' filtering.
                yjw.ConvertResult()
                ' Rows for which the role's configuration gives Nothing are left out, so an empty
                ' list means no row passed while Nothing means an error.
                Dim yjr = yjw.GetYujingWeekByYuJingLevelConf(yuJingLevelConf)
                If yjr IsNot Nothing Then
                    listResult.Add(yjr)
                End If
            Next
            Return listResult
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetYuJingByRole")
        End Try
        Return Nothing
    End Function
    Public Function GetYuJingByRole(dbStr As String, yuJingLevelConf As ClassZenriRenWeatherYujingLevelConf) As List(Of ClassZenrirenWeatherYuJingWeek)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                ' A failure to open is logged here; errors inside the inner call are logged there
                ' and come back as Nothing.
                sqlConn.Open()
                Return GetYuJingByRole(sqlConn, yuJingLevelConf)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetYuJingByRole")
        End Try
        Return Nothing
    End Function
    Public Function GetYuJingByInfoName(dbStr As String, infoName As String) As ClassZenrirenWeatherYuJingWeek
        Try
            ' The infoName is trimmed before matching, and only the first matching row is
            ' returned.
            Dim yuJing As ClassZenrirenWeatherYuJingWeek = GetClassByInfoName(dbStr, infoName)
            If yuJing IsNot Nothing Then
                yuJing.ConvertResult()
            End If
            Return yuJing
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetYuJingByInfoName")
        End Try
        Return Nothing
    End Function
    Public Function GetYuJingList(dbStr As String) As List(Of ClassZenrirenWeatherYuJingWeek)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetYuJingList(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetYuJingList")
        End Try
        Return Nothing
    End Function
    Public Function GetYuJingList(ByVal sqlConn As SqlConnection) As List(Of ClassZenrirenWeatherYuJingWeek)
        Try
            ' If the load fails it returns Nothing and the loop throws, which the Catch turns into
            ' a Nothing result.
            Dim list As List(Of ClassZenrirenWeatherYuJingWeek) = GetListByFlag(sqlConn)
            For Each yjw As ClassZenrirenWeatherYuJingWeek In list
                yjw.ConvertResult()
            Next
            Return list
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetYuJingList")
        End Try
        Return Nothing
    End Function
    Public Function DeleteByInfoName(dbStr As String, InfoName As String) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return DeleteByInfoName(sqlConn, InfoName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteByInfoName")
        End Try
        Return -1
    End Function
    Public Function DeleteByInfoName(ByVal sqlConn As SqlConnection, InfoName As String) As Integer
        Try
            ' Matches the trimmed infoName and returns the number of rows deleted, so 0 means no
            ' row had that name and -1 means an error.
            Dim sql As String = "delete from ZenriRenWeatherYuJing where infoName=@infoName"
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@infoName", Trim(InfoName))
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteByInfoName")
        End Try
        Return -1
    End Function
    Public Function UpdateBySn(dbStr As String, sn As Integer, yjw As ClassZenrirenWeatherYuJingWeek) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return UpdateBySn(sqlConn, sn, yjw)
            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteByInfoName")
        End Try
        Return -1
    End Function
    Public Function UpdateBySn(ByVal sqlConn As SqlConnection, sn As Integer, yjw As ClassZenrirenWeatherYuJingWeek) As Integer
        Try

            ' sn is an Integer, so it goes into the SQL text as digits; only weather and
            ' createDate change, and createDate becomes the local time of the call rather than a
            ' value from yjw.
            Dim sql As String = "UPDATE    ZenriRenWeatherYuJing  SET   weather =@weather, createDate =@createDate where sn=" & sn
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@weather", Trim(yjw.weather))
                cmd.Parameters.AddWithValue("@createDate", Now)
                ' Returns the rows updated: 0 when no row has that sn, or -1 on error.
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "UpdateBySn")

        End Try
        Return -1

    End Function
    Public Function GetClassByInfoName(dbStr As String, InfoName As String) As ClassZenrirenWeatherYuJingWeek
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetClassByInfoName(sqlConn, InfoName)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "")
        End Try
        Return Nothing
    End Function
    Public Function GetClassByInfoName(ByVal sqlConn As SqlConnection, InfoName As String) As ClassZenrirenWeatherYuJingWeek
        Try

            Dim sql As String = "select * from ZenriRenWeatherYuJing where infoName=@infoName"
            Using cmd As New SqlCommand(sql, sqlConn)
                cmd.Parameters.AddWithValue("@infoName", Trim(InfoName))
                Using r As SqlDataReader = cmd.ExecuteReader()

                    ' Only the first row read is used, even if several share the infoName; with no
                    ' row, Nothing is returned.
                    If (r.Read()) Then
                        Return GetClassFromReader(r)
                    End If
                End Using
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetClassByInfoName")

        End Try
        Return Nothing
    End Function
    '从reader里得到ZenrirenWeatherYuJingWeek
    Public Function GetClassFromReader(ByVal r As SqlDataReader) As ClassZenrirenWeatherYuJingWeek
        Try
            ' Each column is read by name and assigned with implicit conversion; a missing column
            ' or a value that cannot convert is logged and gives Nothing, which GetListByFlag
            ' skips.
            Dim obj As New ClassZenrirenWeatherYuJingWeek
            With obj
                .sn = r("sn")
                .infoName = r("infoName")
                .centerX = r("centerX")
                .centerY = r("centerY")
                .weather = r("weather")
                .createDate = r("createDate")
            End With
            obj.ConvertResult()
            Return obj
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassZenrirenWeatherYuJingWeek_ GetClassFromReader")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(dbStr As String) As List(Of ClassZenrirenWeatherYuJingWeek)
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return GetListByFlag(sqlConn)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByFlag")
        End Try
        Return Nothing
    End Function
    Public Function GetListByFlag(ByVal sqlConn As SqlConnection) As List(Of ClassZenrirenWeatherYuJingWeek)
        Try

            ' No WHERE clause, so every row of the table is read into memory at once.
            Dim sql As String = "select * from ZenriRenWeatherYuJing "

            Using r As SqlDataReader = SqlGetReader(sqlConn, sql, "GetListByFlag")
                Dim list As New List(Of ClassZenrirenWeatherYuJingWeek)
                Do While r.Read()
                    Dim cls As ClassZenrirenWeatherYuJingWeek = GetClassFromReader(r)
                    ' A row that fails to convert is dropped, so the list can be shorter than the
                    ' table without any error being reported.
                    If cls IsNot Nothing Then
                        list.Add(cls)
                    End If
                Loop
                Return list
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetListByFlag")
        End Try
        Return Nothing
    End Function
    Public Function Insert(dbStr As String, t As ClassZenrirenWeatherYuJingWeek) As Integer
        Try
            Using sqlConn As New SqlConnection(dbStr)
                sqlConn.Open()
                Return Insert(sqlConn, t)
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Insert")
        End Try
        Return -1
    End Function
    Public Function Insert(ByVal sqlConn As SqlConnection, t As ClassZenrirenWeatherYuJingWeek) As Integer
        Try

            With t
                ' sn and createDate are not in the column list, so this method sets neither; it
                ' returns the number of rows inserted, or -1 on error.
                Dim sql As String = "INSERT INTO ZenriRenWeatherYuJing " & " (infoName, centerX, centerY, weather) " & " VALUES (@infoName,@centerX,@centerY,@weather)"
                Using cmd As New SqlCommand(sql, sqlConn)
                    ' infoName and weather are trimmed before storage, matching the trimmed
                    ' lookups in GetClassByInfoName and DeleteByInfoName.
                    cmd.Parameters.AddWithValue("@infoName", Trim(.infoName))
                    cmd.Parameters.AddWithValue("@centerX", .centerX)
                    cmd.Parameters.AddWithValue("@centerY", .centerY)
                    cmd.Parameters.AddWithValue("@weather", Trim(.weather))
                    Return cmd.ExecuteNonQuery()
                End Using
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "Insert")
        End Try
        Return -1

    End Function

End Class
End Namespace
