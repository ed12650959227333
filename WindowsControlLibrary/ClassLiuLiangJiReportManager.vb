' Collects flow-meter readings into LiuLiangJiList, either parsed from "*"-separated strings or
' fetched from SQL Server through a stored procedure, and turns them into trip reports.
' BatchRecLiuLiangJi adds a parsed reading unless one with the same vehicle and time is already
' held. BatchLiuLiangJi(vsn) selects one vehicle's readings, sorts them by time and pairs each
' power-on reading with an immediately following power-off reading; anything left unmatched goes
' to the orphan list. GetDataByDate returns database readings to the caller rather than storing
' them, so they reach the reports only when passed to the list overload.
Imports System.Data.SqlClient

Public Class ClassLiuLiangJiReportManager
    ''' <summary>
    ''' Complete start/end pairs; emptied and rebuilt by every BatchLiuLiangJi call.
    ''' </summary>
    Private liuLiangJiReportListValue As New List(Of ClassLiuLiangJiReport)()

    Public ReadOnly Property liuLiangJiReportList() As List(Of ClassLiuLiangJiReport)
        Get
            Return liuLiangJiReportListValue
        End Get
    End Property
    ''' <summary>
    ''' Reports with only a start or only an end reading, rebuilt alongside the complete list.
    ''' </summary>
    Private liuLiangJiOrphantReportListValue As New List(Of ClassLiuLiangJiReport)()
    Public ReadOnly Property liuLiangJiOrphantReportList() As List(Of ClassLiuLiangJiReport)
        Get
            Return liuLiangJiOrphantReportListValue
        End Get
    End Property


    Private liuLiangJiListValue As New List(Of ClassLiuLiangJi)()

    Public ReadOnly Property LiuLiangJiList() As List(Of ClassLiuLiangJi)
        Get
            Return liuLiangJiListValue
        End Get
    End Property

    ''' <summary>
    ''' Empties only the stored readings; both report lists keep their contents until the next
    ''' batch.
    ''' </summary>
    Public Sub Clear()
        LiuLiangJiList.Clear()
    End Sub

    Public Sub BatchRecLiuLiangJi(myRecStr As String)
        Try
            Dim rcv As New ClassLiuLiangJi
            rcv.FromStrD(myRecStr)
            If rcv IsNot Nothing Then
                ' A reading whose vehicle and time match one already stored is dropped, so the
                ' first arrival wins.
                Dim index As Integer = Me.IsContainsLLJ(rcv)
                If index = -1 Then
                    Me.LiuLiangJiList.Add(rcv)
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchRecLiuLiangJi")
        End Try

    End Sub

    ''' <summary>
    ''' Linear scan returning the position of the first stored reading with the same VehicleSN and
    ''' SystemTime, or -1; "And" evaluates both comparisons for every element.
    ''' </summary>
    Public Function IsContainsLLJ(llj As ClassLiuLiangJi) As Integer
        Try
            Dim index As Integer = 0
            For Each lljode As ClassLiuLiangJi In Me.LiuLiangJiList
                If lljode.VehicleSN = llj.VehicleSN And lljode.SystemTime = llj.SystemTime Then
                    Return index
                End If
                index += 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsLLJ")
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Returns a new list holding references to the stored readings of one vehicle; Nothing only
    ''' after a logged exception.
    ''' </summary>
    Public Function GetLLJListByVehicleSN(vsn As Integer) As List(Of ClassLiuLiangJi)
        Try
            Dim rtnList As New List(Of ClassLiuLiangJi)()
            For Each lljode As ClassLiuLiangJi In Me.LiuLiangJiList
                If lljode.VehicleSN = vsn Then
                    rtnList.Add(lljode)
                End If
            Next

            Return rtnList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLLJListByVehicleSN")
        End Try
        Return Nothing
    End Function

    Public Sub BatchLiuLiangJi(vsn As Integer)
        Dim lljList As List(Of ClassLiuLiangJi) = Me.GetLLJListByVehicleSN(vsn)
        ' Pairing looks only at the next element, so the readings must be in time order; sorting
        ' the filtered copy leaves LiuLiangJiList's order unchanged.
        lljList.Sort(Function(a, b)
                         Return a.SystemTime.CompareTo(b.SystemTime)
                     End Function)

        BatchLiuLiangJi(lljList)
    End Sub

    Public Sub BatchLiuLiangJi(lljList As List(Of ClassLiuLiangJi))
        Try
            ' Both lists are cleared before the null check, so a Nothing input leaves them empty.
            Me.liuLiangJiReportList.Clear()
            Me.liuLiangJiOrphantReportList.Clear()

            If lljList Is Nothing Then
                Return
            End If

            Dim index As Integer = 0
            ' For on, off, on, on, off, off the walk yields a report from readings 0 and 1, an
            ' orphan start at 2, a report from 3 and 4, and an orphan end at 5; states other than
            ' these two are skipped.
            While index < lljList.Count

                Dim item As ClassLiuLiangJi = lljList(index)

                Select Case item.IsPowerOn
                    Case EnumIsPowerOn.点火
                        If index + 1 < lljList.Count Then
                            If lljList(index + 1).IsPowerOn = EnumIsPowerOn.熄火 Then
                                Dim pairReport As New ClassLiuLiangJiReport()
                                pairReport.PreLiuLiangJi = lljList(index)
                                pairReport.EndLiuLiangJi = lljList(index + 1)
                                Me.liuLiangJiReportList.Add(pairReport)
                                ' Steps over the power-off reading just used, so together with the
                                ' increment below the walk resumes after the pair.
                                index += 1
                            Else '两个连续点火数据
                                Dim pairReport As New ClassLiuLiangJiReport()
                                pairReport.PreLiuLiangJi = lljList(index)
                                pairReport.EndLiuLiangJi = Nothing
                                Me.liuLiangJiOrphantReportList.Add(pairReport)
                            End If
                        Else
                            Dim pairReport As New ClassLiuLiangJiReport()
                            pairReport.PreLiuLiangJi = lljList(index)
                            pairReport.EndLiuLiangJi = Nothing
                            Me.liuLiangJiOrphantReportList.Add(pairReport)
                        End If

                    Case EnumIsPowerOn.熄火
                        Dim pairReport As New ClassLiuLiangJiReport()
                        pairReport.PreLiuLiangJi = Nothing
                        pairReport.EndLiuLiangJi = lljList(index)
                        Me.liuLiangJiOrphantReportList.Add(pairReport)
                End Select

                index += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchLiuLiangJi")
        End Try

    End Sub

    '批量获取流量数据
    Public Function GetDataByDate(st As DateTime, et As DateTime, vsn As Integer, dbStr As String) As List(Of ClassLiuLiangJi)
        ' GetMonthStr breaks the range into DateInMonth spans, each queried in turn on the one
        ' open connection, and the results are appended in span order; a connection failure
        ' returns Nothing.
        Try
            Using myConn As New SqlConnection(dbStr)
                myConn.Open()

                Dim lstDates As New List(Of DateInMonth)()
                GetMonthStr(st, et, lstDates)
                Dim lstLlj As New List(Of ClassLiuLiangJi)()
                For Each dateItem As DateInMonth In lstDates

                    Dim thisMonthLlj = GetMonthLiuLiangJi(myConn, vsn, dateItem.StartDate, dateItem.EndDate)
                    ' A span whose query failed returns Nothing and adds no readings; the
                    ' remaining spans are still queried.
                    If thisMonthLlj IsNot Nothing Then
                        lstLlj.AddRange(thisMonthLlj)
                    End If
                Next

                Return lstLlj

            End Using

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassLiuLiangJiReportManager_GetDataByDate")
        End Try

        Return Nothing
    End Function

    '获取某一个月的流量数据
    Public Function GetMonthLiuLiangJi(myConn As SqlConnection, vsn As Integer, st As DateTime, et As DateTime) As List(Of ClassLiuLiangJi)
        ' Calls the stored procedure GetLiLiangJiByDate with the vehicle number and time bounds;
        ' rows that fail conversion are skipped, while any SQL or other error is logged and
        ' Nothing returned.
        Try
            Using myCommand As New SqlCommand()
                Try
                    myCommand.Connection = myConn

                    With myCommand
                        .CommandType = CommandType.StoredProcedure
                        .CommandText = "GetLiLiangJiByDate"
                        .Parameters.AddWithValue("@vsn", vsn)
                        .Parameters.AddWithValue("@st", st)
                        .Parameters.AddWithValue("@et", et)
                        Using myReader As SqlDataReader = .ExecuteReader()
                            Dim allLlj As New List(Of ClassLiuLiangJi)()
                            While myReader.Read()
                                Dim oneLlj = GetLiuLiangJiFromReader(myReader)
                                If oneLlj IsNot Nothing Then
                                    allLlj.Add(oneLlj)
                                End If

                            End While

                            Return allLlj

                        End Using
                    End With

                Catch ex As SqlException
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLiLiangJiByDate1")
                Catch ex As Exception
                    My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLiLiangJiByDate")
                End Try
            End Using
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMonthLiuLiangJi")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Columns read through the isXDbNull helpers tolerate DBNull; the others are cast directly, so
    ''' a null there throws, is logged, and the row yields Nothing.
    ''' </summary>
    Public Function GetLiuLiangJiFromReader(r As SqlDataReader, Optional isContainsVno As Boolean = True) As ClassLiuLiangJi
        Try
            Dim llj As New ClassLiuLiangJi()
            With llj
                .altitude = isSingleDbNull(r, "altitude")
                .MyRecAngel = isUshortDbNull(r, "Direction")
                .Distance = isSingleDbNull(r, "mile")
                ' Oil is filled from the oilB column, the same value later stored in POilB.
                .Oil = isSingleDbNull(r, "oilB")
                .temp = isSingleDbNull(r, "temp")

                .SystemTime = CDate(r("SystemTime"))
                .IsLoadOn = CByte(r("LoadedOn"))
                .IsValideGpsInfo = CByte(r("IsNavigation"))
                ' PowerOn decides how BatchLiuLiangJi pairs the reading.
                .IsPowerOn = CByte(r("PowerOn"))

                .MyRecLatitude = CSng(r("Latitude"))
                .MyRecLongtitude = CSng(r("Longitude"))
                .MyRecDate = isDateDbNull(r, "PlanetTime")

                .POilA = CSng(r("oilA"))
                .POilB = CSng(r("oilB"))
                .POilC = CSng(r("oilC"))
                .POilD = CSng(r("oilD"))

                .MyRecSpeed = CByte(r("Speed"))
                .VehicleSN = CInt(r("VehicleSN"))
                ' Pass False for result sets that have no vehicleno column.
                If isContainsVno Then
                    .Vno = CStr(r("vehicleno"))
                End If
                .voltage = isSingleDbNull(r, "voltage")
            End With
            Return llj

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetLiuLiangJiFromReader")
        End Try
        Return Nothing
    End Function


End Class
