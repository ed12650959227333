Option Explicit On
Imports System.Timers

Public Class ClassMyTimer
    Inherits Timer
    ''' <summary>
    ''' The interval is in milliseconds, defaults to 1000, and goes to the System.Timers.Timer base;
    ''' the timer is not started here.
    ''' </summary>
    Public Sub New(Optional ByVal interval As Double = 1000)
        MyBase.New(interval)
    End Sub

    Private nameValue As String
    Public Property name() As String
        Get
            Return Me.nameValue
        End Get
        Set(ByVal value As String)
            Me.nameValue = value
        End Set
    End Property

    ''' <summary>
    ''' The tag, flag and transObj properties carry caller state with no logic of their own.
    ''' </summary>
    Private tagValue As Object
    Public Property tag() As Object
        Get
            Return Me.tagValue
        End Get
        Set(ByVal value As Object)
            Me.tagValue = value
        End Set
    End Property

    Private flagValue As Integer
    Public Property flag() As Integer
        Get
            Return Me.flagValue
        End Get
        Set(ByVal value As Integer)
            Me.flagValue = value
        End Set
    End Property

    ''' <summary>
    ''' transObj starts as a new Object, while tag starts as Nothing, so a transObj that was never
    ''' set is still not Nothing.
    ''' </summary>
    Private transObjValue As Object = New Object
    Public Property transObj() As Object
        Get
            Return Me.transObjValue
        End Get
        Set(ByVal value As Object)
            Me.transObjValue = value
        End Set
    End Property
End Class
