''' <summary>
''' Edits a set of gateway connection settings (communication address and port, local listen port,
''' database address, transmit server IP and port, and database server address, port, user name and
''' password) and saves them to My.Settings. Each text box's TextChanged handler trims the text and
''' assigns a matching property, whose setter stores the value, saves My.Settings at once, raises
''' ValueChangedError if saving fails, and writes the value back into the box. Load lays out the
''' label and box rows, fills the boxes from My.Settings, which runs the setters through
''' TextChanged, and locks the boxes. ButtonModi unlocks them; on confirm, SetValue raises
''' ValueChanged with a GateCfgGB snapshot of all ten properties. The visibility properties hide
''' groups of rows, and the layout in Load only counts rows that are visible then.
''' </summary>
Public Class UserControlGateGB

    ''' <summary>
    ''' Raised only by SetValue, with whatever sender SetValue was given; on confirm that is
    ''' ButtonModi.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As GateCfgGB) 'Change值时传递Sender以及值
    ''' <summary>
    ''' Raised by every setter when assigning or saving My.Settings throws; the sender is a new
    ''' empty Object, and the text is the exception message with a fixed suffix.
    ''' </summary>
    Public Event ValueChangedError(ByVal sender As Object, ByVal e As String)
#Region "事件"

    ''' <summary>
    ''' There is no Try here because a string assignment needs no conversion; the setter already
    ''' catches failures to save settings.
    ''' </summary>
    Private Sub TextBoxCommAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCommAddr.TextChanged
        Me.AppCommAddr = Trim(Me.TextBoxCommAddr.Text)
    End Sub

    Public Property AppCommAddr() As String
        Get
            Return Me.appCommAddrValue
        End Get
        Set(ByVal value As String)
            ' The field is set before saving, so the getter returns the new value even when saving
            ' fails.
            Me.appCommAddrValue = value
            Try
                My.Settings.appCommAddr = Trim(value)
                ' Settings are saved on every change, so each keystroke persists at once, long
                ' before ButtonModi confirms.
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            ' The handler passes trimmed text, so a box holding " host " is rewritten to "host".
            ' That raises TextChanged once more with identical text, and the setter writes back
            ' the same string, which ends the cycle.
            Me.TextBoxCommAddr.Text = value
        End Set
    End Property
    Private appCommAddrValue As String
    '================================================================
    Private Sub TextBoxCommPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCommPort.TextChanged
        Try
            ' The Integer property converts the trimmed text. Text like "8080" becomes 8080, while
            ' an empty box or "80a" throws. The empty Catch swallows that, so the stored value and
            ' settings keep the last number that converted.
            Me.AppCommPort = Trim(Me.TextBoxCommPort.Text)
        Catch ex As Exception
        End Try
    End Sub
    Public Property AppCommPort() As Integer
        Get
            Return Me.appCommPortValue
        End Get
        Set(ByVal value As Integer)
            Me.appCommPortValue = value
            Try
                ' Trim turns the Integer into its string form, so 8080 is saved as "8080".
                My.Settings.appCommPort = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            ' Writing the number back normalizes the box, for example " 0080" becomes "80".
            Me.TextBoxCommPort.Text = value
        End Set
    End Property
    Private appCommPortValue As Integer
    '================================================================
    Private Sub TextBoxLocalPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxLocalPort.TextChanged
        Try
            ' Same conversion rule as AppCommPort: text that does not convert to Integer leaves
            ' the previous listen port in place.
            Me.AppLocalListenPort = Trim(Me.TextBoxLocalPort.Text)
        Catch ex As Exception
        End Try
    End Sub
    Public Property AppLocalListenPort() As Integer
        Get
            Return Me.appLocalListenPortValue
        End Get
        Set(ByVal value As Integer)
            Me.appLocalListenPortValue = value
            Try
                My.Settings.appLocalListenPort = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            Me.TextBoxLocalPort.Text = value
        End Set
    End Property
    Private appLocalListenPortValue As Integer
    '================================================================
    Private Sub TextBoxDBAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBAddr.TextChanged
        ' Whitespace-only text is trimmed to an empty string and saved as such.
        Me.AppDbAddr = Trim(Me.TextBoxDBAddr.Text)
    End Sub
    Public Property AppDbAddr() As String
        Get
            Return Me.appDbAddrValue
        End Get
        Set(ByVal value As String)
            Me.appDbAddrValue = value
            Try
                My.Settings.appDbAddr = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            Me.TextBoxDBAddr.Text = value
        End Set
    End Property
    Private appDbAddrValue As String
    '================================================================
    Private Sub TextBoxTransMitServerIP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTransMitServerIP.TextChanged
        Me.AppTransMitServerIP = Trim(Me.TextBoxTransMitServerIP.Text)
    End Sub
    Public Property AppTransMitServerIP() As String
        Get
            Return Me.appTransMitServerIPValue
        End Get
        Set(ByVal value As String)
            Me.appTransMitServerIPValue = value
            Try
                My.Settings.appTransMitServerIP = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            Me.TextBoxTransMitServerIP.Text = value
        End Set
    End Property
    Private appTransMitServerIPValue As String
    '================================================================
    Private Sub TextBoxTransMitServerPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTransMitServerPort.TextChanged
        Try
            ' Same conversion rule as AppCommPort: a failed conversion leaves the previous port
            ' unchanged.
            Me.AppTransMitServerPort = Trim(Me.TextBoxTransMitServerPort.Text)
        Catch ex As Exception
        End Try
    End Sub
    Public Property AppTransMitServerPort() As Integer
        Get
            Return Me.appTransMitServerPortValue
        End Get
        Set(ByVal value As Integer)
            Me.appTransMitServerPortValue = value
            Try
                My.Settings.appTransMitServerPort = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            Me.TextBoxTransMitServerPort.Text = value
        End Set
    End Property
    Private appTransMitServerPortValue As Integer
#End Region
    ''' <summary>
    ''' The button caption doubles as the edit state: "修改" means the boxes are locked, and "确定"
    ''' means they are open for editing.
    ''' </summary>
    Private Sub ButtonModi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonModi.Click
        With Me.ButtonModi
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    ' Only unlocks the boxes; values typed from here on are saved immediately by
                    ' the setters.
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"
                    ' Publishes the current values before the boxes are locked again; the button
                    ' is passed on as sender.
                    SetValue(sender)
                    SetModiState(False)
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Enables or disables all ten input boxes together. It does not touch ButtonModi's caption, so
    ''' callers that change the state directly leave the caption-based toggle as it was.
    ''' </summary>
    Public Sub SetModiState(ByVal state As Boolean)
        Me.TextBoxCommAddr.Enabled = state
        Me.TextBoxCommPort.Enabled = state
        Me.TextBoxDBAddr.Enabled = state
        Me.TextBoxLocalPort.Enabled = state
        Me.TextBoxTransMitServerIP.Enabled = state
        Me.TextBoxTransMitServerPort.Enabled = state

        Me.MaskedTextBoxDatabaseServerPort.Enabled = state
        Me.TextBoxDatabasePass.Enabled = state
        Me.TextBoxDatabaseServerAddr.Enabled = state
        Me.TextBoxDatabaseUsername.Enabled = state
    End Sub
    ''' <summary>
    ''' i counts laid-out rows that are visible; each call below advances it only for a visible
    ''' label, so hidden rows do not leave gaps.
    ''' </summary>
    Private Sub UserControlGateGB_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer = 0
        LocationLabelAndTextBox(Me.LabelCommAddr, Me.TextBoxCommAddr, i)
        LocationLabelAndTextBox(Me.LabelCommPort, Me.TextBoxCommPort, i)
        LocationLabelAndTextBox(Me.LabelLocalPort, Me.TextBoxLocalPort, i)
        LocationLabelAndTextBox(Me.LabelDBAddr, Me.TextBoxDBAddr, i)
        LocationLabelAndTextBox(Me.LabelTransMitServerIP, Me.TextBoxTransMitServerIP, i)
        LocationLabelAndTextBox(Me.LabelTransMitServerPort, Me.TextBoxTransMitServerPort, i)
        LocationLabelAndTextBox(Me.LabelDataBaseServer, Me.TextBoxDatabaseServerAddr, i)
        LocationLabelAndTextBox(Me.LabelDatabaseServerPort, Me.MaskedTextBoxDatabaseServerPort, i)
        LocationLabelAndTextBox(Me.LabelDatabaseUserName, Me.TextBoxDatabaseUsername, i)
        LocationLabelAndTextBox(Me.LabelDatabasePass, Me.TextBoxDatabasePass, i)
        With Me.ButtonModi
            ' Right-aligns the button 10 pixels inside the group box's right edge.
            .Left = Me.GroupBoxCfg.Right - .Width - 10
            ' Places the button on the row after the last visible one; with all ten rows visible,
            ' i is 10 and the top is 20 + 10 * 26 = 280.
            .Top = 20 + i * 26
        End With
        ' Filling the boxes raises TextChanged, which runs the setters, so the backing fields are
        ' loaded from settings and the settings are saved again.
        Me.TextBoxCommAddr.Text = My.Settings.appCommAddr
        Me.TextBoxTransMitServerIP.Text = My.Settings.appTransMitServerIP
        Me.TextBoxTransMitServerPort.Text = My.Settings.appTransMitServerPort
        Me.TextBoxCommPort.Text = My.Settings.appCommPort
        Me.TextBoxLocalPort.Text = My.Settings.appLocalListenPort
        Me.TextBoxDBAddr.Text = My.Settings.appDbAddr

        ' Set after the text boxes, so the database server fields load last; numeric settings are
        ' converted to text by assignment.
        Me.MaskedTextBoxDatabaseServerPort.Text = My.Settings.appDatabaseServerPort
        Me.TextBoxDatabasePass.Text = My.Settings.appDatabaseServerPass
        Me.TextBoxDatabaseServerAddr.Text = My.Settings.appDatabaseServerAddr
        Me.TextBoxDatabaseUsername.Text = My.Settings.appDatabaseServerUsername
        ' Locks the boxes after loading, matching the "修改" caption that the toggle expects.
        SetModiState(False)
    End Sub
    ''' <summary>
    ''' Places one row at row index i: the label sits at x = 5, and the box sits 100 pixels to its
    ''' right and 3 pixels higher to line up the text. For i = 2 the label top is 20 + 2 * 26 = 72
    ''' and the box top is 69.
    ''' </summary>
    Public Sub LocationLabelAndTextBox(ByVal lbl As Label, ByVal txtBox As TextBox, ByRef i As Integer)
        Try
            With lbl
                .Left = 5
                .Top = 20 + i * 26
                txtBox.Left = .Location.X + 100
                txtBox.Top = .Top - 3
                ' A hidden label still receives the current position, but i is not advanced, so
                ' the next row takes the same slot.
                If .Visible = True Then
                    i = i + 1
                End If
            End With
        Catch ex As Exception
            ' Layout errors are only logged, so the caller keeps the same i and continues with the
            ' next row.
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "LocationLabelAndTextBox")
        End Try

    End Sub
    ''' <summary>
    ''' Same layout as the TextBox overload, for the masked database port box.
    ''' </summary>
    Public Sub LocationLabelAndTextBox(ByVal lbl As Label, ByVal txtBox As MaskedTextBox, ByRef i As Integer)
        Try
            With lbl
                .Left = 5
                .Top = 20 + i * 26
                txtBox.Left = .Location.X + 100
                txtBox.Top = .Top - 3
                If .Visible = True Then
                    i = i + 1
                End If
            End With
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "LocationLabelAndTextBox")
        End Try

    End Sub

    ''' <summary>
    ''' Copies the ten current property values, not the box texts, so a port box holding
    ''' unconvertible text contributes its last valid number.
    ''' </summary>
    Public Sub SetValue(ByVal sender As Object)
        Dim ss As New GateCfgGB
        With ss
            .appCommAddr = Me.AppCommAddr
            .AppCommPort = Me.AppCommPort
            .appDbAddr = Me.AppDbAddr
            .appLocalListenPort = Me.AppLocalListenPort
            .AppTransMitServerIP = Me.AppTransMitServerIP
            .AppTransMitServerPort = Me.AppTransMitServerPort
            .appDatabaseServerAddr = Me.AppDatabaseServerAddr
            .appDatabaseServerPass = Me.AppDatabaseServerPass
            .appDatabaseServerPort = Me.AppDatabaseServerPort
            .appDatabaseServerUsername = Me.APPDatabaseServerUsername
        End With
        ' Handlers receive a fresh GateCfgGB on each confirm.
        RaiseEvent ValueChanged(sender, ss)
    End Sub
    Private Sub UserControlGateGB_ValueChanged(ByVal sender As Object, ByVal e As GateCfgGB) Handles Me.ValueChanged
    End Sub

    ''' <summary>
    ''' Shows or hides the four database server rows together. The getter returns the last assigned
    ''' value rather than reading the controls, and the rows are only repacked by the layout in
    ''' Load.
    ''' </summary>
    Public Property DatabaseServerVisible() As Boolean
        Get
            Return databaseServerVisibleValue
        End Get
        Set(ByVal value As Boolean)
            databaseServerVisibleValue = value
            Me.LabelDataBaseServer.Visible = value
            Me.TextBoxDatabaseServerAddr.Visible = value
            Me.LabelDatabaseServerPort.Visible = value
            Me.MaskedTextBoxDatabaseServerPort.Visible = value
            Me.LabelDatabaseUserName.Visible = value
            Me.TextBoxDatabaseUsername.Visible = value
            Me.LabelDatabasePass.Visible = value
            Me.TextBoxDatabasePass.Visible = value
        End Set
    End Property
    Private databaseServerVisibleValue As Boolean

    ''' <summary>
    ''' Shows or hides only the database address row.
    ''' </summary>
    Public Property DBServerVisible() As Boolean
        Get
            Return dbServerVisibleValue
        End Get
        Set(ByVal value As Boolean)
            dbServerVisibleValue = value
            Me.LabelDBAddr.Visible = value
            Me.TextBoxDBAddr.Visible = value
        End Set
    End Property
    Private dbServerVisibleValue As Boolean
    ''' <summary>
    ''' Hides the communication address and port rows as a pair.
    ''' </summary>
    Public Property CommServerVisible() As Boolean
        Get
            Return commServerVisibleValue
        End Get
        Set(ByVal value As Boolean)
            commServerVisibleValue = value
            Me.LabelCommAddr.Visible = value
            Me.TextBoxCommPort.Visible = value
            Me.LabelCommPort.Visible = value
            Me.TextBoxCommAddr.Visible = value
        End Set
    End Property
    Private commServerVisibleValue As Boolean

    ''' <summary>
    ''' Shows or hides only the transmit server IP row; set it before Load so that the layout skips
    ''' the row.
    ''' </summary>
    Public Property TransMitServerIpVisible() As Boolean
        Get
            Return Me.transMitServerIpVisibleValue
        End Get
        Set(ByVal value As Boolean)
            Me.transMitServerIpVisibleValue = value
            Me.LabelTransMitServerIP.Visible = value
            Me.TextBoxTransMitServerIP.Visible = value
        End Set
    End Property
    Private transMitServerIpVisibleValue As Boolean
    ''' <summary>
    ''' Same pattern for the transmit server port row.
    ''' </summary>
    Public Property TransMitServerPortVisible() As Boolean
        Get
            Return Me.transMitServerPortVisibleValue
        End Get
        Set(ByVal value As Boolean)
            Me.transMitServerPortVisibleValue = value
            Me.LabelTransMitServerPort.Visible = value
            Me.TextBoxTransMitServerPort.Visible = value
        End Set
    End Property
    Private transMitServerPortVisibleValue As Boolean

    ''' <summary>
    ''' Replaces the caption of the transmit server IP label; the getter returns only what was
    ''' assigned here, not the designer caption.
    ''' </summary>
    Public Property TransMitServerIpLabel() As String
        Get
            Return Me.TransMitServerIplabelValue
        End Get
        Set(ByVal value As String)
            Me.TransMitServerIplabelValue = value
            Me.LabelTransMitServerIP.Text = value
        End Set
    End Property
    Private TransMitServerIplabelValue As String
    Public Property TransMitServerPortLabel() As String
        Get
            Return Me.TransMitServerPortLabelValue
        End Get
        Set(ByVal value As String)
            Me.TransMitServerPortLabelValue = value
            Me.LabelTransMitServerPort.Text = value
        End Set
    End Property
    Private TransMitServerPortLabelValue As String
    '================================================================
    Private Sub TextBoxDatabaseServerAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDatabaseServerAddr.TextChanged
        Try
            ' The Try has no effect on the string conversion; the setter catches failures to save
            ' settings itself.
            Me.AppDatabaseServerAddr = Trim(Me.TextBoxDatabaseServerAddr.Text)
        Catch ex As Exception
        End Try
    End Sub
    Public Property AppDatabaseServerAddr() As String
        Get
            Return Me.AppDatabaseServerAddrValue
        End Get
        Set(ByVal value As String)
            Me.AppDatabaseServerAddrValue = value
            Try
                My.Settings.appDatabaseServerAddr = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            Me.TextBoxDatabaseServerAddr.Text = value
        End Set
    End Property
    Private AppDatabaseServerAddrValue As String
    '================================================================
    Private Sub MaskedTextBoxDatabaseServerPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskedTextBoxDatabaseServerPort.TextChanged
        Try
            ' The masked box's text must convert to Integer; otherwise the previous database port
            ' is kept.
            Me.AppDatabaseServerPort = Trim(Me.MaskedTextBoxDatabaseServerPort.Text)
        Catch ex As Exception
        End Try
    End Sub
    Public Property AppDatabaseServerPort() As Integer
        Get
            Return Me.AppDatabaseServerPortValue
        End Get
        Set(ByVal value As Integer)
            Me.AppDatabaseServerPortValue = value
            Try
                My.Settings.appDatabaseServerPort = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            Me.MaskedTextBoxDatabaseServerPort.Text = value
        End Set
    End Property
    Private AppDatabaseServerPortValue As Integer
    Private Sub TextBoxDatabaseUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDatabaseUsername.TextChanged
        Try
            ' The user name is trimmed before it is stored, saved and written back.
            Me.APPDatabaseServerUsername = Trim(Me.TextBoxDatabaseUsername.Text)
        Catch ex As Exception
        End Try
    End Sub
    Public Property APPDatabaseServerUsername() As String
        Get
            Return Me.AppDatabaseServerUsernameValue
        End Get
        Set(ByVal value As String)
            Me.AppDatabaseServerUsernameValue = value
            Try
                My.Settings.appDatabaseServerUsername = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            Me.TextBoxDatabaseUsername.Text = value
        End Set
    End Property
    Private AppDatabaseServerUsernameValue As String
    '================================================================
    Private Sub TextBoxDatabasePass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDatabasePass.TextChanged
        Try
            ' Leading and trailing spaces in the password are dropped, both in settings and in the
            ' box.
            Me.AppDatabaseServerPass = Trim(Me.TextBoxDatabasePass.Text)
        Catch ex As Exception
        End Try
    End Sub
    Public Property AppDatabaseServerPass() As String
        Get
            Return Me.AppDatabaseServerPassValue
        End Get
        Set(ByVal value As String)
            Me.AppDatabaseServerPassValue = value
            Try
                My.Settings.appDatabaseServerPass = Trim(value)
                My.Settings.Save()
            Catch ex As Exception
                RaiseEvent ValueChangedError(New Object, ex.Message & "网关配置")
            End Try
            Me.TextBoxDatabasePass.Text = value
        End Set
    End Property
    Private AppDatabaseServerPassValue As String

    Private Sub GroupBoxCfg_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBoxCfg.Enter

    End Sub
End Class
