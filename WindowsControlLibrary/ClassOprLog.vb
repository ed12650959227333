' Holds one operation-log entry or a per-user login count and writes it as comma-joined text, in
' two forms that differ only in how oprDate is rendered.
Option Strict On
Option Explicit On


Public Class ClassOprLog
    Public Property tag As String
    Public Property userName As String
    Public Property oprState As EnumDatabaseOprState
    Public Property centersn As Integer
    Public Property oprDate As Date = New Date
    Public Property oprlog As String = String.Empty
    Public Property oprNum As Integer

    ''' <summary>
    ''' A Nothing userName or tag is written as empty text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return oprDate & "," & oprlog & "," & centersn & "," & oprNum & "," & userName & "," & tag
    End Function

    Public Function ToStringUtc() As String
        Return ConvertDateToUtc(oprDate) & "," & oprlog & "," & centersn & "," & oprNum & "," & userName & "," & tag
    End Function
End Class
