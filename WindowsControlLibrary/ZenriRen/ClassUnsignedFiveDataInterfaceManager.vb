' Wraps the event-based ClassUnsignedFiveDataInterface request in a blocking call.
' GetUnsignedFiveData creates a fresh interface and an empty result, clears the received flag,
' resets the AutoResetEvent, starts the request with the document number and waits.
' fdf_recFiveData stores the reply object and its raw text, sets the flag and signals the event.
Imports System.Threading

Namespace ZenriRen
Public Class ClassUnsignedFiveDataInterfaceManager
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Because the field is WithEvents, reassigning it in GetUnsignedFiveData moves the handler to
    ''' the new instance, so replies from instances made by earlier calls are no longer received.
    ''' </summary>
    Private WithEvents unsignedFiveDataInterface As New ClassUnsignedFiveDataInterface

    ''' <summary>
    ''' 是否收到异步返回的数据
    ''' </summary>
    ''' <remarks></remarks>
    Private hasRecFiveDataResult As Boolean = False

    ''' <summary>
    ''' 暂存的风火返回
    ''' </summary>
    ''' <remarks></remarks>
    Private fdf As New ClassFiveDataAldaNexUnsigned

    Private sp As New AutoResetEvent(False)

    Private recStrValue As String
    ''' <summary>
    ''' Holds the raw text of the last reply received; GetUnsignedFiveData does not clear it, so
    ''' after a timeout it keeps the older text.
    ''' </summary>
    Public Property recStr As String
        Set(value As String)
            recStrValue = value
        End Set
        Get
            Return recStrValue
        End Get
    End Property

    Public Function GetUnsignedFiveData(ByVal oa As String, ByVal isInterval As Boolean, ByVal dbStr As String, ByVal docNumber As String, ByVal isTest As Boolean) As ClassFiveDataAldaNexUnsigned
        Try
            ' Blocks the calling thread for up to 180 seconds (1000 * 180 ms). On timeout the
            ' empty result made for this request is returned with success False; Nothing only if an exception is caught
            ' here.
            unsignedFiveDataInterface = New ClassUnsignedFiveDataInterface
            fdf = New ClassFiveDataAldaNexUnsigned
            hasRecFiveDataResult = False
            ' Drops any signal left by a reply that arrived after an earlier wait had expired.
            sp.Reset()
            Call unsignedFiveDataInterface.GetUnsignedFiveData(oa, isInterval, dbStr, docNumber, isTest)
            sp.WaitOne(1000 * 180)
            ' The flag, not the wait's return value, decides the outcome.
            If (hasRecFiveDataResult = True) Then
                Return fdf
            Else
                fdf.success = False
                Return fdf
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataUnsignedInterfaceManager_GetUnsignedFiveData")
        End Try
        Return Nothing
    End Function

    Private Sub fdf_recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNexUnsigned, ByVal recStr As String) Handles unsignedFiveDataInterface.recFiveData
        hasRecFiveDataResult = True
        Me.fdf = fdf
        Me.recStr = recStr
        ' Set comes last, so the released caller sees the flag and data already stored.
        sp.Set()
    End Sub

End Class
End Namespace
