' Holds an application result as a message and a success flag.
Namespace MelmeMex
Public Class ClassMelmeMexAppResult
    Public Property msg As String
    Public Property success As Boolean
End Class
End Namespace
