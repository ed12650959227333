''' <summary>
''' Edits database and device connection parameters, keeping a trimmed copy of each text box in a
''' backing field behind a public property. On load the boxes are filled from application settings,
''' and their TextChanged handlers then fill the fields before the boxes are locked. Setting a
''' property writes both the field and its box, while typing writes only the field. The edit button
''' switches between editing and confirming, and confirming packs the current property values into a
''' new CommCfg and raises valueChanged with it.
''' </summary>
Public Class UserControlComm
    ''' <summary>
    ''' Carries a snapshot of all six values, and the sender is whatever object SetValue was given.
    ''' </summary>
    Event valueChanged(ByVal sender As Object, ByVal e As CommCfg)

    'DBPass属性设置
    Private Sub TextBoxDBPass_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDBPass.TextChanged
        Try
            ' The trimmed text goes to the backing field only, so the box keeps what was typed
            ' and the caret stays where it is.
            dbPassValue = Trim(TextBoxDBPass.Text)
        Catch ex As Exception
            ' Failures are only reported in a critical message box and not rethrown, so the field
            ' keeps its earlier value.
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    'CommAddr属性设置
    Private Sub TextBoxCommAddr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCommAddr.TextChanged
        Try
            commAddrValue = Trim(TextBoxCommAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    'DBAddr属性设置
    Private Sub TextBoxDBAddr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDBAddr.TextChanged
        Try
            dbAddrValue = Trim(TextBoxDBAddr.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    'DBUsername属性设置
    Private Sub TextBoxDBUsername_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDBUsername.TextChanged
        Try
            dbUsernameValue = Trim(TextBoxDBUsername.Text)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    'CommPort属性设置
    Private Sub TextBoxCommPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxCommPort.TextChanged
        Try
            ' The trimmed text is converted to Integer here. Text that is not a number stores 0
            ' so the stored port always follows the box.
            Integer.TryParse(Trim(TextBoxCommPort.Text), commPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub
    'DBPort属性设置
    Private Sub TextBoxDBPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDBPort.TextChanged
        Try
            ' This parses the same way as the device port, so text such as "33 06" or an empty box
            ' leaves 0 in the field.
            Integer.TryParse(Trim(TextBoxDBPort.Text), dbPortValue)
        Catch ex As Exception
            MsgBox(My.Resources.appError, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ButtonModi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonModi.Click
        With ButtonModi
            ' The button caption itself holds the edit state, and a caption other than these two
            ' makes the click do nothing.
            Select Case .Text
                Case "修改"
                    .Text = "确定"
                    SetModiState(True)
                Case "确定"
                    .Text = "修改"
                    'raise value changed event
                    SetValue(sender)
                    ' Locking happens after the event is raised, so handlers still see the boxes
                    ' enabled.
                    SetModiState(False)
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Reads through the property getters, so the snapshot holds the trimmed or parsed field values
    ''' rather than raw box text; being public, it lets callers raise valueChanged without the
    ''' button.
    ''' </summary>
    Public Sub SetValue(ByVal sender As Object)
        Dim vc As New CommCfg
        With vc
            .CommAddr = CommAddr
            .CommPort = CommPort
            .DBPass = DBPass
            .DBPort = DBPort
            .DBUsername = DBUsername
            .DBAddr = DBAddr
        End With
        RaiseEvent valueChanged(sender, vc)
    End Sub
    ''' <summary>
    ''' Only the six text boxes are toggled; the edit button is not touched.
    ''' </summary>
    Public Sub SetModiState(ByVal state As Boolean)
        TextBoxDBPort.Enabled = state
        TextBoxCommAddr.Enabled = state
        TextBoxCommPort.Enabled = state
        TextBoxDBAddr.Enabled = state
        TextBoxDBPass.Enabled = state
        TextBoxDBUsername.Enabled = state
    End Sub
    '数据访问权限控制
#Region "数据访问权限控制"

    Dim dbPassValue As String
    Public Property DBPass() As String
        Get
            Return dbPassValue
        End Get
        Set(ByVal value As String)
            dbPassValue = value
            ' When the new text differs from the box, its TextChanged handler runs next and
            ' overwrites the field with the trimmed text, so setting " db " leaves "db" stored.
            TextBoxDBPass.Text = value
        End Set
    End Property

    Dim dbUsernameValue As String
    Public Property DBUsername() As String
        Get
            Return dbUsernameValue
        End Get
        Set(ByVal value As String)
            dbUsernameValue = value
            TextBoxDBUsername.Text = value
        End Set
    End Property

    Dim dbPortValue As Integer
    Public Property DBPort() As Integer
        Get
            Return dbPortValue
        End Get
        Set(ByVal value As Integer)
            dbPortValue = value
            ' The Integer becomes its decimal text, for example 3306 gives "3306", which the
            ' TextChanged handler parses back to 3306.
            TextBoxDBPort.Text = value
        End Set
    End Property

    Dim dbAddrValue As String
    Public Property DBAddr() As String
        Get
            Return dbAddrValue
        End Get
        Set(ByVal value As String)
            dbAddrValue = value
            TextBoxDBAddr.Text = value
        End Set
    End Property

#End Region
    '设备参数的界面控制
#Region "设备参数控制"

    Dim commPortValue As Integer
    Public Property CommPort() As Integer
        Get
            Return commPortValue
        End Get
        Set(ByVal value As Integer)
            commPortValue = value
            TextBoxCommPort.Text = value

        End Set
    End Property

    Dim commAddrValue As String
    Public Property CommAddr() As String
        Get
            Return commAddrValue
        End Get
        Set(ByVal value As String)
            commAddrValue = value
            TextBoxCommAddr.Text = value
        End Set
    End Property

#End Region

    Private Sub UserControlComm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Assigning the boxes rather than the properties fills the fields through the TextChanged
        ' handlers, so settings text is trimmed and ports are parsed like typed input.
        TextBoxDBAddr.Text = My.Settings.appDbAddr
        TextBoxDBPass.Text = My.Settings.appDbPass
        TextBoxDBPort.Text = My.Settings.appDbPort
        TextBoxDBUsername.Text = My.Settings.appDbUsername

        TextBoxCommAddr.Text = My.Settings.appCommAddr
        TextBoxCommPort.Text = My.Settings.appCommPort

        ' The boxes start locked until the edit button is clicked.
        SetModiState(False)
    End Sub

    Private Sub UserControlComm_valueChanged(sender As Object, e As CommCfg) Handles Me.valueChanged

    End Sub
End Class
