''' <summary>
''' Settings panel whose public properties mirror its text boxes. Each setter writes its box, and
''' each box's TextChanged handler stores the trimmed text, so the two stay in step.
''' </summary>
Public Class UserControlTransmit
    ''' <summary>
    ''' The constructor only builds the designer controls. The boxes and their backing fields are
    ''' filled later, when the Load handler writes the saved settings into the boxes.
    ''' </summary>
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub
    '定义事件(一定要定义事件哟，不然不会触发的哟)
    Public Event valueChanged(ByVal sender As Object, ByVal e As CommCfgFuJian)

    ''' <summary>
    ''' Returns whatever digest string ModuleMd5.MD5_Calc produces for the given text. It passes the
    ''' input straight through with no trimming or checks of its own.
    ''' </summary>
    Public Function Md5(ByVal s As String) As String
        Return ModuleMd5.MD5_Calc(s)
    End Function

    '一下都是在状态改变的时候同步到属性中
    Private Sub TextBoxDBPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBPass.TextChanged
        ' Trim removes blanks around the typed text, so "  secret " is stored as "secret". Both
        ' DBPass and the snapshot built by SetValue therefore carry the trimmed form. On an
        ' exception, the resource error message is shown and the field keeps its previous value.
        Try
            '修改相应的属性
            dbPassValue = Trim(Me.TextBoxDBPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxCommAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCommAddr.TextChanged
        ' Follows the same pattern as the password handler: the trimmed box text becomes
        ' commAddrValue, which the CommAddr getter and SetValue read.
        Try
            '修改相应的属性
            commAddrValue = Trim(Me.TextBoxCommAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBAddr_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBAddr.TextChanged
        Try
            '修改相应的属性
            dbAddrValue = Trim(Me.TextBoxDBAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub TextBoxDBUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBUsername.TextChanged
        Try
            '修改相应的属性
            dbUsernameValue = Trim(Me.TextBoxDBUsername.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub TextBoxCommPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxCommPort.TextChanged
        ' Text that is not a number stores 0, so the stored port always follows the box. The
        ' other port handlers behave the same way.
        Try
            '修改相应的属性
            Integer.TryParse(Trim(Me.TextBoxCommPort.Text), commPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' For example, "  3306 " trims to "3306" and stores 3306, while "33a" stores 0, as the port
    ''' handler above describes.
    ''' </summary>
    Private Sub TextBoxDBPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDBPort.TextChanged
        Try
            '修改相应的属性
            Integer.TryParse(Trim(Me.TextBoxDBPort.Text), dbPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub


    ''' <summary>
    ''' The button caption is the only record of the mode. "修改" means the boxes are locked, and "确定"
    ''' means editing is in progress. The first click unlocks the boxes, and the second publishes
    ''' the values and locks them again. A caption other than these two makes the click do nothing.
    ''' </summary>
    Private Sub ButtonModi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonModi.Click
        With ButtonModi
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"
                    ' SetValue runs before the boxes are disabled. It passes the button itself as
                    ' the event sender, so listeners of valueChanged see the click's source.
                    Call SetValue(sender)
                    SetModiState(False)
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Builds the snapshot through the getters, which return the backing fields. Strings are
    ''' therefore the trimmed box texts, and ports are the last parsed numbers, with 0 for text that
    ''' did not parse. Each call creates a new CommCfgFuJian, so every raise hands listeners a
    ''' separate object. Because the method is public, a host can publish the current values without
    ''' clicking the button.
    ''' </summary>
    Public Sub SetValue(ByVal sender As Object)

        '新建一个封装的数据类
        Dim cc As New CommCfgFuJian
        With cc
            .CommAddr = Me.CommAddr
            .CommPort = Me.CommPort
            .DBPass = Me.DBPass
            .DBPort = Me.DBPort
            .DBUsername = Me.DBUsername
            .DBAddr = Me.DBAddr
            .TransmitServerIP = Me.TransmitserverIP
            .transmitServerTcp1 = Me.TransmitServerTcp1
            .TransMitserverTcp2 = Me.TransmitserverTcp2
            .ClientID = Me.ClientID
            .ClientPass = Me.ClientPass
        End With
        '事件应该是我手动触发的,因为我是如此的渴望
        RaiseEvent valueChanged(sender, cc)
    End Sub


    ''' <summary>
    ''' Switches eleven input boxes together. ButtonModi is not touched, so it stays clickable to
    ''' leave edit mode. Load calls this with False, so the panel starts read-only.
    ''' </summary>
    Public Sub SetModiState(ByVal state As Boolean)
        Me.TextBoxDBPort.Enabled = state
        Me.TextBoxCommAddr.Enabled = state
        Me.TextBoxCommPort.Enabled = state
        Me.TextBoxDBAddr.Enabled = state
        Me.TextBoxDBPass.Enabled = state
        Me.TextBoxDBUsername.Enabled = state
        '新添加的  针对转发服务器的配置
        Me.TextBoxTransmitServerIP.Enabled = state
        Me.MaskedTextBoxTransmitServerTCP1.Enabled = state
        Me.MaskedTextBoxTransmitServerTCP2.Enabled = state
        Me.TextBoxClientID.Enabled = state
        Me.TextBoxClientPass.Enabled = state
    End Sub

    Private clientPassValue As String
    Public Property ClientPass() As String
        Get
            Return clientPassValue
        End Get
        Set(ByVal value As String)
            clientPassValue = value
            ' A TextBox raises TextChanged only when its text actually changes. If value equals
            ' the current box text, the handler does not run and the field keeps value untrimmed.
            ' For example, assigning " x " when the box already shows " x " leaves " x " in the
            ' field.
            Me.TextBoxClientPass.Text = value
        End Set
    End Property

    Private clientIDValue As String
    Public Property ClientID() As String
        Get
            Return clientIDValue
        End Get
        Set(ByVal value As String)
            clientIDValue = value
            ' Same order as the other string setters: the field is assigned first, then the box.
            ' The handler's trimmed result, when it runs, overwrites the field.
            Me.TextBoxClientID.Text = value
        End Set
    End Property

    Private transmitserverIPValue As String
    Public Property TransmitserverIP() As String
        Get
            Return transmitserverIPValue
        End Get
        Set(ByVal value As String)
            transmitserverIPValue = value
            ' The transmit-server address follows the same rule, so TransmitserverIP returns the
            ' trimmed text after the box changes.
            Me.TextBoxTransmitServerIP.Text = value
        End Set
    End Property

    Private transmitserverTcp2Value As Integer
    Public Property TransmitserverTcp2() As Integer
        Get
            Return transmitserverTcp2Value
        End Get
        Set(ByVal value As Integer)
            transmitserverTcp2Value = value
            ' CStr writes the number into the masked box. Its TextChanged handler then parses the
            ' box text back into transmitserverTcp2Value, so the field ends up holding whatever
            ' the box text parses to.
            Me.MaskedTextBoxTransmitServerTCP2.Text = CStr(value)
        End Set
    End Property

    Private transmitServerTcp1Value As Integer
    Public Property TransmitServerTcp1() As Integer
        Get
            Return transmitServerTcp1Value
        End Get
        Set(ByVal value As Integer)
            transmitServerTcp1Value = value
            ' Same round trip as TransmitserverTcp2: the field is set, then overwritten by the
            ' parse of the masked box text.
            Me.MaskedTextBoxTransmitServerTCP1.Text = CStr(value)
        End Set
    End Property

    Private dbPassValue As String
    Public Property DBPass() As String
        Get
            Return dbPassValue
        End Get
        Set(ByVal value As String)
            ' Setting the box raises TextBoxDBPass_TextChanged, which stores the trimmed text in
            ' the backing field. Example: " ab " stores " ab ", then the handler stores "ab". The
            ' box keeps the text as given. The other string properties behave the same way.
            dbPassValue = value
            Me.TextBoxDBPass.Text = value
        End Set
    End Property
    Private dbUsernameValue As String
    Public Property DBUsername() As String
        Get
            Return dbUsernameValue
        End Get
        Set(ByVal value As String)
            dbUsernameValue = value
            Me.TextBoxDBUsername.Text = value
        End Set
    End Property

    Private dbPortValue As Integer
    Public Property DBPort() As Integer
        Get
            Return Me.dbPortValue
        End Get
        Set(ByVal value As Integer)
            ' For a plain TextBox the round trip returns the same number. For example, 1433 writes
            ' "1433" and parses back to 1433, and -1 writes "-1" and parses back to -1.
            dbPortValue = value
            Me.TextBoxDBPort.Text = CStr(value)
        End Set
    End Property
    Private dbAddrValue As String
    Public Property DBAddr() As String
        Get
            Return Me.dbAddrValue
        End Get
        Set(ByVal value As String)
            dbAddrValue = value
            Me.TextBoxDBAddr.Text = value
        End Set
    End Property

    Private commPortValue As Integer
    Public Property CommPort() As Integer
        Get
            Return Me.commPortValue
        End Get
        Set(ByVal value As Integer)
            commPortValue = value
            ' The same round trip keeps commPortValue equal to the number shown in
            ' TextBoxCommPort.
            Me.TextBoxCommPort.Text = CStr(value)
        End Set
    End Property
    Private commAddrValue As String
    Public Property CommAddr() As String
        Get
            Return Me.commAddrValue
        End Get
        Set(ByVal value As String)
            commAddrValue = value
            Me.TextBoxCommAddr.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Load writes straight into the boxes rather than through the properties. Each change raises
    ''' the matching TextChanged handler, which fills the backing fields, so the properties read the
    ''' saved settings once Load has run. Until then, and unless a setter runs first, the getters
    ''' return Nothing or 0.
    ''' </summary>
    Private Sub UserControlTransmit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '填充控件列表
        Me.TextBoxDBAddr.Text = My.Settings.appDbAddr

        Me.TextBoxDBPass.Text = My.Settings.appDbPass

        ' Integer settings go through CStr and are parsed back by the port handler. For example, a
        ' stored 1433 becomes "1433" in the box and 1433 in dbPortValue.
        Me.TextBoxDBPort.Text = CStr(My.Settings.appDbPort)

        Me.TextBoxDBUsername.Text = My.Settings.appDbUsername

        Me.TextBoxCommAddr.Text = My.Settings.appCommAddr

        Me.TextBoxCommPort.Text = CStr(My.Settings.appCommPort)

        Me.TextBoxTransmitServerIP.Text = My.Settings.appTransMitServerIP
        ' The two masked boxes receive their ports the same way. Their handlers parse the
        ' resulting masked text into the two transmit-port fields.
        Me.MaskedTextBoxTransmitServerTCP1.Text = CStr(My.Settings.appTransMitServerPort)
        Me.MaskedTextBoxTransmitServerTCP2.Text = CStr(My.Settings.appTransMitServerPort2)

        Me.TextBoxClientPass.Text = My.Settings.appClientPass
        Me.TextBoxClientID.Text = My.Settings.appClientID
        '隐藏文本编辑框
        SetModiState(False)
    End Sub
    ''' <summary>
    ''' Stores the trimmed address, so a value set with surrounding spaces reads back without them
    ''' after the box changes.
    ''' </summary>
    Private Sub TextBoxTransmitServerIP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxTransmitServerIP.TextChanged
        Try
            '修改相应的属性
            transmitserverIPValue = Trim(Me.TextBoxTransmitServerIP.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    Private Sub MaskedTextBoxTransmitServerTCP1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTransmitServerTCP1.TextChanged
        ' The mask admits at most five digits, so the parsed value lies between 0 and 99999 and
        ' cannot overflow.
        Try
            '修改相应的属性
            Integer.TryParse(Trim(Me.MaskedTextBoxTransmitServerTCP1.Text), transmitServerTcp1Value)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the second masked box into transmitserverTcp2Value. A failed parse stores 0, as with
    ''' the other port handlers.
    ''' </summary>
    Private Sub MaskedTextBoxTransmitServerTCP2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaskedTextBoxTransmitServerTCP2.TextChanged
        Try
            '修改相应的属性
            Integer.TryParse(Trim(Me.MaskedTextBoxTransmitServerTCP2.Text), transmitserverTcp2Value)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' The client ID is trimmed like the other strings before SetValue copies it into the snapshot.
    ''' </summary>
    Private Sub TextBoxClientID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxClientID.TextChanged
        Try
            '修改相应的属性
            clientIDValue = Trim(Me.TextBoxClientID.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' The client password is trimmed the same way. An empty box stores "", not Nothing.
    ''' </summary>
    Private Sub TextBoxClientPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxClientPass.TextChanged
        Try
            '修改相应的属性
            clientPassValue = Trim(Me.TextBoxClientPass.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub UserControlTransmit_valueChanged(ByVal sender As Object, ByVal e As CommCfgFuJian) Handles Me.valueChanged

    End Sub
    Private HeaderTextValue As String
    ''' <summary>
    ''' Only this setter updates the group box caption. Nothing reads the caption back, so changing
    ''' GroupBoxMain.Text elsewhere leaves HeaderText unchanged.
    ''' </summary>
    Public Property HeaderText() As String
        Get
            Return HeaderTextValue
        End Get
        Set(ByVal value As String)
            HeaderTextValue = value
            Me.GroupBoxMain.Text = value
        End Set
    End Property
End Class
