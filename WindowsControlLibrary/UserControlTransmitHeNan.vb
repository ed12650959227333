''' <summary>
''' Edits a set of database, communication, remote-server and client connection settings and hands
''' them to the host when the user confirms them. On load the boxes are filled from My.Settings and
''' locked. The first click on ButtonModi unlocks them; the second locks them again and raises
''' valueChanged with a CommCfgHeNan built from the properties. Each box's TextChanged handler keeps
''' a backing field in step with the box, trimming text and parsing the numeric boxes to Integer,
''' and the properties read those fields. Property setters write both the field and the box, so the
''' box's handler decides the final stored value.
''' </summary>
Public Class UserControlTransmitHeNan

    ''' <summary>
    ''' Carries the control that started the confirmation (the button, passed on by
    ''' ButtonModi_Click) and the configuration built at that moment.
    ''' </summary>
    Public Delegate Sub valueChangedEventHandler(sender As Object, e As CommCfgHeNan)
    ''' <summary>
    ''' Raised only from SetValue, so hosts hear about changes once per confirmed edit, not on every
    ''' keystroke.
    ''' </summary>
    Public Event valueChanged As valueChangedEventHandler
    
    ''' <summary>
    ''' MD5加密字符串
    ''' </summary>
    Function Md5(s As String) As String
        ' Returns whatever MD5_Calc gives for s, with no processing of its own.
        Return MD5_Calc(s)
    End Function

    Private Sub TextBoxDBPass_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBPass.TextChanged
        ' Any exception while copying the box into its field shows the appError resource text in a
        ' critical message box instead of leaving the UI event; the same pattern is used in every
        ' TextChanged handler below.
        Try
            dbPassValue = Trim(TextBoxDBPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxCommAddr_TextChanged(sender As Object, e As EventArgs) Handles TextBoxCommAddr.TextChanged
        Try
            commAddrValue = Trim(TextBoxCommAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBAddr_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBAddr.TextChanged
        Try
            dbAddrValue = Trim(TextBoxDBAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBUsername_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBUsername.TextChanged
        Try
            dbUsernameValue = Trim(TextBoxDBUsername.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxCommPort_TextChanged(sender As Object, e As EventArgs) Handles TextBoxCommPort.TextChanged
        Try
            ' The Boolean result is ignored, so a blank or half-typed port leaves commPortValue at
            ' 0 until the text parses again.
            Integer.TryParse(Trim(TextBoxCommPort.Text), commPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBPort_TextChanged(sender As Object, e As EventArgs) Handles TextBoxDBPort.TextChanged
        Try
            Integer.TryParse(Trim(TextBoxDBPort.Text), dbPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ButtonModi_Click(sender As Object, e As EventArgs) Handles ButtonModi.Click
        With ButtonModi
            ' The button caption doubles as the edit state: "修改" means locked and "确定" means
            ' editing. A caption matching neither case makes the click do nothing.
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"
                    ' The fields already follow the boxes through the TextChanged handlers, so the
                    ' event gets the values currently on screen before the boxes are locked again.
                    SetValue(sender)
                    SetModiState(False)
            End Select

        End With
        
    End Sub

    Sub SetValue(sender As Object)
        ' A new instance is built on every confirmation, so each raise hands subscribers their own
        ' object.
        Dim cfg As New CommCfgHeNan
        With cfg
            ' Values come from the trimmed or parsed backing fields, e.g. a DB port box holding "
            ' 3306 " arrives as the Integer 3306.
            .CommAddr = CommAddr
            .CommPort = CommPort
            .DBPass = DBPass
            .DBPort = DBPort
            .DBUsername = DBUsername
            .DBAddr = DBAddr
            .RemoteServerIP = RemoteserverIP
            .RemoteServerPort = RemoteServerPort
            .localServerPort = LocalServerPort
            .ConnCode = ConnCode
            .ClientID = ClientID
            .ClientPass = ClientPass

        End With
        RaiseEvent valueChanged(sender, cfg)
    End Sub

    ''' <summary>
    ''' Enables or disables all twelve input boxes together; ButtonModi itself is never disabled
    ''' here, so the user can always switch modes.
    ''' </summary>
    Public Sub SetModiState(state As Boolean)
        TextBoxDBPort.Enabled = state
        TextBoxCommAddr.Enabled = state
        TextBoxCommPort.Enabled = state
        TextBoxDBAddr.Enabled = state
        TextBoxDBPass.Enabled = state
        TextBoxDBUsername.Enabled = state
        TextBoxRemoteServerIP.Enabled = state
        MaskedTextBoxRemoteServerTCP1.Enabled = state
        MaskedTextBoxLocalServerPort.Enabled = state
        TextBoxClientID.Enabled = state
        TextBoxClientPass.Enabled = state
        MaskedTextBoxConnCode.Enabled = state
    End Sub

    Dim connCodeValue As Integer
    ''' <summary>
    ''' The setter writes back to its box, and that box's TextChanged handler stores the parsed
    ''' value in the backing field.
    ''' </summary>
    Property ConnCode() As Integer
        Get
            Return connCodeValue
        End Get

        Set(ByVal value As Integer)
            connCodeValue = value
            ' Relies on implicit Integer-to-String conversion, e.g. 42 becomes "42", which the
            ' box's handler then parses back into connCodeValue.
            MaskedTextBoxConnCode.Text = value
        End Set
    End Property

    Dim clientPassValue As String
    Property ClientPass() As String
        Get
            Return clientPassValue
        End Get

        Set(ByVal value As String)
            clientPassValue = value
            ' The box's TextChanged handler then replaces the field with the trimmed text, e.g. "
            ' abc " ends as "abc". WinForms raises TextChanged only when the text actually
            ' differs, so writing the text the box already shows leaves the untrimmed value in the
            ' field.
            TextBoxClientPass.Text = value
        End Set
    End Property

    Dim clientIDValue As String
    Property ClientID() As String
        Get
            Return clientIDValue
        End Get

        Set(ByVal value As String)
            clientIDValue = value
            TextBoxClientID.Text = value
        End Set
    End Property

    Dim remoteServerIPValue As String
    Property RemoteserverIP() As String
        Get
            Return remoteServerIPValue
        End Get

        Set(ByVal value As String)
            remoteServerIPValue = value
            TextBoxRemoteServerIP.Text = value
        End Set
    End Property

    Dim localServerPortValue As Integer
    Property LocalServerPort() As Integer
        Get
            Return localServerPortValue
        End Get

        Set(ByVal value As Integer)
            localServerPortValue = value
            ' As with the other Integer properties, the number is written as text and re-read by
            ' MaskedTextBoxLocalServerPort's handler.
            MaskedTextBoxLocalServerPort.Text = value
        End Set
    End Property


    Dim RemoteServerPortValue As Integer
    Property RemoteServerPort() As Integer
        Get
            Return RemoteServerPortValue
        End Get

        Set(ByVal value As Integer)
            RemoteServerPortValue = value
            ' The remote server port is shown in MaskedTextBoxRemoteServerTCP1, whose handler
            ' stores it back into RemoteServerPortValue.
            MaskedTextBoxRemoteServerTCP1.Text = value
        End Set
    End Property

    Dim dbPassValue As String
    Property DBPass() As String
        Get
            Return dbPassValue
        End Get
        Set(ByVal value As String)
            dbPassValue = value
            TextBoxDBPass.Text = value
        End Set
    End Property

    Dim dbUsernameValue As String
    Property DBUsername() As String
        Get
            Return dbUsernameValue
        End Get
        Set(ByVal value As String)
            dbUsernameValue = value
            TextBoxDBUsername.Text = value
        End Set
    End Property


    Dim dbPortValue As Integer
    Property DBPort() As Integer
        Get
            Return dbPortValue
        End Get
        Set(ByVal value As Integer)
            dbPortValue = value
            ' For example, 3306 is written as "3306", and TextBoxDBPort_TextChanged parses it back
            ' to 3306.
            TextBoxDBPort.Text = value
        End Set
    End Property


    Dim dbAddrValue As String
    Property DBAddr() As String
        Get
            Return dbAddrValue
        End Get
        Set(ByVal value As String)
            dbAddrValue = value
            TextBoxDBAddr.Text = value
        End Set
    End Property

    Dim commPortValue As Integer
    Property CommPort() As Integer
        Get
            Return commPortValue
        End Get
        Set(ByVal value As Integer)
            commPortValue = value

            TextBoxCommPort.Text = value
        End Set
    End Property

    Dim commAddrValue As String
    Property CommAddr() As String
        Get
            Return commAddrValue
        End Get
        Set(ByVal value As String)
            commAddrValue = value
            TextBoxCommAddr.Text = value
        End Set
    End Property

    Private Sub UserControlTransmitHeNan_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each assignment fires that box's TextChanged handler, which fills the matching backing
        ' field, so the properties hold the saved settings without being set directly. Values a
        ' host assigns through the properties before Load are replaced here.
        TextBoxDBAddr.Text = My.Settings.appDbAddr
        TextBoxDBPass.Text = My.Settings.appDbPass
        TextBoxDBPort.Text = My.Settings.appDbPort
        TextBoxDBUsername.Text = My.Settings.appDbUsername
        TextBoxCommAddr.Text = My.Settings.appCommAddr
        TextBoxCommPort.Text = My.Settings.appCommPort
        TextBoxRemoteServerIP.Text = My.Settings.appRemoteServerIP
        MaskedTextBoxRemoteServerTCP1.Text = My.Settings.appRemoteServerPort
        MaskedTextBoxLocalServerPort.Text = My.Settings.appLocalServerPort
        TextBoxClientPass.Text = My.Settings.appLocalUserPwd
        TextBoxClientID.Text = My.Settings.appLocalUserId
        MaskedTextBoxConnCode.Text = My.Settings.appConnectCode

        ' The control opens read-only; editing starts only through ButtonModi.
        SetModiState(False)
    End Sub

    ''' <summary>
    ''' The Handles clause, not the method name, ties this to TextBoxRemoteServerIP.
    ''' </summary>
    Private Sub TextBoxTransmitServerIP_TextChanged(sender As Object, e As EventArgs) Handles TextBoxRemoteServerIP.TextChanged
        Try
            remoteServerIPValue = Trim(TextBoxRemoteServerIP.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub MaskedTextBoxTransmitServerTCP1_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxRemoteServerTCP1.TextChanged
        Try
            ' Trimmed text is converted to Integer. Text that is not a number stores 0, so the
            ' stored port always follows the box.
            Integer.TryParse(Trim(MaskedTextBoxRemoteServerTCP1.Text), RemoteServerPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this handler serves MaskedTextBoxLocalServerPort and fills
    ''' localServerPortValue.
    ''' </summary>
    Private Sub MaskedTextBoxTransmitServerTCP2_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxLocalServerPort.TextChanged
        Try
            Integer.TryParse(Trim(MaskedTextBoxLocalServerPort.Text), localServerPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxClientID_TextChanged(sender As Object, e As EventArgs) Handles TextBoxClientID.TextChanged
        Try
            ' The client ID is stored trimmed, the same way as the other text fields.
            clientIDValue = Trim(TextBoxClientID.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxClientPass_TextChanged(sender As Object, e As EventArgs) Handles TextBoxClientPass.TextChanged
        Try
            ' Leading and trailing spaces are trimmed from the stored password; the box keeps what
            ' was typed.
            clientPassValue = Trim(TextBoxClientPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub MaskedTextBoxConnCode_TextChanged(sender As Object, e As EventArgs) Handles MaskedTextBoxConnCode.TextChanged
        Try
            ' Same conversion as the port boxes: an empty access code stores 0.
            Integer.TryParse(Trim(MaskedTextBoxConnCode.Text), connCodeValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The body is empty, so the control does no work of its own on confirmation; hosts subscribe
    ''' to valueChanged to receive the configuration.
    ''' </summary>
    Private Sub UserControlTransmitHeNan_valueChanged(sender As Object, e As CommCfgHeNan) Handles Me.valueChanged
        
    End Sub
End Class
