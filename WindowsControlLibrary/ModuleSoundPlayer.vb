''' <summary>
''' Lets a sound player control pick a WAV alert file through a file dialog, copying the chosen path
''' into a text box.
''' </summary>
Module ModuleSoundPlayer
    Public Function SelectAlertFile(ByRef openFileDialog As OpenFileDialog, ByRef f As UserControlSoundPlayer,
                                    ByVal alertTitle As String, ByVal displayTextBox As TextBox) As String
        With openFileDialog
            .Title = alertTitle
            .Filter = "*.wav|*.wav"
            .FileName = ""
            .DefaultExt = "wav"
            .InitialDirectory = Application.StartupPath
            If .ShowDialog(f) = DialogResult.OK Then
                displayTextBox.Text = .FileName
                Return .FileName
            End If
        End With
        ' Cancelling or closing the dialog returns Nothing and leaves the text box unchanged.
        Return Nothing
    End Function
End Module
