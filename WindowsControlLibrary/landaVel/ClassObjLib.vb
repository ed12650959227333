' Holds one object record and converts it to and from a nine-field comma-separated line. ToString
' writes the fields in the same order that FromStr reads them back.
Namespace landaVel
Public Class ClassObjLib

#Region "成员定义"
    Public Property Sn As Integer
    Public Property CreateDate As Date
    Public Property Memo As String
    Public Property UpLevelId As Integer
    Public Property Types As Integer
    Public Property ObjName As String
    Public Property ObjCode As String
    Public Property ObjLatinName As String
    Public Property LocalLevel As Integer

#End Region

#Region "地址交换函数"

    Public Overrides Function ToString() As String

        With Me
            Return .CreateDate.ToString & "," & .Memo & "," & .Sn & "," & .Types & "," & .ObjName & "," & .LocalLevel & "," & .ObjCode & "," & .ObjLatinName & "," & .UpLevelId
        End With

    End Function

    ''' <summary>
    ''' Values are converted implicitly from text. A non-numeric Sn or an unparsable date throws, is
    ''' swallowed, and returns False with earlier fields already changed. A comma inside Memo or a
    ''' name shifts every later field, and fields after the ninth are ignored.
    ''' </summary>
    Public Function FromStr(ByVal str As String) As Boolean
        Try
            Dim sl() As String = str.Split(",")
            If sl.Length < 9 Then Return False

            Dim i As Integer = 0
            With Me
                .CreateDate = sl(i) : i += 1
                .Memo = sl(i) : i += 1
                .Sn = sl(i) : i += 1
                .Types = sl(i) : i += 1
                .ObjName = sl(i) : i += 1
                .LocalLevel = sl(i) : i += 1
                .ObjCode = sl(i) : i += 1
                .ObjLatinName = sl(i) : i += 1
                .UpLevelId = sl(i)
            End With

            Return True

        Catch ex As Exception

        End Try
        Return False
    End Function


#End Region

End Class
End Namespace
