Imports System.Threading

Namespace ZenriRen
''' <summary>
''' Makes the asynchronous sign-in exception query look synchronous to the caller.
''' </summary>
Public Class ClassSignedFailedFiveDataInterfaceManager
    Public Sub New()
    End Sub

    Private WithEvents signedFailedFiveDataInterface As New ClassSignedFailedFiveDataInterface

    ''' <summary>
    ''' 是否收到异步返回的数据
    ''' </summary>
    ''' <remarks></remarks>
    Private hasRecFiveDataResult As Boolean = False

    ''' <summary>
    ''' 暂存的风火返回
    ''' </summary>
    ''' <remarks></remarks>
    Private fdf As New ClassFiveDataAldaNexSignedFailedResult

    Private sp As New AutoResetEvent(False)

    ''' <summary>
    ''' 异常数据
    ''' </summary>
    ''' <param name="oa">工号</param>
    ''' <param name="isInterval">外网还是内网</param>
    ''' <param name="dbStr">连接字符串</param>
    ''' <param name="isTest">是否测试环境</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSignedFailedFiveData(ByVal oa As String, ByVal isInterval As Boolean, ByVal dbStr As String, ByVal isTest As Boolean) As ClassFiveDataAldaNexSignedFailedResult
        Try
            ' Blocks for up to 180 seconds (1000 * 180 ms). With no reply in time, the empty
            ' result made for this request comes back with success False; Nothing only when an exception is caught here.
            signedFailedFiveDataInterface = New ClassSignedFailedFiveDataInterface
            fdf = New ClassFiveDataAldaNexSignedFailedResult
            hasRecFiveDataResult = False
            sp.Reset()
            Call signedFailedFiveDataInterface.GetSignedFailedFiveData(oa, isInterval, dbStr, isTest)
            sp.WaitOne(1000 * 180)
            If (hasRecFiveDataResult = True) Then
                Return fdf
            Else
                fdf.success = False
                Return fdf
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassSignedFailedFiveDataInterfaceManager_GetSignedFailedFiveData")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike the other managers, the raw reply text is not kept. The result is stored before Set
    ''' so the woken caller reads it.
    ''' </summary>
    Private Sub fdf_recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNexSignedFailedResult, ByVal recStr As String) Handles signedFailedFiveDataInterface.recFiveData
        hasRecFiveDataResult = True
        Me.fdf = fdf
        sp.Set()
    End Sub

End Class
End Namespace
