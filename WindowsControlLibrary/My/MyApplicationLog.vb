Namespace My
    ''' <summary>
    ''' My.Application is one object per thread, each with its own "FileLog" listener. Under Mono a
    ''' FileLogTraceListener keeps its file open and a second one on the same file throws "Sharing
    ''' violation", so every instance writes through one shared, locked listener instead.
    ''' </summary>
    Partial Friend Class MyApplication
        Private Shared sharedFileLog As Logging.FileLogTraceListener
        Private Shared ReadOnly sharedFileLogLock As New Object

        Public Sub New()
            MyBase.New()
            With Me.Log.TraceSource.Listeners
                Dim own = TryCast(.Item("FileLog"), Logging.FileLogTraceListener)
                If own IsNot Nothing Then
                    SyncLock sharedFileLogLock
                        If sharedFileLog Is Nothing Then sharedFileLog = own
                    End SyncLock
                    If own IsNot sharedFileLog Then
                        .Remove(own)
                        .Add(sharedFileLog)
                    End If
                End If
            End With
        End Sub
    End Class
End Namespace
