''' <summary>
''' AlertSn and terminalid get no value in the constructor, so they stay 0 and Nothing until FromStr
''' or FromStrShort sets them; in ToString a Nothing terminalid becomes an empty field.
''' </summary>
Public Class ClassPAlert
    Public Property AlertSn As Integer
    Public Property terminalid As String
    Public Property alertContent As String
    Public Property alertSource As String
    Public Property alertPhone As String
    Public Property alertDst As String
    Public Property alertDate As DateTime
    Public Property systemTime As DateTime
    Public Property isRead As Boolean
    Public Property readDate As DateTime
    Public Property other As String

    Public Sub New()
        readDate = New DateTime
        systemTime = New DateTime
        alertDate = New DateTime
        alertContent = String.Empty
        alertDst = String.Empty
        alertPhone = String.Empty
        alertSource = String.Empty

        isRead = False
        other = String.Empty

    End Sub

    ''' <summary>
    ''' Joins eleven fields with commas, in the same order FromStr reads them back, so a round trip
    ''' only lines up while no field text contains a comma.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return alertSource & "," & _
        alertPhone & "," & _
        alertContent & "," & _
        alertDate & "," & _
        alertDst & "," & _
        terminalid & "," & _
        AlertSn & "," & _
        readDate & "," & _
        isRead & "," & _
        other & "," & _
        systemTime

    End Function


    '只有告警时使用. 其他地方不行
    Public Function FromStrShort(recStr As String) As Boolean
        ' A Nothing argument throws here, outside the Try of the array overload, instead of
        ' returning False.
        Return FromStrShort(recStr.Split(","))

    End Function

    Public Function FromStrShort(recStr As String()) As Boolean
        Try
            ' Six entries are the minimum because only the first six positions of ToString's order
            ' are read: source, phone, content, date, destination and terminal id; any later
            ' entries are ignored.
            If recStr.Length < 6 Then
                '太短
                Return False
            End If

            Dim index As Integer = 0

            With Me

                .alertSource = recStr(index) : index += 1
                .alertPhone = recStr(index) : index += 1
                .alertContent = recStr(index) : index += 1
                ' If CDate fails, the three fields above already hold their new values when False
                ' is returned; nothing is rolled back.
                .alertDate = CDate(recStr(index)) : index += 1
                .alertDst = recStr(index) : index += 1
                .terminalid = recStr(index)

            End With
            Return True
        Catch ex As Exception

        End Try

        Return False

    End Function

    Public Function FromStr(recStr As String()) As Boolean
        Try
            If recStr.Length < 10 Then
                '太短
                Return False
            End If

            Dim index As Integer = 0

            With Me
                .alertSource = recStr(index) : index += 1
                .alertPhone = recStr(index) : index += 1
                .alertContent = recStr(index) : index += 1
                .alertDate = CDate(recStr(index)) : index += 1
                .alertDst = recStr(index) : index += 1
                .terminalid = recStr(index) : index += 1
                .AlertSn = CInt(recStr(index)) : index += 1
                .readDate = CDate(recStr(index)) : index += 1
                .isRead = CBool(recStr(index)) : index += 1
                .other = recStr(index) : index += 1
                .systemTime = CDate(recStr(index))
            End With
            Return True

        Catch ex As Exception

        End Try

        Return False

    End Function

End Class
