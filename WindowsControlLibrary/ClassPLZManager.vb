' Keeps an in-memory list of per-vehicle alert records, each found by a tid string and holding a
' MAP list of ClassZoneAlertSet entries tagged with a change type, and saves map points, lines and
' regions to three XML files in the all-users application data folder. Record lookups go through
' IsContainsTidInVmap for the vehicle's index, then through that record's own type-and-name search
' for an entry. The Add, UPdate and two-argument Delete calls change those tags; only RemoveMap
' and Delete by name ask records to drop entries. The XML methods read a whole file, merge or
' remove by serial number (LineSn for points), write the whole list back and raise an event. The
' constructor must run first, because it creates the list, the scratch record and the three XML
' utilities.
Imports WindowsControlLibrary.Mapx
Public Class ClassPLZManager
    ''' <summary>
    ''' The Add overloads append a new record only when IsContainsTidInVmap finds no record with
    ''' that tid, so records added through them have distinct tids.
    ''' </summary>
    Private vmaList As List(Of ClassVehicleMoveAlertProperty)
    ''' <summary>
    ''' Scratch record, built in the constructor with a fixed tid and never put into vmaList; only
    ''' IsContainsMapInTmp and UpdateMapInTmp use it.
    ''' </summary>
    Private vmaTmp As ClassVehicleMoveAlertProperty
    ''' <summary>
    ''' Returns the manager's own list instance, not a copy, so changes a caller makes to it change
    ''' the manager's state.
    ''' </summary>
    Public Function GetVMALIST() As List(Of ClassVehicleMoveAlertProperty)
        Return vmaList
    End Function
#Region "沿用ClassVehicleMoveAlertProperty"

    ''' <summary>
    ''' Asks every record for its GetVehicleListByPtsn(lineSn) results and merges them in first-seen
    ''' order, using Contains to drop repeats. For example, results {3,5} and {5,7} merge to
    ''' {3,5,7}. No matches give an empty list; an exception is logged and gives Nothing.
    ''' </summary>
    Public Function GetVehiclesnListByLinesn(lineSn As Integer) As List(Of Integer)
        Try

            Dim othsnl As List(Of Integer) = New List(Of Integer)
            For Each l As ClassVehicleMoveAlertProperty In vmaList
                Dim vdl As List(Of Integer) = l.GetVehicleListByPtsn(lineSn)
                For Each v As Integer In vdl
                    If Not othsnl.Contains(v) Then
                        othsnl.Add(v)
                    End If
                Next
            Next
            Return othsnl
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVehiclesnListByLinesn")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Gives Nothing for an unknown tid, so callers must check before using the result.
    ''' </summary>
    Public Function GetVMAPByTid(ByVal tid As String) As ClassVehicleMoveAlertProperty
        Try
            Dim x As Integer = IsContainsTidInVmap(tid)
            If x = -1 Then
                Return Nothing
            End If
            Return vmaList(x)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVMAPByTid")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Searches only the scratch record; the other lookups in this class treat a Nothing from
    ''' IsContainsTypeName as no match.
    ''' </summary>
    Public Function IsContainsMapInTmp(ByVal name As String, ByVal type As EnumMapxObjectType) As ClassZoneAlertSet
        Return vmaTmp.IsContainsTypeName(name, type)
    End Function

    Public Sub UpdateMapInTmp(ByVal mv As ClassZoneAlertSet)
        vmaTmp.UpdateMapInTmp(mv)
    End Sub

    ''' <summary>
    ''' Builds a new record for each vehicle, tagged 未动, carrying its Tid and the list from
    ''' GetChangedMAPList, so the result has one element per vehicle even when a vehicle has nothing
    ''' changed.
    ''' </summary>
    Public Function GetChangedVmap(showType As EnumMapxObjectType) As List(Of ClassVehicleMoveAlertProperty)

        Try

            Dim clst As List(Of ClassVehicleMoveAlertProperty) = New List(Of ClassVehicleMoveAlertProperty)
            For Each m As ClassVehicleMoveAlertProperty In vmaList
                Dim v As ClassVehicleMoveAlertProperty = New ClassVehicleMoveAlertProperty(ClassZoneAlertSet.EnumChangeType.未动, m.GetChangedMAPList, m.Tid)
                If Not v Is Nothing Then
                    clst.Add(v)
                End If
            Next
            Return clst
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetChangedVmap")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Empties only the vehicle list; the scratch record and the XML files keep their contents.
    ''' </summary>
    Public Sub Clear()
        vmaList.Clear()
    End Sub

    ''' <summary>
    ''' myStr(2) is read as a vehicle serial and turned into a tid through GetTidByVsn with vl, and
    ''' the same array is passed to FromStr with start index 2. The entry is stored only when
    ''' FromStr returns True, and it is tagged 未动 instead of 新加, which the two-argument Add would
    ''' give. A non-numeric or missing myStr(2) throws and is logged.
    ''' </summary>
    Public Sub Add(ByVal myStr As String(), ByVal vl As List(Of ClassVehicleInfo))
        Try
            Dim tid As String = GetTidByVsn(CInt(myStr(2)), vl)
            Dim v As ClassZoneAlertSet = New ClassZoneAlertSet
            If v.FromStr(myStr, 2) Then

                Add(tid, v, ClassZoneAlertSet.EnumChangeType.未动)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPLZManagerAdd")
        End Try
    End Sub

    ''' <summary>
    ''' Finds the entry by tid, then by showType and name, and sets it back to 未动; an unknown tid or
    ''' entry leaves everything as it was.
    ''' </summary>
    Public Sub UPdate(ByVal tid As String, showType As EnumMapxObjectType, ByVal name As String)
        Try
            Dim x As Integer = IsContainsTidInVmap(tid)
            If Not x = -1 Then
                Dim y As Integer = vmaList(x).IsContainsMap(showType, name)
                If Not y = -1 Then
                    vmaList(x).MAP(y).ChangeType = ClassZoneAlertSet.EnumChangeType.未动
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPLZManagerUpdate")
        End Try
    End Sub


    ''' <summary>
    ''' Adds or replaces: an entry matching map's type and name is replaced at its index, otherwise
    ''' map is appended, and an unknown tid gets a new record. Every branch writes changeType onto
    ''' map before storing it, so the stored object carries the caller's tag.
    ''' </summary>
    Public Sub Add(ByVal tid As String, ByVal map As ClassZoneAlertSet, ByVal changeType As ClassZoneAlertSet.EnumChangeType)
        Try
            Dim x As Integer = IsContainsTidInVmap(tid)
            If Not x = -1 Then

                Dim y As Integer = vmaList(x).IsContainsTypeName(map)
                If Not y = -1 Then

                    map.ChangeType = changeType
                    vmaList(x).MAP(y) = map
                Else
                    map.ChangeType = changeType
                    vmaList(x).MAP.Add(map)
                End If
            Else
                map.ChangeType = changeType
                vmaList.Add(New ClassVehicleMoveAlertProperty(changeType, map, tid))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPLZManager_Add")
        End Try
    End Sub


    ''' <summary>
    ''' Picks the tag from the outcome: replacing an entry gives 修改, appending to a known vehicle
    ''' gives 新加, and an unknown tid gets a new record built with 新加. In that last branch map is
    ''' passed to the constructor without its ChangeType being set here.
    ''' </summary>
    Public Sub Add(ByVal tid As String, ByVal map As ClassZoneAlertSet)
        Try
            Dim x As Integer = IsContainsTidInVmap(tid)
            If Not x = -1 Then
                Dim y As Integer = vmaList(x).IsContainsTypeName(map)
                If Not y = -1 Then
                    map.ChangeType = ClassZoneAlertSet.EnumChangeType.修改
                    vmaList(x).MAP(y) = map
                Else
                    map.ChangeType = ClassZoneAlertSet.EnumChangeType.新加
                    vmaList(x).MAP.Add(map)
                End If
            Else
                vmaList.Add(New ClassVehicleMoveAlertProperty(ClassZoneAlertSet.EnumChangeType.新加, map, tid))
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPLZManager_Add")
        End Try
    End Sub

    ''' <summary>
    ''' Marks instead of removing: the entry is tagged 删除 and its vehicle record 修改, so it stays in
    ''' MAP. An unknown tid or entry changes nothing.
    ''' </summary>
    Public Sub Delete(ByVal tid As String, ByVal map As ClassZoneAlertSet)
        Try
            Dim x As Integer = IsContainsTidInVmap(tid)
            If Not x = -1 Then

                Dim y As Integer = vmaList(x).IsContainsTypeName(map)
                If Not y = -1 Then
                    vmaList(x).MAP(y).ChangeType = ClassZoneAlertSet.EnumChangeType.删除
                    vmaList(x).ChangeType = ClassZoneAlertSet.EnumChangeType.修改
                End If
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPLZManager_Delete")
        End Try
    End Sub
    ''' <summary>
    ''' 删除名称为plzname的点，线，或者区域；已显示的删除，未显示的也删除了
    ''' </summary>
    Public Sub Delete(ByVal PLZName As String, showType As EnumMapxObjectType)
        ' Every record is asked to drop entries with this name and type. DeletePLZ is then raised
        ' once, even if no record held a match.
        Try

            For Each p As ClassVehicleMoveAlertProperty In vmaList
                p.DeleteByNameType(PLZName, showType)
            Next
            RaiseEvent DeletePLZ(PLZName, PLZName, showType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassPLZManager_DeleteByName")
        End Try
    End Sub
    ''' <summary>
    ''' Raised by Delete(PLZName, showType), which passes the deleted name as both sender and
    ''' plzName.
    ''' </summary>
    Public Event DeletePLZ(ByVal sender As Object, ByVal plzName As String, showType As EnumMapxObjectType)

    Public Function GetMAPByNameType(ByVal ptname As String, ByVal type As EnumMapxObjectType, Optional ByVal tid As String = "") As ClassZoneAlertSet
        Try

            ' With no tid, every vehicle is searched in order and the first match is returned.
            ' An empty vmaList or no match gives Nothing.
            If tid.Length = 0 Then
                For Each v As ClassVehicleMoveAlertProperty In vmaList
                    Dim m As ClassZoneAlertSet = v.IsContainsTypeName(ptname, type)
                    If Not m Is Nothing Then
                        Return m
                    End If
                Next
            Else
                ' An unknown tid makes GetVMAPByTid return Nothing, so the next call throws; this
                ' ends in the Catch and gives Nothing.
                Dim v As ClassVehicleMoveAlertProperty = GetVMAPByTid(tid)
                Return v.IsContainsTypeName(ptname, type)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMAPByNameType")
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Walks the list counting positions and returns the zero-based index of the first record whose
    ''' Tid equals tid, or -1. For example, with tids A, B, C, looking up C gives 2. Callers index
    ''' vmaList with this value right away, so the list must not change between the lookup and the
    ''' use.
    ''' </summary>
    Public Function IsContainsTidInVmap(ByVal tid As String) As Integer
        Try
            Dim x As Integer = 0
            For Each v As ClassVehicleMoveAlertProperty In vmaList
                If v.Tid = tid Then
                    Return x
                End If
                x = x + 1
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Does the same lookup as GetMAPByNameType with a tid, but checks for an unknown tid and
    ''' returns Nothing without throwing; note that the parameter order here is tid, type, name.
    ''' </summary>
    Public Function GetMap(ByVal tid As String, showType As EnumMapxObjectType, ByVal name As String) As ClassZoneAlertSet
        Try
            Dim k As Integer = IsContainsTidInVmap(tid)
            If k = -1 Then
                Return Nothing
            End If
            Return vmaList(k).IsContainsTypeName(name, showType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetMap")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike Delete(tid, map), which only tags, this passes the removal to DeleteByNameType and
    ''' returns its result. An unknown tid or an exception gives False.
    ''' </summary>
    Public Function RemoveMap(ByVal tid As String, ByVal showType As EnumMapxObjectType, ByVal name As String) As Boolean
        Try
            Dim k As Integer = IsContainsTidInVmap(tid)
            If k = -1 Then
                Return False
            End If
            Return vmaList(k).DeleteByNameType(name, showType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsTid")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Chinese label for point, line or region; any other value gives an empty string.
    ''' </summary>
    Public Function GetShowTypeStr(showType As EnumMapxObjectType) As String
        Dim str As String = String.Empty
        Select Case showType
            Case EnumMapxObjectType.Point
                str = "点"

            Case EnumMapxObjectType.Line
                str = "线"
            Case EnumMapxObjectType.Region
                str = "区域"
        End Select
        Return str
    End Function

    ''' <summary>
    ''' Gives the same point, line and zone names that the constructor passes as the second argument
    ''' to each ClassXmlUtil; Region maps to zone.
    ''' </summary>
    Public Function GetShowTypeEnglishStr(showType As EnumMapxObjectType) As String
        Dim str As String = String.Empty
        Select Case showType
            Case EnumMapxObjectType.Point
                str = "point"

            Case EnumMapxObjectType.Line
                str = "line"
            Case EnumMapxObjectType.Region
                str = "zone"
        End Select
        Return str
    End Function
#End Region
    ''' <summary>
    ''' One XML utility per file, created in the constructor from the GetxmlFile path and the
    ''' matching name.
    ''' </summary>
    Dim ptXmlUit As ClassXmlUtil
    Dim lineXmlUit As ClassXmlUtil
    Dim zoneXmlUit As ClassXmlUtil

    ''' <summary>
    ''' The list and scratch record are created before the XML utilities; every other member needs
    ''' these fields to be set.
    ''' </summary>
    Public Sub New()
        vmaList = New List(Of ClassVehicleMoveAlertProperty)
        vmaTmp = New ClassVehicleMoveAlertProperty(ClassZoneAlertSet.EnumChangeType.未动, "0000")
        ptXmlUit = New ClassXmlUtil(GetxmlFile(EnumMapxObjectType.Point), "point")
        lineXmlUit = New ClassXmlUtil(GetxmlFile(EnumMapxObjectType.Line), "line")
        zoneXmlUit = New ClassXmlUtil(GetxmlFile(EnumMapxObjectType.Region), "zone")
    End Sub
#Region "XML Serialize"
    ''' <summary>
    ''' Writes a single MMLine through the zone utility, while ReadZones reads the same file back as
    ''' a List(Of MMLine).
    ''' </summary>
    Public Sub SaveZone(ByVal mLine As MMLine)
        Try
            zoneXmlUit.SerializeToXml(mLine)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveZone")
        End Try

    End Sub
    Public Sub SaveZones(ByVal mlList As List(Of MMLine))
        Try
            zoneXmlUit.SerializeToXml(mlList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveZones")
        End Try

    End Sub
    ''' <summary>
    ''' The new list supplies only its Type to DeserializeFromXml, and the returned object replaces
    ''' it. An exception gives Nothing, which ReadLnXmlFile and DeleteLnXmlNodeFromFile must handle.
    ''' </summary>
    Public Function ReadZones() As List(Of MMLine)
        Try

            Dim mLineList As List(Of MMLine) = New List(Of MMLine)

            mLineList = zoneXmlUit.DeserializeFromXml(mLineList.GetType)
            Return mLineList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadZones")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same as SaveZone, but for the line file.
    ''' </summary>
    Public Sub SaveLine(ByVal mLine As MMLine)
        Try
            lineXmlUit.SerializeToXml(mLine)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveLine")
        End Try
    End Sub
    Public Sub SaveLines(ByVal mlList As List(Of MMLine))
        Try
            lineXmlUit.SerializeToXml(mlList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveLines")
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as ReadZones for the line file; an exception gives Nothing.
    ''' </summary>
    Public Function ReadLines() As List(Of MMLine)
        Try
            Dim mLineList As List(Of MMLine) = New List(Of MMLine)
            mLineList = lineXmlUit.DeserializeFromXml(mLineList.GetType)
            Return mLineList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadLines")
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Replaces the point file's contents with the whole list given.
    ''' </summary>
    Public Sub SavePointList(ByVal pList As List(Of MMapPoint))
        Try
            ptXmlUit.SerializeToXml(pList)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SavePointList")
        End Try
    End Sub
    ''' <summary>
    ''' The list created here only supplies its Type; an exception gives Nothing.
    ''' </summary>
    Public Function ReadPointList() As List(Of MMapPoint)
        Try
            Dim mList As List(Of MMapPoint) = New List(Of MMapPoint)
            mList = ptXmlUit.DeserializeFromXml(mList.GetType)
            Return mList
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadPointList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the whole file, replaces the entry with the same sn or appends it, then writes
    ''' everything back. If there is no file yet, it is written holding only t. A file that cannot be
    ''' read ends in the Catch, so it is not overwritten and no event is raised.
    ''' </summary>
    Public Sub SaveLineToXmlFile(ByVal t As MMLine, ByRef lineNme As String, showType As EnumMapxObjectType)
        Try

            ' Any showType other than Line or Region, such as Point, writes nothing but still
            ' clears lineNme and raises SaveLineToXmlFileOK.
            Select Case showType
                Case EnumMapxObjectType.Line
                    ' Read through the util itself: only a missing file gives Nothing, and a read
                    ' error throws instead of being taken for an empty file.
                    Dim lns As List(Of MMLine) = lineXmlUit.DeserializeFromXml(GetType(List(Of MMLine)))
                    If Not lns Is Nothing Then
                        ' A replaced line keeps its position. For example, with file sns 4, 9, 12
                        ' and t.sn 9, pp is 1 and the list becomes 4, t, 12.
                        Dim pp As Integer = IsContainsLine(lns, t.sn)
                        If pp = -1 Then
                            lns.Add(t)
                        Else
                            lns(pp) = t
                        End If
                        SaveLines(lns)
                    Else
                        lns = New List(Of MMLine)
                        lns.Add(t)
                        SaveLines(lns)
                    End If

                Case EnumMapxObjectType.Region
                    Dim lns As List(Of MMLine) = zoneXmlUit.DeserializeFromXml(GetType(List(Of MMLine)))
                    If Not lns Is Nothing Then
                        Dim pp As Integer = IsContainsLine(lns, t.sn)
                        If pp = -1 Then
                            lns.Add(t)
                        Else
                            lns(pp) = t
                        End If

                        SaveZones(lns)
                    Else
                        lns = New List(Of MMLine)
                        lns.Add(t)
                        SaveZones(lns)
                    End If
            End Select
            ' Runs only after the write succeeds, because an exception jumps to the Catch; the
            ' caller's variable is cleared through ByRef.
            lineNme = String.Empty
            RaiseEvent SaveLineToXmlFileOK(t, showType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveLineToXmlFile")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first index whose sn matches, or -1. A Nothing list throws in the For Each, and
    ''' the exception lands in the caller's Catch.
    ''' </summary>
    Private Function IsContainsLine(ByVal lns As List(Of MMLine), ByVal sn As Integer) As Integer
        Dim x As Integer = 0
        For Each m As MMLine In lns
            If m.sn = sn Then
                Return x
            End If
            x = x + 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Raised with the saved MMLine as sender; the list overload raises SaveLineListToXmlFileOK
    ''' with the input list instead.
    ''' </summary>
    Public Event SaveLineToXmlFileOK(ByVal sender As Object, ByVal type As EnumMapxObjectType)
    Public Event SaveLineListToXmlFileOK(ByVal sender As Object, ByVal type As EnumMapxObjectType)
    ''' <summary>
    ''' Takes a single Object argument. o(0) must be a List(Of MMLine) and o(1) an
    ''' EnumMapxObjectType, and both are read late-bound. Errors from this unpacking are not caught
    ''' here.
    ''' </summary>
    Public Sub SaveLineToXmlFile(ByVal o As Object)
        Dim t As List(Of MMLine) = o(0)
        Dim showType As EnumMapxObjectType = CType(o(1), EnumMapxObjectType)
        SaveLineToXmlFile(t, showType)
    End Sub
    ''' <summary>
    ''' Each item in t is merged into the file list as that list grows, so later items overwrite
    ''' earlier ones with the same sn. For example, if t holds two lines with sn 5, the first is
    ''' appended and the second then replaces it. Other showType values write nothing but still
    ''' raise the event.
    ''' </summary>
    Public Sub SaveLineToXmlFile(ByVal t As List(Of MMLine), showType As EnumMapxObjectType)
        Try
            Select Case showType
                Case EnumMapxObjectType.Line
                    Dim lns As List(Of MMLine) = lineXmlUit.DeserializeFromXml(GetType(List(Of MMLine)))
                    If Not lns Is Nothing Then
                        For Each mLine As MMLine In t
                            Dim pp As Integer = IsContainsLine(lns, mLine.sn)
                            If pp = -1 Then
                                lns.Add(mLine)
                            Else
                                lns(pp) = mLine
                            End If
                        Next
                        SaveLines(lns)
                    Else
                        ' When there is no file yet, t itself becomes the saved list.
                        lns = t
                        SaveLines(lns)
                    End If

                Case EnumMapxObjectType.Region
                    Dim lns As List(Of MMLine) = zoneXmlUit.DeserializeFromXml(GetType(List(Of MMLine)))
                    If Not lns Is Nothing Then
                        For Each mLine As MMLine In t
                            Dim pp As Integer = IsContainsLine(lns, mLine.sn)
                            If pp = -1 Then
                                lns.Add(mLine)
                            Else
                                lns(pp) = mLine
                            End If
                        Next

                        SaveZones(lns)
                    Else
                        lns = t
                        SaveZones(lns)
                    End If
            End Select

            RaiseEvent SaveLineListToXmlFileOK(t, showType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SaveLineToXmlFile")
        End Try
    End Sub
    ''' <summary>
    ''' For Point or any other type, lns stays the empty new list and the event is raised with it.
    ''' Only a Nothing from reading exits without an event.
    ''' </summary>
    Public Sub ReadLnXmlFile(ByVal showType As EnumMapxObjectType)
        Try

            Dim lns As List(Of MMLine) = New List(Of MMLine)
            Select Case showType
                Case EnumMapxObjectType.Line
                    lns = ReadLines()
                Case EnumMapxObjectType.Region
                    lns = ReadZones()
            End Select
            If lns Is Nothing Then
                Exit Sub
            End If

            RaiseEvent readLnsFromXmlOk(lns, lns, showType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadLnXmlFile")

        End Try
    End Sub
    Public Event readLnsFromXmlOk(ByVal sender As Object, ByVal lns As List(Of MMLine), showType As EnumMapxObjectType)
    Public Event deletePLZFromXmlOk(ByVal sender As Object, ByVal plzName As String, showType As EnumMapxObjectType)
    ''' <summary>
    ''' The point to remove is found by LineSn, not by name. The event is raised even when no point
    ''' matched. If ReadPointList gives Nothing, IsPtListContainsPt throws, so no event is raised.
    ''' </summary>
    Public Sub DeletePntXmlNodeFromFile(ByVal p As MMapPoint)
        Try
            Dim pntl As List(Of MMapPoint) = ReadPointList()
            Dim k As Integer = IsPtListContainsPt(pntl, p)
            If Not k = -1 Then
                pntl.RemoveAt(k)
                SavePointList(pntl)
            End If
            RaiseEvent deletePLZFromXmlOk(p, p.PtName, EnumMapxObjectType.Point)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeletePntXmlNodeFromFile")
        End Try
    End Sub
    ''' <summary>
    ''' Matches only on LineSn and returns the first matching index, or -1.
    ''' </summary>
    Public Function IsPtListContainsPt(ByVal ptList As List(Of MMapPoint), ByVal p As MMapPoint) As Integer
        Dim x As Integer = 0

        For Each po As MMapPoint In ptList
            If po.LineSn = p.LineSn Then
                Return x
            End If
            x = x + 1
        Next
        Return -1
    End Function
    ''' <summary>
    ''' The event is raised with infoName whether or not a node was removed, and also for a showType
    ''' that touches no file. A Nothing from ReadLines or ReadZones makes IsContainsLine throw, so
    ''' no event is raised.
    ''' </summary>
    Public Sub DeleteLnXmlNodeFromFile(ByVal pt As MMLine, ByVal showType As EnumMapxObjectType)
        Try
            Dim k As Integer = 0

            Select Case showType
                Case EnumMapxObjectType.Line
                    Dim l1 As List(Of MMLine) = ReadLines()
                    k = IsContainsLine(l1, pt.sn)
                    If Not k = -1 Then
                        l1.RemoveAt(k)
                        SaveLines(l1)
                    End If
                Case EnumMapxObjectType.Region
                    Dim l2 As List(Of MMLine) = ReadZones()
                    k = IsContainsLine(l2, pt.sn)
                    If Not k = -1 Then
                        l2.RemoveAt(k)
                        SaveZones(l2)
                    End If
            End Select

            RaiseEvent deletePLZFromXmlOk(pt, pt.infoName, showType)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "DeleteLnXmlNodeFromFile")
        End Try

    End Sub

    ''' <summary>
    ''' The event is raised only when the read returns a list.
    ''' </summary>
    Public Sub ReadPntXmlFile()
        Try
            Dim ptl As List(Of MMapPoint) = ReadPointList()
            If Not ptl Is Nothing Then
                RaiseEvent readPntsFromXMLOK(ptl, ptl)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadPntXmlFile")
        End Try
    End Sub
    Public Event readPntsFromXMLOK(ByVal sender As Object, ByVal ptsList As List(Of MMapPoint))

    ''' <summary>
    ''' Adds or replaces by LineSn, and savePntOk is raised after the write on either path. An
    ''' exception skips the event.
    ''' </summary>
    Public Sub SavePointToXmlFile(ByVal t As MMapPoint)
        Try

            Dim pntl As List(Of MMapPoint) = ptXmlUit.DeserializeFromXml(GetType(List(Of MMapPoint)))
            If Not pntl Is Nothing Then
                Dim k As Integer = IsPtListContainsPt(pntl, t)
                If k = -1 Then
                    pntl.Add(t)
                    SavePointList(pntl)
                Else
                    pntl(k) = t
                    SavePointList(pntl)
                End If
                RaiseEvent savePntOk(t)
            Else
                pntl = New List(Of MMapPoint)
                pntl.Add(t)
                SavePointList(pntl)
                RaiseEvent savePntOk(t)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SavePointToXmlFile")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SavePointToXmlFile1")

        End Try

    End Sub

    ''' <summary>
    ''' For example, a file with LineSn 1, 2 and t with 2', 3 ends as 1, 2', 3. An empty t leaves
    ''' the file alone but still raises savePntListOk.
    ''' </summary>
    Public Sub SavePointToXmlFile(ByVal t As List(Of MMapPoint))
        Try
            If t.Count > 0 Then

                Dim pntl As List(Of MMapPoint) = ptXmlUit.DeserializeFromXml(GetType(List(Of MMapPoint)))
                If Not pntl Is Nothing Then
                    If Not pntl Is Nothing Then
                        For Each p As Mapx.MMapPoint In t
                            Dim k As Integer = IsPtListContainsPt(pntl, p)
                            If k = -1 Then
                                pntl.Add(p)
                            Else
                                pntl(k) = p
                            End If
                        Next
                        SavePointList(pntl)
                        RaiseEvent savePntListOk(t)
                    End If
                Else
                    ' When there is no file yet, t itself becomes the saved list.
                    pntl = t
                    SavePointList(pntl)
                    RaiseEvent savePntListOk(t)
                End If

            Else
                RaiseEvent savePntListOk(t)
            End If

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SavePointToXmlFile")
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SavePointToXmlFile2")

        End Try

    End Sub

    Public Event savePntOk(ByVal sender As Object)
    Public Event savePntListOk(ByVal sender As Object)
#End Region


    ''' <summary>
    ''' Has no As clause, so the return type is Object. Each type maps to a fixed file in the
    ''' all-users application data folder, shared by every account on the machine. Any other type
    ''' gives Nothing, which the constructor would pass to ClassXmlUtil.
    ''' </summary>
    Public Function GetxmlFile(ByVal showType As EnumMapxObjectType)
        Select Case showType
            Case EnumMapxObjectType.Line
                Return My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\" & "mylntemplyr.xml"
            Case EnumMapxObjectType.Region
                Return My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\" & "myzonetemplyr.xml"
            Case EnumMapxObjectType.Point
                Return My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData & "\" & "mypnttemplyr.xml"
        End Select
        Return Nothing
    End Function
End Class
