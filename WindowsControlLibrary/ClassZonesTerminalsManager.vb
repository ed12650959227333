''' <summary>
''' Keeps the zone polygons of one company or center and, for each position report, works out which
''' zones a terminal is inside. InitZones loads the polygons and must run before BatchZoneJudge,
''' which otherwise tests against an empty list. BatchZoneJudge records each entry and exit in
''' zoneTerminals, keyed by the number at the start of the zone name, and GetZoneVehiclesByZoneIndex
''' reads those lists.
''' </summary>
Public Class ClassZonesTerminalsManager
    ''' <summary>
    ''' 当前公司所有区域
    ''' </summary>
    Dim zonesList As New List(Of Mapx.MMLine)
    Dim mmlManager As New Mapx.ClassMMLineManager()

    ''' <summary>
    ''' Maps a zone number (Integer) to a List(Of String) of the terminal ids inside that zone; a
    ''' list stays in the table, possibly empty, after its last terminal leaves.
    ''' </summary>
    Dim zoneTerminals As Hashtable = Hashtable.Synchronized(New Hashtable())
    Public Sub InitZones(ByVal dbStr As String, ByVal companyId As String)
        Try
            Dim tempList = mmlManager.CmdGetZoneListOldByCompanyid(dbStr, companyId)
            ' A Nothing result keeps the zones already loaded, so a failed reload does not clear
            ' them.
            If Not tempList Is Nothing Then
                zonesList = tempList
            End If
            My.Application.Log.WriteEntry(String.Format("2初始化区域{0}，数目为:{1}", companyId, zonesList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiZonesManager_InitZones")
        End Try
    End Sub
    Public Sub InitZones(ByVal sqlConn As SqlClient.SqlConnection, ByVal centersn As Integer)
        Try
            Dim tempList = mmlManager.CmdGetZoneListOld(centersn, sqlConn, Nothing, False, False)
            If Not tempList Is Nothing Then
                zonesList = tempList
            End If
            My.Application.Log.WriteEntry(String.Format("1初始化区域{0}，数目为:{1}", centersn, zonesList.Count))
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiZonesManager_InitZones1")
        End Try
    End Sub
    ''' <summary>
    ''' 判断当前车辆所属区域，以及区域内的其它车辆情况
    ''' </summary>
    ''' <param name="sm">实时信息</param>
    Public Sub BatchZoneJudge(ByVal sm As ClassSendMsg)
        Try

            Mapx.ModuleMapx.CorrectLngLat(Mapx.EnumIsGoogleMap.other, sm.MyRecLongtitude, sm.MyRecLatitude)
            Dim tempLine As Mapx.MMLine
            For Each line In Me.zonesList
                tempLine = line
                ' Example: infoName "12-East-Gate" splits into three parts and gives zone number
                ' 12.
                Dim arrytemp() = tempLine.infoName.Split("-")
                ' Zone names must look like "number-...-..." with at least three parts separated
                ' by "-". A zone with a bad name is skipped and later zones are still checked.
                If arrytemp.Length < 3 Then
                    My.Application.Log.WriteEntry("区域名称不符合要求" & tempLine.infoName)
                    Continue For
                End If
                ' A non-numeric first part makes CInt throw; the outer catch logs it, and the
                ' remaining zones are not checked for this report.
                Dim infosn = CInt(arrytemp(0))
                '判断车辆所在
                Dim isPintInPolygon = tempLine.IsPointInPolyGon(New Mapx.MMapPoint(sm.MyRecLongtitude, sm.MyRecLatitude))
                ' Each zone is tested on its own, so a terminal inside overlapping zones is listed
                ' in all of them.
                If isPintInPolygon Then

                    ''获取所在区域中车辆
                    Dim regionVehicles As List(Of String) = CType(Me.zoneTerminals(infosn), List(Of String))
                    ' The first terminal seen in this zone creates the zone's list.
                    If regionVehicles Is Nothing Then
                        regionVehicles = New List(Of String)
                        regionVehicles.Add(sm.MyTerminalID)
                        Me.zoneTerminals.Add(infosn, regionVehicles)
                        My.Application.Log.WriteEntry(String.Format("{0}进入了区域B {1}", sm.MyTerminalID, tempLine.infoName))
                    Else
                        Dim idx = regionVehicles.IndexOf(sm.MyTerminalID)
                        ' -1 means the terminal was not yet listed, so this report is its entry
                        ' into the zone.
                        If idx = -1 Then
                            ''进入区域
                            regionVehicles.Add(sm.MyTerminalID)
                            '此方式可能不必，
                            Me.zoneTerminals(infosn) = regionVehicles
                            Dim infoTemp As String = ""
                            For Each itemr In regionVehicles
                                ' Builds the log text with a leading comma, for example ",A,B".
                                infoTemp &= "," & itemr
                            Next
                            My.Application.Log.WriteEntry(String.Format("{0}进入了区域{1}，区域内车辆{2}个,为：{3}", sm.MyTerminalID, tempLine.infoName, regionVehicles.Count, infoTemp))
                        Else
                            ''已经在区域内部，不用变化
                        End If

                    End If
                Else
                    ''不在区域内部
                    Dim regionVehicles As List(Of String) = CType(Me.zoneTerminals(infosn), List(Of String))
                    If Not regionVehicles Is Nothing Then
                        ' Only a terminal listed before is removed and logged as leaving, so
                        ' repeated outside reports log nothing.
                        If regionVehicles.Contains(sm.MyTerminalID) Then
                            regionVehicles.Remove(sm.MyTerminalID)
                            Me.zoneTerminals(infosn) = regionVehicles
                            My.Application.Log.WriteEntry(String.Format("{0}离开区域{1}", sm.MyTerminalID, tempLine.infoName))
                        Else
                            ''未进入区域
                        End If
                    Else
                        ''未进入区域
                    End If

                End If
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassTaxiZonesManager_BatchZoneJudge")
        End Try
    End Sub

    Public Function GetZoneVehiclesByZoneIndex(ByVal zoneIndex As Integer) As List(Of String)
        ' zoneIndex is the zone number parsed from the name, not a position in zonesList; the
        ' result is Nothing for a zone no terminal has entered, and otherwise the stored list
        ' itself.
        Return Me.zoneTerminals(zoneIndex)
    End Function
End Class
