''' <summary>
''' Holds one user's info with a list of vehicles keyed by Vsn. Add and Remove both find a position
''' with IsContainsVehicle, then overwrite, append or delete at that index, so Add never duplicates
''' a Vsn already present. Errors are logged, not thrown. ChangedVehicle is a separate plain data
''' holder.
''' </summary>
Public Class ClassUserVehicle
    Private userInfoValue As New ClassUserInfo
    Public Property UserInfo() As ClassUserInfo
        Get
            Return userInfoValue
        End Get
        Set(ByVal value As ClassUserInfo)
            userInfoValue = value
        End Set
    End Property
    Private vehicleInfoListValue As New List(Of ClassVehicleInfo)
    Public Property VehicleInfoList() As List(Of ClassVehicleInfo)
        Get
            Return vehicleInfoListValue
        End Get
        Set(ByVal value As List(Of ClassVehicleInfo))
            vehicleInfoListValue = value
        End Set
    End Property

    ''' <summary>
    ''' Scans linearly and returns the index of the first vehicle whose Vsn equals v's. It returns
    ''' -1 when nothing matches, or after logging any exception raised during the scan.
    ''' </summary>
    Public Function IsContainsVehicle(ByVal v As ClassVehicleInfo) As Integer
        Try
            Dim i As Integer = 0
            While (i < VehicleInfoList.Count)
                If (VehicleInfoList(i).Vsn = v.Vsn) Then
                    Return i
                End If
                i += 1
            End While
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsVehicle")
        End Try
        Return -1
    End Function
    Public Sub Add(ByVal v As ClassVehicleInfo)
        Try
            Dim i As Integer = IsContainsVehicle(v)
            ' With Vsns [5, 9], adding Vsn 9 finds index 1, so slot 1 is overwritten and the count
            ' stays 2.
            If (i = -1) Then
                VehicleInfoList.Add(v)
            Else
                VehicleInfoList(i) = v
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "uv_add")
        End Try
    End Sub

    Public Sub Remove(ByVal v As ClassVehicleInfo)
        Try
            Dim i As Integer = IsContainsVehicle(v)
            ' Only the first match is removed, and no match leaves the list unchanged.
            If (i <> -1) Then
                VehicleInfoList.RemoveAt(i)
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "uv_remove")
        End Try
    End Sub
End Class

Public Class ChangedVehicle
    Public Property VSN() As Integer
    Public Property CenterSn As Integer
    Public Property Moving As IsMoveIn
    Public Property VNo As String
    Public Property OriCsn As Integer
End Class
