' Login dialog that checks the trimmed user name and password lengths and then calls the
' web-service login method. On success it decodes the returned user record, stores it on the main
' window and on this dialog, and closes with DialogResult True. Cancel closes with False.
Imports WindowsControlLibrary
Partial Public Class login
    Private msClient As New cn.drarerex.www.MainService
    Private jsonHelper As New ClassJSONHelper
    Private Sub ButtonLogin_Click(sender As Object, e As RoutedEventArgs) Handles ButtonLogin.Click
        Try
            Dim username As String = Trim(TextBoxUserName.Text)
            Dim password As String = Trim(TextBoxPwd.Password)
            ' For example, " ab " trims to "ab", length 2, and is rejected before any service
            ' call.
            If Len(username) < 3 Then
                MsgBox("用户名过短", MsgBoxStyle.DefaultButton1 + MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            ElseIf Len(password) < 6 Then
                MsgBox("密码过短", MsgBoxStyle.DefaultButton1 + MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            Else
                ' If the reply array is empty, rst is Nothing, the next line throws, and the catch
                ' below reports a failed login.
                Dim rst As WSPacket = GetWSPacket(msClient.DengLu(username, password, False))
                If rst.ErrorCode = EnumWsResult.成功 Then
                    Dim messages As ClassUserInfo() = New ClassUserInfo(-1) {}
                    ' GResult holds the user array as a string decoded by JsonDeserializerUzip;
                    ' only the first entry is used.
                    messages = jsonHelper.JsonDeserializerUzip(CStr(rst.GResult), messages)
                    If messages.Length > 0 Then ''返回数据包
                        My.Windows.MainWindow.Userinfo = messages(0)
                        Me.Userinfo = messages(0)
                        Me.DialogResult = True
                        Me.Close()
                    Else
                        MsgBox("登陆失败", MsgBoxStyle.DefaultButton1 + MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                    End If
                Else
                    MsgBox("登陆失败", MsgBoxStyle.DefaultButton1 + MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                End If


            End If
        Catch ex As Exception
            ' Exceptions are written to the console and reported to the user, and the dialog
            ' stays open for another try.
            Console.WriteLine(ex.Message)
            MsgBox("登陆失败", MsgBoxStyle.DefaultButton1 + MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        End Try
        
    End Sub
    Private Sub ButtonCancel_Click(sender As Object, e As RoutedEventArgs) Handles ButtonCancel.Click
        ' False tells the opener that no login happened, and Userinfo stays unset.
        Me.DialogResult = False
        Me.Close()
    End Sub
    Public Property Userinfo As ClassUserInfo
End Class
