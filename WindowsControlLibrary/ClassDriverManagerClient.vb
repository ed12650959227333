''' <summary>
''' Keeps an in-memory list of ClassDriver entries in which each DriverID appears at most once. Add
''' inserts a new driver or overwrites the entry with the same DriverID, and Remove finds its target
''' by DriverID. Both rely on IsContainsCDByDriverID for the lookup. Other lookups scan the same
''' list by vehicle serial number or by IC card. Exceptions are written to the application log and
''' swallowed, so callers receive Nothing, -1 or no change instead of an error.
''' </summary>
Public Class ClassDriverManagerClient
    Public Sub New()

    End Sub
    ''' <summary>
    ''' GetCDList returns this same list object, so a caller that edits the returned list changes
    ''' the stored drivers directly and bypasses Add's DriverID check.
    ''' </summary>
    Private cdriverList As New List(Of ClassDriver)
    Public Function GetCDList() As List(Of ClassDriver)
        Return Me.cdriverList
    End Function
    ''' <summary>
    ''' Delegates to IsContainsCD. The result is a new list, empty when no driver has that
    ''' VehicleSN.
    ''' </summary>
    Public Function GetDriverByVehicleSN(ByVal vsn As Integer) As List(Of ClassDriver)
        Return Me.IsContainsCD(vsn)
    End Function


    ''' <summary>
    ''' 清空列表
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        Me.cdriverList.Clear()
    End Sub
    Public Function GetDriverByDriverCard(ByVal DriverICCard As String) As ClassDriver
        Try
            ' Only the argument is trimmed, so a stored card number with surrounding spaces never
            ' matches. The first match is returned, or Nothing.
            DriverICCard = Trim(DriverICCard)
            For Each cd As ClassDriver In Me.cdriverList
                If cd.DriverICCard = DriverICCard Then
                    Return cd
                End If
            Next
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetDriverByDriverCard")
        End Try
        Return Nothing
    End Function
    Public Sub Remove(ByVal cd As ClassDriver)
        Dim tmpIndex As Integer = 0
        Try
            ' The match is by DriverID, not by object reference, so a different instance with the
            ' same DriverID still removes the stored entry. An absent driver is a no-op.
            tmpIndex = Me.IsContainsCDByDriverID(cd, Me.cdriverList)
            If tmpIndex <> -1 Then
                Me.cdriverList.Remove(Me.cdriverList(tmpIndex))
            End If
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "CdlistRemove")
        End Try
    End Sub
    ''' <summary>
    ''' 增加时要处理同一司机变更车辆、终端的情况，司机ID必须唯一
    ''' </summary>
    ''' <param name="cd"></param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal cd As ClassDriver)
        Dim tmpIndex As Integer = 0
        Try
            '1、传入参数检查
            If cd.VehicleSN = -1 Then
                Exit Sub
            End If
            If cd.DriverID = -1 Then
                Exit Sub
            End If
            '2、检查是已经存在，返回在tmplist中的索引
            tmpIndex = Me.IsContainsCDByDriverID(cd, Me.cdriverList)
            '3、添加或替换
            If tmpIndex = -1 Then
                Me.cdriverList.Add(cd)
            Else
                ' Replacement keeps the list position. Example: driver 7 is stored at index 2 with
                ' vehicle 10. Adding driver 7 with vehicle 12 overwrites index 2, so
                ' GetDriverByVehicleSN(10) no longer returns that driver.
                Me.cdriverList(tmpIndex) = cd
            End If

        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "cdlistadd")
        End Try
    End Sub
    Public Function IsContainsCD(ByVal vsn As Integer) As List(Of ClassDriver)
        Try
            Dim cdList As New List(Of ClassDriver)
            Dim tmpIndex As Integer
            tmpIndex = 0
            For Each cd As ClassDriver In Me.cdriverList
                If cd.VehicleSN = vsn Then
                    cdList.Add(cd)
                End If
                tmpIndex += 1
            Next
            Return cdList
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsCD")
        End Try
        ' Reached only when the scan throws, so Nothing signals an error, unlike an empty list.
        Return Nothing
    End Function
    ''' <summary>
    ''' 检查是否已经存在cd，存在则返回 tmpList中index,否则返回-1
    ''' </summary>
    ''' <param name="cd"></param>
    ''' <param name="tmpList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsContainsCDByDriverID(ByVal cd As ClassDriver, ByVal tmpList As List(Of ClassDriver)) As Integer
        Try
            Dim tmpIndex = 0
            ' The scan works on any list passed in and returns the first index whose DriverID
            ' matches. The result is -1 when there is no match or an exception occurs.
            For Each c As ClassDriver In tmpList
                If c.DriverID = cd.DriverID Then
                    Return tmpIndex
                End If
                tmpIndex += 1
            Next
        Catch ex As System.Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "IsContainsCD")
        End Try

        Return -1
    End Function
End Class
