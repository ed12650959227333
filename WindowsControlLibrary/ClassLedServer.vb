''' <summary>
''' Represents one LED server connection: its TITCP link, its user info, the terminals (vehicles)
''' assigned to it, and the time of its last event, which starts at creation. Both lookups scan
''' TerminalList in order and return the first match by terminal ID or vehicle number, or Nothing
''' when none matches or the scan throws.
''' </summary>
Public Class ClassLedServer
    Public Property ItcpLed As TITCP
    Public Property UserInfo As New ClassUserInfo
    Public Property TerminalList As New List(Of ClassVehicleInfo)
    Public Function GetTerminalByTid(ByVal tid As String) As ClassVehicleInfo
        Try
            For Each v As ClassVehicleInfo In TerminalList
                If v.TId = tid Then Return v
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalByTid")
        End Try
        Return Nothing
    End Function
    Public Function GetTerminalByVno(ByVal vno As String) As ClassVehicleInfo
        Try
            For Each v As ClassVehicleInfo In TerminalList
                If v.VehicleNO = vno Then Return v
            Next
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "GetTerminalByVno")
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' ClassLedServerManager's timer closes and drops the server once this falls more than five
    ''' minute boundaries behind Now.
    ''' </summary>
    Public Property LastEventTime As DateTime = Now()
End Class
