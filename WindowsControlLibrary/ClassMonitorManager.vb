' Keeps the latest monitoring state of each terminal in a dictionary sorted by terminal ID.
' Entries come from a saved last-position text file through ReadAllLastPos or from callers through
' AddMonitorData. UpdateMonitorData then copies fields of each incoming ClassSendMsg onto the
' entry for its terminal. The three strings passed to the constructor are the texts that
' GetLoadOnFromStr maps to load states. The other helpers turn saved text back into enum values
' and flags.
Imports WindowsControlLibrary.ZenriRen

Public Class ClassMonitorManager

    ''' <summary>
    ''' These texts are matched against the load field in GetLoadOnFromStr. Only the constructor
    ''' sets them.
    ''' </summary>
    Private loadOn As String = String.Empty
    Private loadReverse As String = String.Empty
    Private loadStop As String = String.Empty

    ''' <summary>
    ''' The parameters arrive in the order on, reverse, stop, which differs from the order of the
    ''' assignments below.
    ''' </summary>
    Public Sub New(ByVal lo As String, ByVal lf As String, ByVal ls As String)
        loadReverse = lf
        loadOn = lo
        loadStop = ls
    End Sub

    ''' <summary>
    ''' Keyed by MyTerminalID. A Nothing key makes the dictionary throw.
    ''' </summary>
    Private cmList As New SortedDictionary(Of String, ClassMonitor)

    Public Sub Clear()
        cmList.Clear()
    End Sub

    ''' <summary>
    ''' Adds a new entry or replaces the existing one for that terminal, so the last call for a
    ''' terminal wins.
    ''' </summary>
    Public Sub AddMonitorData(ByVal cm As ClassMonitor)
        If Not cmList.ContainsKey(cm.MyTerminalID) Then
            cmList.Add(cm.MyTerminalID, cm)
        Else
            cmList.Item(cm.MyTerminalID) = cm
        End If
    End Sub

    ''' <summary>
    ''' An entry for sm.MyTerminalID must already exist, from AddMonitorData or ReadAllLastPos. An
    ''' unknown ID makes the With block throw, and nothing here catches it.
    ''' </summary>
    Public Sub UpdateMonitorData(ByVal sm As ClassSendMsg)
        If sm IsNot Nothing Then
            With GetClassMonitor(sm.MyTerminalID)
                .FangXiang = ModulePublicFunction.GetFangXiang(sm.MyRecAngel)
                .IsPowerOnstr = CStr(sm.IsPowerOn)
                .IsValideStr = CStr(sm.IsValideGpsInfo)
                .MyRecAngel = sm.MyRecAngel
                .MyRecInterval = sm.MyRecInterval
                .IsLoadOn = sm.IsLoadOn
                ' Any message passed in marks the terminal online.
                .IsOnline = True
                .MyRecDate = sm.MyRecDate
                .MyRecSpeed = sm.MyRecSpeed
                .IsValideGpsInfo = sm.IsValideGpsInfo
                .MyRecLongtitude = sm.MyRecLongtitude
                .MyRecLatitude = sm.MyRecLatitude
            End With
        End If
    End Sub

    ''' <summary>
    ''' Returns the dictionary itself, not a copy, so changes the caller makes alter this manager's
    ''' state.
    ''' </summary>
    Public Function GetAllData() As SortedDictionary(Of String, ClassMonitor)
        Return cmList
    End Function

    Public Function GetClassMonitor(ByVal tid As String) As ClassMonitor
        Try
            ' A Nothing tid makes ContainsKey throw. The catch logs it and returns Nothing, just
            ' as for an unknown ID.
            If cmList.ContainsKey(tid) Then
                Return cmList.Item(tid)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetVnoClassMonitor")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Records are separated by ";" and fields by ",". Fields must not contain either character, or
    ''' later fields shift. Field 0 is never read, and fields 1 to 16 are taken in order.
    ''' </summary>
    Public Sub ReadAllLastPos(ByVal fileName As String)
        Try
            With My.Computer.FileSystem
                If .FileExists(fileName) Then
                    Dim sAllGps As String = .ReadAllText(fileName)
                    Dim allGps() As String = sAllGps.Split(";")
                    For Each allGpsTmp As String In allGps
                        Dim sGpsPositions() As String = allGpsTmp.Split(",")
                        ' Records with fewer than 17 fields are skipped, such as the empty text
                        ' after a final ";". Fields after the seventeenth are ignored.
                        If sGpsPositions.Length >= 17 Then
                            Try
                                Dim cmTmp As New ClassMonitor
                                With cmTmp
                                    Dim indexX As Integer = 0
                                    .RecNow = False
                                    indexX += 1 : .GroupName = sGpsPositions(indexX)
                                    indexX += 1 : .Vno = sGpsPositions(indexX)
                                    indexX += 1
                                    If IsNumeric(sGpsPositions(indexX)) Then
                                        ' CByte throws on values above 255 or below 0. The inner
                                        ' catch logs that and drops only this record.
                                        .MyRecSpeed = CByte(sGpsPositions(indexX))
                                    Else
                                        .MyRecSpeed = 0
                                    End If
                                    indexX += 1 : .FangXiang = sGpsPositions(indexX)
                                    indexX += 1 : .Addr = sGpsPositions(indexX)
                                    indexX += 1
                                    If IsNumeric(sGpsPositions(indexX)) Then
                                        If sGpsPositions(indexX).Length = 0 Then
                                            .MyRecInterval = 0
                                        Else
                                            .MyRecInterval = CInt(sGpsPositions(indexX))
                                        End If
                                    Else
                                        .MyRecInterval = 0
                                    End If
                                    indexX += 1
                                    ' A field that is not a date leaves MyRecDate at its default.
                                    If IsDate(sGpsPositions(indexX)) Then
                                        If sGpsPositions(indexX).Length < 2 Then
                                            .MyRecDate = Nothing
                                        Else
                                            .MyRecDate = CDate(sGpsPositions(indexX))
                                        End If
                                    End If
                                    indexX += 1 : .IsValideGpsInfo = GetIsValideFromStr(sGpsPositions(indexX)) : .IsValideStr = sGpsPositions(indexX)
                                    indexX += 1 : .IsOnline = GetOnlineBoolean(sGpsPositions(indexX))
                                    indexX += 1 : .IsLoadOn = GetLoadOnFromStr(sGpsPositions(indexX))
                                    indexX += 1 : .IsPowerOn = GetPowerOnFromStr(sGpsPositions(indexX)) : .IsPowerOnstr = sGpsPositions(indexX)
                                    indexX += 1 : .ExtendInfo = sGpsPositions(indexX)
                                    indexX += 1
                                    If IsNumeric(sGpsPositions(indexX)) Then
                                        .MyRecLongtitude = CSng(sGpsPositions(indexX))
                                    Else
                                        .MyRecLongtitude = 0
                                    End If
                                    indexX += 1
                                    If IsNumeric(sGpsPositions(indexX)) Then
                                        .MyRecLatitude = CSng(sGpsPositions(indexX))
                                    Else
                                        .MyRecLatitude = 0
                                    End If
                                    indexX += 1 : .MyTerminalID = sGpsPositions(indexX)
                                    indexX += 1 : .endSerVerTime = sGpsPositions(indexX)
                                End With
                                ' Unlike AddMonitorData, an existing entry is kept. For duplicate
                                ' terminal IDs, an entry already in the list or the first record
                                ' in the file wins.
                                If Not cmList.ContainsKey(cmTmp.MyTerminalID) Then
                                    cmList.Add(cmTmp.MyTerminalID, cmTmp)
                                End If
                            Catch ex As Exception
                                My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadLastPos1")
                            End Try
                        End If
                    Next
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ReadLastPos")
        End Try
    End Sub

    Public Function GetLoadOnFromStr(ByVal loadOnStr As String) As EnumLoadOnState
        Try
            ' Cases are tried in the order reverse, on, stop, so if two configured texts are equal
            ' the earlier case wins. Any text that matches none of them counts as 正转.
            Select Case loadOnStr
                Case loadReverse
                    Return EnumLoadOnState.反转
                Case loadOn
                    Return EnumLoadOnState.正转
                Case loadStop
                    Return EnumLoadOnState.停转
                Case Else
                    Return EnumLoadOnState.正转
            End Select
        Catch ex As Exception
        End Try
        Return EnumLoadOnState.否
    End Function

    Public Function GetPowerOnFromStr(ByVal s As String) As EnumIsPowerOn
        Try
            ' IsDefined with a string matches enum names exactly, case included. Numeric text such
            ' as "1" is therefore not accepted and gives 未知. A Nothing string throws, which also
            ' ends in 未知.
            If [Enum].IsDefined(GetType(EnumIsPowerOn), s) Then
                Return CByte([Enum].Parse(GetType(EnumIsPowerOn), s))
            Else
                Return EnumIsPowerOn.未知
            End If
        Catch ex As Exception
        End Try
        Return EnumIsPowerOn.未知
    End Function

    Public Function GetOnlineBoolean(ByVal isOnline As String) As Boolean
        ' Only the exact text "在线" gives True. "离线" and any other text give False.
        Select Case isOnline
            Case "离线"
                Return False
            Case "在线"
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function GetIsValideFromStr(ByVal s As String) As EnumIsValideGps
        Try
            ' Uses the same name matching as GetPowerOnFromStr. Any text that is not a name in
            ' EnumIsValideGps gives 无效.
            If [Enum].IsDefined(GetType(EnumIsValideGps), s) Then
                Return CByte([Enum].Parse(GetType(EnumIsValideGps), s))
            End If
        Catch ex As Exception
        End Try
        Return EnumIsValideGps.无效
    End Function

End Class
