' Holds one client login record read from the ClientEvent table and renders it as comma-joined
' text.
Option Strict On
Option Explicit On

Public Class ClassClientEventLog
    Public Property IsOnLine As Boolean
    Public Property LogoutTime As Date
    Public Property LoginTime As Date
    Public Property ClientPort As Integer
    Public Property ClientIP As String
    Public Property ClientUserName As String
    Public Property SN As Integer
    Public Property centersn As Integer


    ''' <summary>
    ''' Fields are written in the order center, IP, port, user, online flag, login time, logout
    ''' time; SN is left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        With Me
            Return .centersn & "," & .ClientIP & "," & .ClientPort & "," & .ClientUserName _
            & "," & .IsOnLine & "," & .LoginTime & "," & .LogoutTime
        End With
    End Function
End Class
