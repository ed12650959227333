Public Class ClassZipCode
    Public Property memo As String
    Public Property zip As String
    Public Property regionName As String
    Public Property cityCode As String
    Public Property cityName As String
    Public Property provinceCode As String
    Public Property provinceName As String
    Public Property sn As Integer

    Public Overrides Function ToString() As String
        With Me
            If Me Is Nothing Then
                Return "nothing"
            End If

            Return .provinceName & "," & .cityName & "," & .regionName & "," & .zip & "," & .memo

        End With

    End Function
End Class
