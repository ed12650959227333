''' <summary>
''' 报警声音选择/试听控件：选择 wav 文件（ModuleSoundPlayer.SelectAlertFile）并播放。
''' </summary>
Public Class UserControlSoundPlayer

    ''' <summary>
    ''' Listeners get the name returned by SelectAlertFile, and only when that call returns
    ''' something other than Nothing.
    ''' </summary>
    Public Event SoundFileChanged(ByVal sender As Object, ByVal fileName As String)

    Public Property AlertTitle As String = "选择报警声音"

    Public Property SoundFile() As String
        Get
            ' Reads are trimmed but the setter stores the value as given, so a value set with
            ' surrounding spaces reads back without them.
            Return Trim(Me.TextBoxSoundFile.Text)
        End Get
        Set(ByVal value As String)
            Me.TextBoxSoundFile.Text = value
        End Set
    End Property

    Private Sub ButtonSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelect.Click
        Dim fileName As String = SelectAlertFile(Me.OpenFileDialog1, Me, AlertTitle, Me.TextBoxSoundFile)
        If fileName IsNot Nothing Then
            RaiseEvent SoundFileChanged(Me, fileName)
        End If
    End Sub

    Private Sub ButtonPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPlay.Click
        Try
            ' Background mode returns at once while the sound plays, and a failure thrown by Play
            ' is only logged as a warning.
            My.Computer.Audio.Play(Me.SoundFile, AudioPlayMode.Background)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Warning, "UserControlSoundPlayer_Play")
        End Try
    End Sub
End Class
