''' <summary>
''' Shows gate settings (communication address and port, local listen port, database address,
''' transmit server IP and port, and database address, port, username and password) in text boxes
''' and exposes each as a property that reads or writes the box text directly. The boxes start
''' disabled on load, and the button switches between locked view and editing. On confirm, SetValue
''' reads every property into a new GateCfg and raises ValueChanged. Integer properties convert the
''' box text when read, so a bad port becomes an exception that the button handler turns into
''' ValueChangedError.
''' </summary>
Public Class UserControlGate

    ''' <summary>
    ''' Raised by SetValue with a new GateCfg filled from every field; sender is whatever object
    ''' SetValue received, which is the button when confirmed from the UI.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As GateCfg)

    ''' <summary>
    ''' Carries the exception message when a numeric box cannot be converted during confirm; no
    ''' GateCfg is raised in that case.
    ''' </summary>
    Public Event ValueChangedError(ByVal sender As Object, ByVal e As String)

#Region "属性"


    Public Property AppCommAddr() As String
        Set(ByVal val As String)
            TextBoxCommAddr.Text = val
        End Set
        Get
            Return TextBoxCommAddr.Text
        End Get
    End Property

    Public Property LabelTextAppCommAddr() As String
        Set(ByVal value As String)
            LabelCommAddr.Text = value
        End Set
        Get
            Return LabelCommAddr.Text
        End Get
    End Property


    Public Property AppCommPort() As Integer
        Set(ByVal val As Integer)
            ' The integer is written back as its decimal text, so the box holds a convertible
            ' value straight after a set.
            TextBoxCommPort.Text = val
        End Set
        Get
            ' The text is converted to Integer implicitly on read: "8080" gives 8080, letters
            ' raise InvalidCastException and a number beyond Integer range raises
            ' OverflowException, which reach any caller outside the button handler.
            Return TextBoxCommPort.Text
        End Get
    End Property

    Public Property LabelAppCommPort() As String
        Set(ByVal value As String)
            LabelCommPort.Text = value
        End Set
        Get
            Return LabelCommPort.Text
        End Get
    End Property

    Public Property AppLocalListenPort() As Integer
        Set(ByVal val As Integer)
            TextBoxLocalPort.Text = val
        End Set
        Get
            ' Converts like AppCommPort, with the same two exceptions on bad text.
            Return TextBoxLocalPort.Text
        End Get
    End Property

    Public Property LabelAppLocalListenPort() As String
        Set(ByVal value As String)
            LabelLocalPort.Text = value
        End Set
        Get
            Return LabelLocalPort.Text
        End Get
    End Property

    Public Property AppDbAddr() As String
        Set(ByVal val As String)
            TextBoxDBAddr.Text = val
        End Set
        Get
            Return TextBoxDBAddr.Text
        End Get
    End Property


    Public Property AppTransMitServerIP() As String
        Set(ByVal val As String)
            TextBoxTransMitServerIP.Text = val
        End Set
        Get
            Return TextBoxTransMitServerIP.Text
        End Get
    End Property

    Public Property AppTransMitServerPort() As Integer
        Set(ByVal val As Integer)
            TextBoxTransMitServerPort.Text = val
        End Set
        Get
            ' Converts like AppCommPort, with the same two exceptions on bad text.
            Return TextBoxTransMitServerPort.Text
        End Get
    End Property

    Public Property LabelAppTransMitServerIP() As String
        Set(ByVal value As String)
            LabelTransMitServerIP.Text = value
        End Set
        Get
            Return LabelTransMitServerIP.Text
        End Get
    End Property

    Public Property LabelAppTransMitServerPort() As String
        Set(ByVal value As String)
            LabelTransMitServerPort.Text = value
        End Set
        Get
            Return LabelTransMitServerPort.Text
        End Get
    End Property

#End Region

    Private Sub ButtonModi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonModi.Click
        With ButtonModi
            ' The caption doubles as the mode flag: 修改 means locked, 确定 means editing. Any other
            ' caption matches neither case, so the click does nothing.
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    ' Unlocks all input boxes so the user can edit before confirming.
                    SetModiState(True)
                Case "确定"
                    ' The caption is reset only after the values are collected, so a bad port
                    ' leaves the button showing 确定 while the fields stay enabled.
                    Try
                        SetValue(sender)
                    Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                        RaiseEvent ValueChangedError(sender, ex.Message)
                        Return
                    End Try
                    .Text = "修改"
                    SetModiState(False)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Switches all ten input boxes together and leaves the labels alone, so captions stay readable
    ''' while locked.
    ''' </summary>
    Public Sub SetModiState(ByVal state As Boolean)
        With Me
            .TextBoxCommAddr.Enabled = state
            .TextBoxCommPort.Enabled = state
            .TextBoxDBAddr.Enabled = state
            .TextBoxLocalPort.Enabled = state
            .TextBoxTransMitServerIP.Enabled = state
            .TextBoxTransMitServerPort.Enabled = state
            .TextBoxDatabasePort.Enabled = state
            .TextBoxDatabasePwd.Enabled = state
            .TextBoxDatabaseUsername.Enabled = state
            .TextBoxDatabaseAddr.Enabled = state
        End With
    End Sub

    Private Sub UserControlGate_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fields start locked, so editing needs a click on the button first.
        SetModiState(False)
    End Sub


    Private Sub UserControlGate_ValueChanged(ByVal sender As Object, ByVal e As GateCfg) Handles Me.ValueChanged

    End Sub

    Public Sub SetValue(ByVal sender As Object)
        ' A new GateCfg is built on each call, so a later confirm does not overwrite an object a
        ' subscriber kept.
        Dim _ret As New GateCfg
        With _ret
            ' Values are read through the properties, so the four Integer fields are converted
            ' here. A failure stops before RaiseEvent, and no partly filled GateCfg is published.
            .appCommAddr = AppCommAddr
            .AppCommPort = AppCommPort
            ' The database address box is stored in the AppDbValue member of GateCfg.
            .AppDbValue = AppDbAddr
            .appLocalListenPort = AppLocalListenPort
            .AppTransMitServerIP = AppTransMitServerIP
            .AppTransMitServerPort = AppTransMitServerPort
            .AppDatabasePort = AppDatabasePort
            .AppDatabasePwd = AppDatabasePwd
            .AppDatabaseUsername = AppDatabaseUsername
            .AppDatabaseAddr = AppDatabaseAddr
        End With
        RaiseEvent ValueChanged(sender, _ret)
    End Sub


    ''' <summary>
    ''' The getter reports only the label's visibility. It matches the box because the setter always
    ''' changes both.
    ''' </summary>
    Public Property TransMitServerIpVisible() As Boolean
        Get
            Return LabelTransMitServerIP.Visible
        End Get
        Set(ByVal value As Boolean)
            LabelTransMitServerIP.Visible = value
            TextBoxTransMitServerIP.Visible = value
        End Set
    End Property

    Public Property TransMitServerPortVisible() As Boolean
        Get
            Return LabelTransMitServerPort.Visible
        End Get
        Set(ByVal value As Boolean)
            LabelTransMitServerPort.Visible = value
            TextBoxTransMitServerPort.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' This writes the same label as LabelAppTransMitServerIP, so setting either property changes
    ''' what the other returns.
    ''' </summary>
    Public Property TransMitServerIpLabel() As String
        Get
            Return LabelTransMitServerIP.Text
        End Get
        Set(ByVal value As String)
            LabelTransMitServerIP.Text = value
        End Set
    End Property

    Public Property TransMitServerPortLabel() As String
        Get
            Return LabelTransMitServerPort.Text
        End Get
        Set(ByVal value As String)
            LabelTransMitServerPort.Text = value
        End Set
    End Property


    Public Property AppDatabasePort() As Integer
        Get
            ' Converts like AppCommPort, with the same two exceptions on bad text.
            Return TextBoxDatabasePort.Text
        End Get
        Set(ByVal value As Integer)
            TextBoxDatabasePort.Text = value
        End Set
    End Property

    Public Property AppDatabasePwd() As String
        Get
            ' The password is returned exactly as typed in the box.
            Return TextBoxDatabasePwd.Text
        End Get
        Set(ByVal value As String)
            TextBoxDatabasePwd.Text = value
        End Set
    End Property

    Public Property AppDatabaseUsername() As String
        Get
            Return TextBoxDatabaseUsername.Text
        End Get
        Set(ByVal value As String)
            TextBoxDatabaseUsername.Text = value
        End Set
    End Property

    Public Property AppDatabaseAddr() As String
        Get
            Return TextBoxDatabaseAddr.Text
        End Get
        Set(ByVal value As String)
            TextBoxDatabaseAddr.Text = value
        End Set
    End Property

End Class
