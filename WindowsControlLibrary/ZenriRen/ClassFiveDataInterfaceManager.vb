' Turns an event-based request into a blocking call. GetFiveData creates a fresh
' ClassFiveDataInterface and an empty result, clears the received flag, resets the AutoResetEvent,
' starts the request and waits on the event. fdf_recFiveData stores the reply object and its raw
' text, sets the flag and signals the event. The flag, result, text and event are the state shared
' between the waiting caller and the handler.
Imports System.Threading

Namespace ZenriRen
Public Class ClassFiveDataInterfaceManager
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Because the field is WithEvents, assigning a new instance in GetFiveData moves the Handles
    ''' binding to that instance, so replies from instances made by earlier calls no longer reach
    ''' this class.
    ''' </summary>
    Private WithEvents fdfInterface As New ClassFiveDataInterface

    ''' <summary>
    ''' 是否收到异步返回的数据
    ''' </summary>
    ''' <remarks></remarks>
    Private hasRecFiveDataResult As Boolean = False

    ''' <summary>
    ''' 暂存的风火返回
    ''' </summary>
    ''' <remarks></remarks>
    Private fdf As New ClassFiveDataAldaNex

    Private sp As New AutoResetEvent(False)

    Private recStrValue As String
    ''' <summary>
    ''' Not cleared per call, so after a timeout it still holds the text of the previous reply.
    ''' </summary>
    Public Property recStr As String
        Set(value As String)
            recStrValue = value
        End Set
        Get
            Return recStrValue
        End Get
    End Property

    Public Function GetFiveData(ByVal DocNum As String, ByVal isInterval As Boolean, ByVal dbStr As String, ByVal isTest As Boolean) As ClassFiveDataAldaNex
        Try
            fdfInterface = New ClassFiveDataInterface
            fdf = New ClassFiveDataAldaNex
            hasRecFiveDataResult = False
            ' Clears any signal left by a reply that arrived after an earlier wait had ended, so
            ' the wait below does not return at once.
            sp.Reset()
            Call fdfInterface.GetFiveData(DocNum, isInterval, dbStr, isTest)
            ' The wait's return value is ignored; the received flag alone decides the outcome.
            sp.WaitOne(1000 * 180)
            If (hasRecFiveDataResult = True) Then
                Return fdf
            Else
                ' When no reply arrived in time, the empty result made for this request is returned
                ' with success forced to False.
                fdf.success = False
                Return fdf
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDataInterfaceManager_GetFiveData")
        End Try
        ' Reached only when an exception is caught above.
        Return Nothing
    End Function
   
    Private Sub fdf_recFiveData(ByVal o As Object, ByVal fdf As ClassFiveDataAldaNex, ByVal recStr As String) Handles fdfInterface.recFiveData
        hasRecFiveDataResult = True
        Me.fdf = fdf
        Me.recStr = recStr
        ' The flag and data are written before Set, so the released caller sees them.
        sp.Set()
    End Sub

End Class
End Namespace
