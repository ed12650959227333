' Splits a vehicle's ordered track points into trips that run between visits to the zone it visits
' most, then totals distance and time over those trips. ClassRoadTransReport.FromPts finds the
' most frequent zone name and cuts the point list at each of its occurrences, adding the first and
' last points as cut points when needed. It hands each slice to
' ClassRoadTransSingleLineDaily.FromPoints, which pairs adjacent points into
' ClassRoadTransSingleLine legs. Each leg works out its distance from the mile readings of its two
' ends and its travel time from their leave and arrive times. Totals are recomputed on every read,
' summing legs into slices and slices into the report.
Imports WindowsControlLibrary.ClassZoneAlertLog
Imports WindowsControlLibrary.ClassRoadTransPoint

Public Class ClassRoadTransPoint
    Inherits ClassZoneAlertLog
    ''' <summary>
    ''' Both times default to the moment the point is created, so StayTime is 0 until a caller sets
    ''' them.
    ''' </summary>
    Private leaveTimeValue As DateTime = Now
    Private arriveTimeValue As DateTime = Now

    Public ReadOnly Property StayTime As Double
        Get
            ' Seconds from arrival to leaving, e.g. arrive 10:00:00 and leave 10:05:30 give 330;
            ' the result is negative when LeaveTime is earlier.
            Return DateDiff(DateInterval.Second, ArriveTime, LeaveTime)
        End Get

    End Property

    Public Property LeaveTime As DateTime
        Get
            Return leaveTimeValue
        End Get
        Set(value As DateTime)
            leaveTimeValue = value
        End Set
    End Property

    Public Property ArriveTime As DateTime
        Get
            Return arriveTimeValue
        End Get
        Set(value As DateTime)
            arriveTimeValue = value
        End Set
    End Property

    Public Property LastIsInZone As Boolean

    ''' <summary>
    ''' Copies only the inherited log fields; ArriveTime, LeaveTime and LastIsInZone keep their
    ''' current values and must be set separately.
    ''' </summary>
    Public Sub FromLog(al As ClassZoneAlertLog)
        With al
            Me.AlertMsg = .AlertMsg
            Me.Direction = .Direction
            Me.ExtendInfo = .ExtendInfo
            Me.gpsDate = .gpsDate
            Me.lat = .lat
            Me.lng = .lng
            Me.LoadOn = .LoadOn
            Me.Location = .Location
            Me.lockState = .lockState
            Me.LogSn = .LogSn
            Me.mile = .mile
            Me.oil = .oil
            Me.OverSpeed = .OverSpeed
            Me.PowerON = .PowerON
            Me.Speed = .Speed
            Me.SystemTime = .SystemTime
            Me.temp = .temp
            Me.terminalid = .terminalid
            Me.vehicleNo = .vehicleNo
            Me.voltage = .voltage
            Me.VSN = .VSN
            Me.weight = .weight
            Me.zoneName = .zoneName
            Me.ZoneSN = .ZoneSN
            Me.ZoneState = .ZoneState
            Me.ZoneStayTime = .ZoneStayTime
            Me.ZoneTimeOutAlert = .ZoneTimeOutAlert

        End With


    End Sub

End Class

Public Class ClassRoadTransReport

    ''' <summary>
    ''' Rebuilt by FromPts, which clears it first, and summed by TotalDistance.
    ''' </summary>
    Private singleLineTotalListValue As New List(Of ClassRoadTransSingleLineDaily)

    ''' <summary>
    ''' Returns one entry per name, in the order of zonesNameList, each with the indices of the
    ''' points carrying that name.
    ''' </summary>
    Private Function GetZonesNameCount(zonesNameList As List(Of String), rtps As List(Of ClassRoadTransPoint)) As List(Of ClassZoneCount)
        Dim rtsc As New List(Of ClassZoneCount)

        For Each zns In zonesNameList
            Dim tmpClass As ClassZoneCount
            Dim izv As List(Of Integer)
            izv = GetZoneNameCount(rtps, zns)
            tmpClass = New ClassZoneCount(zns, izv)
            rtsc.Add(tmpClass)
        Next

        Return rtsc
    End Function

    ''' <summary>
    ''' Scans from index 0, so the indices come back ascending; the list is empty when no point
    ''' matches.
    ''' </summary>
    Public Function GetZoneNameCount(rtps As List(Of ClassRoadTransPoint), zn As String) As List(Of Integer)
        Dim il As New List(Of Integer)
        Dim ix As Integer


        ix = 0
        Do While ix < rtps.Count
            If (rtps(ix).zoneName = zn) Then
                il.Add(ix)
            End If
            ix += 1
        Loop

        Return il
    End Function

    ''' <summary>
    ''' Keeps each name once, in the order of its first appearance.
    ''' </summary>
    Public Function GetZonesNameList(rtps As List(Of ClassRoadTransPoint)) As List(Of String)
        Dim znl As New List(Of String)

        For Each tmpRtp In rtps
            If znl.Contains(tmpRtp.zoneName) = False Then
                znl.Add(tmpRtp.zoneName)
            End If
        Next

        Return znl
    End Function

    Public Property VehicleNo As String

    Public Property GroupName As String
    Public Sub FromPts(rtps As List(Of ClassRoadTransPoint))
        Dim tmpRtpLineDaily As ClassRoadTransSingleLineDaily


        SingleLineTotalList.Clear()

        If Not (rtps Is Nothing) Then
            Dim tmpZonesNameList = GetZonesNameList(rtps)

            Dim tmpZonesNameCount = GetZonesNameCount(tmpZonesNameList, rtps)

            ' Puts the most frequent zone first; List.Sort is not stable, so zones with equal
            ' counts may come out in any order.
            tmpZonesNameCount.Sort(Function(k1, k2) k2.ZIndexList.Count.CompareTo(k1.ZIndexList.Count))

            ' Only reached when rtps is empty, since any point yields at least one zone entry.
            If Not tmpZonesNameCount.Count > 0 Then Exit Sub

            Dim tmpZonesName = tmpZonesNameCount(0).ZoneNAme
            Dim tmpZonesIndexList = tmpZonesNameCount(0).ZIndexList '从0开始

            ' With fewer than two occurrences there is nothing to cut between, so
            ' SingleLineTotalList stays empty.
            Select Case tmpZonesIndexList.Count
                Case Is < 1 '如果不存在则跳出
                    Exit Select
                Case Is = 1 '大于0，不存在开始与结尾
                    Exit Select
                Case Else
                    ' Adding index 0 and the last index makes the slices cover the whole list,
                    ' including the points before the first visit and after the last one.
                    If tmpZonesIndexList(0) > 0 Then
                        tmpZonesIndexList.Insert(0, 0)
                    End If

                    If Not tmpZonesIndexList(tmpZonesIndexList.Count - 1) = rtps.Count - 1 Then
                        tmpZonesIndexList.Add(rtps.Count - 1)
                    End If


                    ' Example: 6 points with zones A,B,A,C,A,D give A at [0,2,4], widened to
                    ' [0,2,4,5]; the slices are points 0–2, 2–4 and 4–5.
                    For ix = 1 To tmpZonesIndexList.Count - 1
                        ' A VB array bound is its upper index, so the length is the index gap plus
                        ' one; both cut points are included, and neighbouring slices share their
                        ' boundary point.
                        Dim tmpRtps(tmpZonesIndexList(ix) - tmpZonesIndexList(ix - 1)) As ClassRoadTransPoint
                        rtps.CopyTo(tmpZonesIndexList(ix - 1), tmpRtps, 0, tmpRtps.Length)
                        tmpRtpLineDaily = New ClassRoadTransSingleLineDaily()
                        tmpRtpLineDaily.FromPoints(tmpRtps)
                        SingleLineTotalList.Add(tmpRtpLineDaily)
                    Next
                    Exit Select
            End Select


        End If

    End Sub

    ''' <summary>
    ''' Sums the slice distances; 0 when FromPts built no slices.
    ''' </summary>
    Public ReadOnly Property TotalDistance As Double
        Get
            Dim td As Double
            For Each tmpSll In SingleLineTotalList
                td = td + tmpSll.TotalDistance


            Next
            Return td
        End Get
    End Property


    Public Property SingleLineTotalList As List(Of ClassRoadTransSingleLineDaily)
        Get
            Return singleLineTotalListValue
        End Get
        Set(value As List(Of ClassRoadTransSingleLineDaily))
            singleLineTotalListValue = value
        End Set
    End Property

    ''' <summary>
    ''' Pairs a zone name with the indices where it occurs; FromPts extends this list in place with
    ''' the start and end indices.
    ''' </summary>
    Private Class ClassZoneCount
        Public Sub New(zn As String, idexList As List(Of Integer))
            ZoneNAme = zn
            ZIndexList = idexList
        End Sub

        Public Property ZIndexList As New List(Of Integer)
        Public Property ZoneNAme As String
    End Class

End Class

Public Class ClassRoadTransSingleLineDaily
    Private singleLineListValue As New List(Of ClassRoadTransSingleLine)
    ''' <summary>
    ''' n points give n-1 legs, and fewer than two give none; each inner point object is the
    ''' destination of one leg and the start of the next.
    ''' </summary>
    Public Sub FromPoints(rtps As ClassRoadTransPoint())
        SingleLineList.Clear()


        For ix As Integer = 1 To rtps.Length - 1
            Dim rtrs As New ClassRoadTransSingleLine
            With rtrs
                .BeginRegion = rtps(ix - 1)
                .DstRegion = rtps(ix)
            End With

            SingleLineList.Add(rtrs)
        Next

    End Sub

    ''' <summary>
    ''' Falls back to Now when there are no legs or the first leg has no start point.
    ''' </summary>
    Public ReadOnly Property CurrentDate As DateTime
        Get
            If SingleLineList.Count > 0 Then
                If Not SingleLineList.Item(0).BeginRegion Is Nothing Then
                    Return SingleLineList.Item(0).BeginRegion.ArriveTime
                Else
                    Return Now
                End If
            Else
                Return Now
            End If

        End Get
    End Property

    Public Property SingleLineList As List(Of ClassRoadTransSingleLine)
        Get
            Return singleLineListValue
        End Get
        Set(value As List(Of ClassRoadTransSingleLine))
            singleLineListValue = value
        End Set
    End Property
    Public ReadOnly Property TotalDistance As Double
        Get
            Dim td As Double
            For Each tmpSll In SingleLineList
                td = td + tmpSll.Distance
            Next

            Return td
        End Get
    End Property

    ''' <summary>
    ''' OnlineStayTime is only ever set by callers, so this stays 0 unless they fill it in.
    ''' </summary>
    Public ReadOnly Property TotalOnlineStayTime As Integer
        Get
            Dim td As Integer
            For Each tmpSll In SingleLineList
                td = td + tmpSll.OnlineStayTime
            Next


            Return td
        End Get
    End Property

    Public ReadOnly Property TotalOnlineTime As Integer
        Get
            Dim td As Integer
            For Each tmpSll In SingleLineList
                td = td + tmpSll.OnlineTime
            Next


            Return td
        End Get
    End Property

End Class

Public Class ClassRoadTransSingleLine
    Private oilValue As Double
    Private onlineStayTimeValue As Integer

    ''' <summary>
    ''' Both ends start as new points, so Distance and OnlineTime can be read before the ends are
    ''' assigned.
    ''' </summary>
    Private dstRegionValue As New ClassRoadTransPoint
    Private beginRegionValue As New ClassRoadTransPoint

    Public ReadOnly Property OilPerHundred As Double
        Get
            Dim oph As Double = 0
            ' Parsed as (Distance = 0) = False, so the division only runs when the distance is
            ' non-zero; otherwise the result is 0.
            If Me.Distance = 0 = False Then
                ' Example: Oil 9 over Distance 120 gives 7.5 per hundred; the \ 1 then turns it
                ' into a whole number.
                oph = ((Me.Oil / Me.Distance) * 100) \ 1
            End If
            Return oph
        End Get
    End Property

    Public Property Oil As Double
        Get
            Return oilValue
        End Get
        Set(value As Double)
            oilValue = value
        End Set
    End Property

    Public ReadOnly Property Distance As Double
        Get
            ' Difference of the mile readings divided by 1000, e.g. 152000 - 150500 gives 1.5.
            Return (DstRegion.mile - BeginRegion.mile) / 1000.0
        End Get
    End Property

    Public Property OnlineStayTime As Integer
        Get
            Return onlineStayTimeValue
        End Get
        Set(value As Integer)
            onlineStayTimeValue = value
        End Set
    End Property

    Public ReadOnly Property OnlineTime As Integer
        Get
            Dim tt As Integer
            ' Seconds from leaving the start point to arriving at the destination; a negative gap
            ' is reported as 0.
            tt = DateDiff(DateInterval.Second, BeginRegion.LeaveTime, DstRegion.ArriveTime)
            If tt < 0 Then
                Return 0

            End If
            Return tt
        End Get
    End Property

    Public Property DstRegion As ClassRoadTransPoint
        Get
            Return dstRegionValue
        End Get
        Set(value As ClassRoadTransPoint)
            dstRegionValue = value
        End Set
    End Property

    Public Property BeginRegion As ClassRoadTransPoint
        Get
            Return beginRegionValue
        End Get
        Set(value As ClassRoadTransPoint)
            beginRegionValue = value
        End Set
    End Property

End Class
