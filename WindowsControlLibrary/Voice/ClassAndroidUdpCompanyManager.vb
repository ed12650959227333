' Keeps one company object per company ID in a synchronized hashtable, which can be saved to a
' .mem file in the application directory and loaded back from it. Each company object holds its
' taxi call records, keyed by a 16-bit call index, and the latest position message for each driver
' terminal. Adding a call starts a 3-second timer. The timer finds calls older than 80 seconds,
' marks unanswered ones as timed out and raises NeedSendTimeOut, and drops some of the others. The
' manager subscribes to that event each time it hands out a company and re-raises it as
' NeedSendTimeOutEvent, so callers that want timeouts should get companies through
' GetAndroidUdpComany.
Imports WindowsControlLibrary.Mapx
Imports System.Threading

Namespace Voice
Public Class ClassAndroidUdpCompanyManager

    ''' <summary>
    ''' Keyed by company ID string; ReadHash may replace the whole table with the one it loads.
    ''' </summary>
    Private comanyHash As Hashtable = Hashtable.Synchronized(New Hashtable)
    Private companyHashFile As String = My.Application.Info.DirectoryPath & "\companyHashFile.mem"

    Public Sub SaveHash()
        ' FileMode.Create makes each save overwrite the previous file contents rather than append
        ' to them.
        SaveMemFileFromHashtable(companyHashFile, comanyHash, "ClassAndroidUdpCompanyManager", IO.FileMode.Create)
    End Sub

    Public Sub ReadHash()
        Dim ht As Hashtable = ReadMemFile2Hashtable(companyHashFile)
        ' Only a non-Nothing result replaces the current table, so a missing or unreadable file
        ' leaves the existing companies in place.
        If ht Is Nothing = False Then
            comanyHash = ht
        End If
    End Sub


    Public Sub NeedSendTimeOut(ByVal sender As Object, ByVal cm As ClassAndroidUdpClientCallMsg, ByVal companyID As String)
        ' Passes sender through unchanged; when the event comes from a company's check timer,
        ' sender is that timer.
        RaiseEvent NeedSendTimeOutEvent(sender, cm, companyID)
    End Sub

    Public Event NeedSendTimeOutEvent(ByVal sender As Object, ByVal cm As ClassAndroidUdpClientCallMsg, ByVal companyID As String)

  
    Public Function GetAndroidUdpComany(ByVal companyID As String) As ClassAndroidUdpCompany
        Try
            Dim ccp As ClassAndroidUdpCompany

            If comanyHash Is Nothing Then
                My.Application.Log.WriteEntry(String.Format("GetAndroidUdpComany comanyHash is nothing,companyID:{0}", companyID))
                Return Nothing
            End If
            ' Holding SyncRoot makes the lookup and the Add one step, so two threads asking for
            ' the same new ID cannot both try to add it, and Hashtable.Add is never hit with a
            ' duplicate key.
            SyncLock comanyHash.SyncRoot
            ccp = comanyHash.Item(companyID)

            If ccp Is Nothing = False Then
                ' Removing before adding keeps exactly one subscription however often the company
                ' is fetched. It also reattaches the handler to companies loaded by ReadHash,
                ' because event subscribers are not among the values GetObjectData writes.
                RemoveHandler ccp.NeedSendTimeOut, AddressOf NeedSendTimeOut
                AddHandler ccp.NeedSendTimeOut, AddressOf NeedSendTimeOut
                Return ccp
            Else
                ccp = New ClassAndroidUdpCompany
                With ccp
                    .companyId = companyID
                End With
                comanyHash.Add(companyID, ccp)

                RemoveHandler ccp.NeedSendTimeOut, AddressOf NeedSendTimeOut
                AddHandler ccp.NeedSendTimeOut, AddressOf NeedSendTimeOut

                Return ccp
            End If
            End SyncLock

        Catch ex As Exception
            ' Any exception is logged and the function falls through to return Nothing.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetAndroidUdpComany" & ex.StackTrace)
        End Try
        Return Nothing
    End Function

End Class

''' <summary>
''' 公司信息
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ClassAndroidUdpCompany
    Implements System.Runtime.Serialization.ISerializable


   
    ''' <summary>
    ''' Reads back the same five names GetObjectData writes; renaming a key in one place but not the
    ''' other breaks loading of saved files.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Implement deserialization constructor.
        If (info Is Nothing) Then
            Throw New System.ArgumentNullException("info")
        End If

        With Me
            .companyId = CStr(info.GetValue("companyId", GetType(System.String)))
            ._callIndex = CType(info.GetValue("_callIndex", GetType(System.UInt16)), System.UInt16)
            .callIndexSync = info.GetValue("callIndexSync", GetType(System.Object))
            .callIndexHash = CType(info.GetValue("callIndexHash", GetType(System.Collections.Hashtable)), System.Collections.Hashtable)
            .driverClientHash = CType(info.GetValue("driverClientHash", GetType(System.Collections.Hashtable)), System.Collections.Hashtable)


        End With

    End Sub

   
    <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)> _
    Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        If (info Is Nothing) Then
            Throw New System.ArgumentNullException("info")
        End If

        With Me
            info.AddValue("companyId", .companyId)
            info.AddValue("_callIndex", ._callIndex)
            info.AddValue("callIndexSync", .callIndexSync)
            info.AddValue("callIndexHash", .callIndexHash)
            info.AddValue("driverClientHash", .driverClientHash)


        End With
    End Sub

#Region " Public Member Declarations "

    ' Declare public members here.
    Private companyIDValue As String

    Public Property companyId() As String
        Get
            Return Me.companyIDValue
        End Get
        Set(ByVal Value As String)
            Me.companyIDValue = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Last call index handed out; GetNextCallIndex advances it under callIndexSync.
    ''' </summary>
    Private _callIndex As UInt16 = 0
    Private callIndexSync As Object = New Object()

    ''' <summary>
    ''' Keyed by the boxed UInt16 call index; AddCallHash adds entries and checkTimer_Elapsed
    ''' removes them.
    ''' </summary>
    Private callIndexHash As System.Collections.Hashtable = Hashtable.Synchronized(New Hashtable)
    ''' <summary>
    ''' Keyed by terminal ID, holding only the most recent ClassSendMsg for each terminal.
    ''' </summary>
    Private driverClientHash As Hashtable = Hashtable.Synchronized(New Hashtable)

    <NonSerialized()> _
    Private WithEvents checkTimer As New System.Timers.Timer
    Public Event NeedSendTimeOut(ByVal sender As Object, ByVal cm As ClassAndroidUdpClientCallMsg, ByVal companyID As String)


    Public Sub New()
        With Me
            .companyId = ""
        End With
    End Sub

    ''' <summary>
    ''' 设置乘客的下车时间
    ''' </summary>
    ''' <param name="endDate"></param>
    ''' <param name="callIndex"></param>
    ''' <remarks></remarks>
    Public Sub SetEndDate(ByVal endDate As DateTime, ByVal callIndex As UInt16)
        Dim ccm As ClassAndroidUdpClientCallMsg
        ccm = GetCallHash(callIndex)
        If ccm Is Nothing = False Then
            ccm.endTime = endDate
        Else
            My.Application.Log.WriteEntry(String.Format("SetEndDate: ccm is nothing, callIndex:{0}, companyId:{1}", callIndex, companyId))
        End If

    End Sub

    ''' <summary>
    ''' 设置开始时间
    ''' </summary>
    ''' <param name="startDate"></param>
    ''' <param name="callIndex"></param>
    ''' <remarks></remarks>
    Public Sub SetStartDate(ByVal startDate As DateTime, ByVal callIndex As UInt16)

        Dim ccm As ClassAndroidUdpClientCallMsg
        ccm = GetCallHash(callIndex)
        If ccm Is Nothing = False Then
            ccm.startTime = startDate
            ' Marking the call acknowledged makes checkTimer_Elapsed leave it in place once it
            ' passes 80 seconds.
            ccm.isAcked = EnumTaxiCallAckResult.已应答_成功确认
        End If
    End Sub

    ''' <summary>
    ''' 叫车的流水号，增加并返回
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNextCallIndex() As UInt16
        SyncLock Me.callIndexSync
            ' Wraps before the top of the range. At 65530 the next result is 65531; on the call
            ' after that the counter is reset to 0 and 1 is returned. Results therefore run from 1
            ' to 65531, and 0 is never returned.
            If Me._callIndex > UInt16.MaxValue - 5 Then
                _callIndex = 0
            End If

            Me._callIndex += CType(1, UInt16)

            Return Me._callIndex
        End SyncLock
    End Function


    Public Sub DriversPositionUpdate(ByVal sm As ClassSendMsg)
        ' Terminal IDs of five characters or fewer are rejected and only logged.
        If sm Is Nothing = False AndAlso sm.MyTerminalID.Length > 5 Then
            ' Item assignment adds or overwrites, so a new position replaces the previous one for
            ' the same terminal.
            Me.driverClientHash.Item(sm.MyTerminalID) = sm
        Else
            My.Application.Log.WriteEntry("定位信息为空或终端号长度过短")
        End If
    End Sub

    ''' <summary>
    ''' 获取客户端（司机）定位信息
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCompanyPositionList() As List(Of ClassSendMsg)
        Try
            If driverClientHash Is Nothing Then Return New List(Of ClassSendMsg)


            Dim smlist As New List(Of ClassSendMsg)

            ' Enumerating a synchronized Hashtable is not itself synchronized, so the copy is
            ' taken under SyncRoot to keep DriversPositionUpdate from changing the table during
            ' the loop.
            SyncLock Me.driverClientHash.SyncRoot
                For Each cc As ClassSendMsg In Me.driverClientHash.Values
                    smlist.Add(cc)
                Next
            End SyncLock

            Return smlist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAndroidUdpCompany_ GetCompanyPositionList")
        End Try
        ' Reached only after an exception, in which case the caller gets Nothing rather than an
        ' empty list.
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取空车客户端（司机）定位信息列表
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCompanyLoadOffPositionList() As List(Of ClassSendMsg)
        Try
            If driverClientHash Is Nothing Then
                My.Application.Log.WriteEntry("Me.driverClientHash Is Nothing")
                Return New List(Of ClassSendMsg)
            End If
            Dim smlist As New List(Of ClassSendMsg)
            SyncLock driverClientHash.SyncRoot
                For Each cc As ClassSendMsg In driverClientHash.Values
                    ' Only messages whose IsLoadOn equals EnumLoadOnState.反转 are copied into the
                    ' result.
                    If cc.IsLoadOn = EnumLoadOnState.反转 Then
                        smlist.Add(cc)
                    End If
                Next
            End SyncLock

            Return smlist
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAndroidUdpCompany_ GetCompanyLoadOffPositionList")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 根据经纬度、距离获取SendMsg（司机）信息(空车、有无数据库限制，)
    ''' </summary>
    ''' <param name="lng"></param>
    ''' <param name="lat"></param>
    ''' <param name="distance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSmListByDistance(ByVal lng As Double, ByVal lat As Double, ByVal distance As Double) As List(Of ClassSendMsg)

        Dim smlist As List(Of ClassSendMsg) = Me.GetCompanyLoadOffPositionList
        Dim mpts As MMapPoint()

        mpts = GetDegreeCoordinates(lng, lat, distance, 4)

        ' Filters by a rectangle, not a true distance. Longitude must lie between mpts(0).X and
        ' mpts(2).X, and latitude between mpts(2).Y and mpts(0).Y, so mpts(0) acts as the top-left
        ' corner and mpts(2) as the bottom-right.
        Dim sml As List(Of ClassSendMsg) = (From sm As ClassSendMsg In smlist _
                Where sm.MyRecLongtitude >= mpts(0).X And sm.MyRecLatitude <= mpts(0).Y _
                And sm.MyRecLongtitude <= mpts(2).X And sm.MyRecLatitude >= mpts(2).Y).ToList

        If sml Is Nothing = False Then
            Return sml
        End If

        Return New List(Of ClassSendMsg)

    End Function

    Public Function GetCallHash(ByVal callID As UInt16) As ClassAndroidUdpClientCallMsg
        ' Returns Nothing when no call has that index.
        Return callIndexHash.Item(callID)
    End Function

    Public Sub AddCallHash(ByVal callID As UInt16, ByVal tcm As ClassTaxiCallMsg, ByVal passengerTid As String)
        Try
            Dim ccm As ClassAndroidUdpClientCallMsg = Me.callIndexHash.Item(callID)
            If ccm Is Nothing Then
                ccm = New ClassAndroidUdpClientCallMsg()
                ' An existing entry for the same index is refilled rather than replaced, so a
                ' reused index overwrites the older call's data.
                CopyClassValue(tcm, ccm)
                ccm.passengerTid = passengerTid
                ccm.callID = callID
                Me.callIndexHash.Add(callID, ccm)
            Else
                CopyClassValue(tcm, ccm)
                ccm.passengerTid = passengerTid
                ccm.callID = callID
                Me.callIndexHash.Item(callID) = ccm
            End If
            My.Application.Log.WriteEntry("添加到HASH:" & callID)

            ' Every add starts the 3-second check again, because the timer stops itself when the
            ' table empties.
            checkTimer.Interval = 3000
            checkTimer.Start()

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAndroidUdpCompany_ AddCallHash")
        End Try

    End Sub

    Private Sub checkTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles checkTimer.Elapsed
        Try
            ' Keys are gathered while enumerating under the lock and acted on afterwards, because
            ' changing the Hashtable during For Each would throw.
            Dim tobeRemove As New List(Of UInt16)
            Dim removeAfterSendCall As New List(Of UInt16)
            SyncLock Me.callIndexHash.SyncRoot
                For Each cc As ClassAndroidUdpClientCallMsg In Me.callIndexHash.Values
                    ' A call is only examined once more than 80 seconds have passed since its
                    ' callDate.
                    If DateDiff(DateInterval.Second, cc.callDate, Now()) > 80 Then
                        Select Case cc.isAcked
                            ' Unanswered calls are not removed here. They are marked as timed out
                            ' below, and on the next tick, 3 seconds later, that new state falls
                            ' to Case Else and the entry is removed.
                            Case EnumTaxiCallAckResult.未知_失败
                                tobeRemove.Add(cc.callID)

                                My.Application.Log.WriteEntry(String.Format("检查超时：{0}", cc.ToString))


                            ' Acknowledged and cancelled calls, and calls with the 已进入cdma调度
                            ' state, stay in the table, so the timer keeps ticking while any
                            ' remain.
                            Case EnumTaxiCallAckResult.已应答_成功确认, EnumTaxiCallAckResult.用户取消订单
                                '什么都不做

                            Case EnumTaxiCallAckResult.已进入cdma调度

                            Case Else
                                removeAfterSendCall.Add(cc.callID)
                        End Select

                    End If

                Next
            End SyncLock
            Dim cci As UInt16

            For Each cci In tobeRemove
                Dim cm As ClassAndroidUdpClientCallMsg = Me.callIndexHash(cci)
                If cm Is Nothing = False Then
                    cm.isAcked = EnumTaxiCallAckResult.超时无应答
                    callIndexHash.Item(cci) = cm
                    ' sender is the timer, which the manager passes on unchanged to
                    ' NeedSendTimeOutEvent.
                    RaiseEvent NeedSendTimeOut(sender, cm, companyId)
                End If

            Next

            For Each cci In removeAfterSendCall
                ' Runs outside the SyncLock; each Remove on the synchronized wrapper takes the
                ' lock for that one call.
                Me.callIndexHash.Remove(cci)
            Next

            '检查队列是否为空

            SyncLock Me.callIndexHash.SyncRoot
            If Me.callIndexHash.Count = 0 Then
                Me.checkTimer.Stop()
                My.Application.Log.WriteEntry("checkTimer stop")
            End If
            End SyncLock

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassAndroidUdpCompany_ checkTimer_Elapsed" & ex.StackTrace)
        End Try

    End Sub

   

End Class
End Namespace
