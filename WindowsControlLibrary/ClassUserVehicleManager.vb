''' <summary>
''' Keeps a list of user-vehicle entries, each identified by the CenterSN of its UserInfo, so that
''' no two entries share a CenterSN when entries come in through Add. Add and the vehicle add and
''' remove methods first find an entry by CenterSN, then change it or hand the vehicle to that
''' entry's own Add or Remove. Errors are written to the application log as critical and then
''' dropped, so callers see no exception. Lookups give Nothing when no entry matches.
''' </summary>
Public Class ClassUserVehicleManager
    ''' <summary>
    ''' Backing list for UvList. It starts empty, and the UvList setter can replace it with a
    ''' caller's list.
    ''' </summary>
    Private uvListValue As List(Of ClassUserVehicle)
    Public Sub New()
        uvListValue = New List(Of ClassUserVehicle)
    End Sub
    Public Property UvList() As List(Of ClassUserVehicle)
        Set(ByVal value As List(Of ClassUserVehicle))
            uvListValue = value
        End Set
        Get
            Return uvListValue
        End Get
    End Property

    Public Sub Clear()
        UvList.Clear()
    End Sub

    Public Sub Add(ByVal uv As ClassUserVehicle)
        Try

            ' Looks for a match by CenterSN only, so a new entry whose CenterSN is already present
            ' is merged and never added twice.
            Dim existUV As ClassUserVehicle = Me.IsContainsUserinfo(uv.UserInfo)
            If existUV Is Nothing Then
                UvList.Add(uv)
            Else
                ' The existing entry keeps its vehicles and only its UserInfo is replaced. If
                ' CenterSN 5 already has two vehicles, adding another CenterSN 5 entry leaves the
                ' count at one entry with two vehicles.
                existUV.UserInfo = uv.UserInfo
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, _
                                           "ClassUserVehicleManager_Add")
        End Try
    End Sub


    Public Sub AddVehicleInUV(ByVal subCsn As Integer, ByVal v As ClassVehicleInfo)
        Try
            ' If no entry has this CenterSN, the vehicle is dropped silently.
            Dim existUV As ClassUserVehicle = Me.IsContainsCsn(subCsn)
            If Not existUV Is Nothing Then
                existUV.Add(v)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, _
                                           "AddVehicleInUV")

        End Try
    End Sub
    Public Function IsContainsCsn(ByVal csn As Integer) As ClassUserVehicle
        Try
            Dim u As Integer = 0
            Do While u < UvList.Count
                ' Returns the first entry whose CenterSN matches.
                If UvList.Item(u).UserInfo.CenterSN = csn Then
                    Return UvList.Item(u)
                End If
                u = u + 1
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, _
                                           "IsContainsCsn")
        End Try

        ' Reached both when nothing matches and after a logged exception.
        Return Nothing
    End Function
    Public Sub Remove(ByVal uv As ClassUserInfo)
        Try

            Dim existUV As ClassUserVehicle = Me.IsContainsUserinfo(uv)
            If Not existUV Is Nothing Then
                UvList.Remove(existUV)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, _
                                           "ClassUserVehicleManager_Remove")

        End Try

    End Sub
    'Remove vehicle from uservehicle vehicle list
    Public Sub Remove(ByVal csn As Integer, ByVal v As ClassVehicleInfo)
        Try
            ' A temporary UserInfo holding only CenterSN is enough, because IsContainsUserinfo
            ' compares nothing else.
            Dim uitem As New ClassUserInfo
            uitem.CenterSN = csn
            Dim existUV As ClassUserVehicle = Me.IsContainsUserinfo(uitem)
            If Not existUV Is Nothing Then
                ' IndexOf returns the same entry that was just found, so the vehicle is removed
                ' from that entry's own list.
                Dim index As Integer = UvList.IndexOf(existUV)
                UvList.Item(index).Remove(v)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, _
                                           "ClassUserVehicleManager_Remove")

        End Try
    End Sub

    Public Function IsContainsUserinfo(ByVal ui As ClassUserInfo) As ClassUserVehicle
        Try
            Dim u As Integer = 0
            Do While u < UvList.Count

                ' Matching uses only CenterSN, not the other UserInfo fields.
                If UvList.Item(u).UserInfo.CenterSN = ui.CenterSN Then
                    Return UvList.Item(u)
                End If
                u = u + 1
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, _
                                           "IsContainsUserinfo")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Performs the same CenterSN lookup as IsContainsCsn.
    ''' </summary>
    Public Function GetTVUserSelected(ByVal csn As Integer) As ClassUserVehicle
        Try
            Dim u As Integer = 0
            Do While u < UvList.Count
                If csn = UvList.Item(u).UserInfo.CenterSN Then
                    Return UvList.Item(u)
                End If
                u = u + 1
            Loop
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, _
                                           "GetTVUserSelected")
        End Try

        Return Nothing
    End Function

    Public Function GetUserInfoList() As List(Of ClassUserInfo)
        Try
            Dim uil As New List(Of ClassUserInfo)
            Dim i As Integer = 0
            Do While i < UvList.Count
                ' Adds the entries' own UserInfo objects in list order.
                uil.Add(UvList.Item(i).UserInfo)
                i = i + 1
            Loop

            Return uil
        Catch ex As Exception
            ' Unlike the other methods, this one does not log the exception. It returns Nothing
            ' instead of a partial list.
            Return Nothing
        End Try
    End Function

    Public Function GetVehicleInfoList() As List(Of ClassVehicleInfo)
        Dim vil As New List(Of ClassVehicleInfo)
        For Each uv As ClassUserVehicle In UvList
            For Each v As ClassVehicleInfo In uv.VehicleInfoList
                ' Removes duplicates by Vsn and keeps the first one seen. Vehicles with Vsn 1 and
                ' 2 under one user and 2 and 3 under another give 1, 2, 3.
                If Not IsContainsVehicle(v, vil) Then
                    vil.Add(v)
                End If
            Next
        Next

        Return vil
    End Function

    Public Function IsContainsVehicle(ByVal v As ClassVehicleInfo, ByVal vl As List(Of ClassVehicleInfo)) As Boolean
        Try
            Dim i As Integer = 0
            Do While i < vl.Count
                ' Two vehicles are treated as the same if their Vsn matches, whatever their other
                ' fields.
                If vl.Item(i).Vsn = v.Vsn Then
                    Return True
                End If
                i = i + 1
            Loop
        Catch ex As Exception
        End Try
        ' Also reached when an exception is dropped, so a failure reads as not found.
        Return False
    End Function

End Class
