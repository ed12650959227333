<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlGateGB
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBoxCfg = New WindowsControlLibrary.MyControls.YGroupBox
        Me.TextBoxDatabasePass = New System.Windows.Forms.TextBox
        Me.LabelDatabasePass = New System.Windows.Forms.Label
        Me.TextBoxDatabaseUsername = New System.Windows.Forms.TextBox
        Me.LabelDatabaseUserName = New System.Windows.Forms.Label
        Me.MaskedTextBoxDatabaseServerPort = New System.Windows.Forms.MaskedTextBox
        Me.LabelDatabaseServerPort = New System.Windows.Forms.Label
        Me.TextBoxDatabaseServerAddr = New System.Windows.Forms.TextBox
        Me.LabelDataBaseServer = New System.Windows.Forms.Label
        Me.TextBoxTransMitServerPort = New System.Windows.Forms.MaskedTextBox
        Me.TextBoxLocalPort = New System.Windows.Forms.MaskedTextBox
        Me.TextBoxCommPort = New System.Windows.Forms.MaskedTextBox
        Me.ButtonModi = New System.Windows.Forms.Button
        Me.LabelTransMitServerPort = New System.Windows.Forms.Label
        Me.TextBoxTransMitServerIP = New System.Windows.Forms.TextBox
        Me.LabelTransMitServerIP = New System.Windows.Forms.Label
        Me.TextBoxDBAddr = New System.Windows.Forms.TextBox
        Me.LabelDBAddr = New System.Windows.Forms.Label
        Me.LabelLocalPort = New System.Windows.Forms.Label
        Me.LabelCommPort = New System.Windows.Forms.Label
        Me.TextBoxCommAddr = New System.Windows.Forms.TextBox
        Me.LabelCommAddr = New System.Windows.Forms.Label
        Me.GroupBoxCfg.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxCfg
        '
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxDatabasePass)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDatabasePass)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxDatabaseUsername)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDatabaseUserName)
        Me.GroupBoxCfg.Controls.Add(Me.MaskedTextBoxDatabaseServerPort)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDatabaseServerPort)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxDatabaseServerAddr)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDataBaseServer)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxTransMitServerPort)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxLocalPort)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxCommPort)
        Me.GroupBoxCfg.Controls.Add(Me.ButtonModi)
        Me.GroupBoxCfg.Controls.Add(Me.LabelTransMitServerPort)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxTransMitServerIP)
        Me.GroupBoxCfg.Controls.Add(Me.LabelTransMitServerIP)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxDBAddr)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDBAddr)
        Me.GroupBoxCfg.Controls.Add(Me.LabelLocalPort)
        Me.GroupBoxCfg.Controls.Add(Me.LabelCommPort)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxCommAddr)
        Me.GroupBoxCfg.Controls.Add(Me.LabelCommAddr)
        Me.GroupBoxCfg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxCfg.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxCfg.Name = "GroupBoxCfg"
        Me.GroupBoxCfg.Size = New System.Drawing.Size(210, 341)
        Me.GroupBoxCfg.TabIndex = 0
        Me.GroupBoxCfg.TabStop = False
        Me.GroupBoxCfg.Text = "网关配置"
        '
        'TextBoxDatabasePass
        '
        Me.TextBoxDatabasePass.Location = New System.Drawing.Point(100, 278)
        Me.TextBoxDatabasePass.Name = "TextBoxDatabasePass"
        Me.TextBoxDatabasePass.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDatabasePass.TabIndex = 52
        '
        'LabelDatabasePass
        '
        Me.LabelDatabasePass.AutoSize = True
        Me.LabelDatabasePass.Location = New System.Drawing.Point(6, 287)
        Me.LabelDatabasePass.Name = "LabelDatabasePass"
        Me.LabelDatabasePass.Size = New System.Drawing.Size(77, 12)
        Me.LabelDatabasePass.TabIndex = 51
        Me.LabelDatabasePass.Text = "数据库密码："
        '
        'TextBoxDatabaseUsername
        '
        Me.TextBoxDatabaseUsername.Location = New System.Drawing.Point(100, 251)
        Me.TextBoxDatabaseUsername.Name = "TextBoxDatabaseUsername"
        Me.TextBoxDatabaseUsername.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDatabaseUsername.TabIndex = 50
        '
        'LabelDatabaseUserName
        '
        Me.LabelDatabaseUserName.AutoSize = True
        Me.LabelDatabaseUserName.Location = New System.Drawing.Point(6, 260)
        Me.LabelDatabaseUserName.Name = "LabelDatabaseUserName"
        Me.LabelDatabaseUserName.Size = New System.Drawing.Size(89, 12)
        Me.LabelDatabaseUserName.TabIndex = 49
        Me.LabelDatabaseUserName.Text = "数据库用户名："
        '
        'MaskedTextBoxDatabaseServerPort
        '
        Me.MaskedTextBoxDatabaseServerPort.Location = New System.Drawing.Point(100, 226)
        Me.MaskedTextBoxDatabaseServerPort.Mask = "99999"
        Me.MaskedTextBoxDatabaseServerPort.PromptChar = Global.Microsoft.VisualBasic.ChrW(32) ' 空格提示符：TextChanged 中 Trim 后即为数字
        Me.MaskedTextBoxDatabaseServerPort.Name = "MaskedTextBoxDatabaseServerPort"
        Me.MaskedTextBoxDatabaseServerPort.Size = New System.Drawing.Size(38, 21)
        Me.MaskedTextBoxDatabaseServerPort.TabIndex = 48
        Me.MaskedTextBoxDatabaseServerPort.ValidatingType = GetType(Integer)
        '
        'LabelDatabaseServerPort
        '
        Me.LabelDatabaseServerPort.AutoSize = True
        Me.LabelDatabaseServerPort.Location = New System.Drawing.Point(8, 229)
        Me.LabelDatabaseServerPort.Name = "LabelDatabaseServerPort"
        Me.LabelDatabaseServerPort.Size = New System.Drawing.Size(77, 12)
        Me.LabelDatabaseServerPort.TabIndex = 47
        Me.LabelDatabaseServerPort.Text = "数据库端口："
        '
        'TextBoxDatabaseServerAddr
        '
        Me.TextBoxDatabaseServerAddr.Location = New System.Drawing.Point(100, 195)
        Me.TextBoxDatabaseServerAddr.Name = "TextBoxDatabaseServerAddr"
        Me.TextBoxDatabaseServerAddr.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDatabaseServerAddr.TabIndex = 46
        '
        'LabelDataBaseServer
        '
        Me.LabelDataBaseServer.AutoSize = True
        Me.LabelDataBaseServer.Location = New System.Drawing.Point(6, 198)
        Me.LabelDataBaseServer.Name = "LabelDataBaseServer"
        Me.LabelDataBaseServer.Size = New System.Drawing.Size(89, 12)
        Me.LabelDataBaseServer.TabIndex = 45
        Me.LabelDataBaseServer.Text = "数据库服务器："
        '
        'TextBoxTransMitServerPort
        '
        Me.TextBoxTransMitServerPort.Location = New System.Drawing.Point(100, 165)
        Me.TextBoxTransMitServerPort.Mask = "99999"
        Me.TextBoxTransMitServerPort.PromptChar = Global.Microsoft.VisualBasic.ChrW(32) ' 空格提示符：TextChanged 中 Trim 后即为数字
        Me.TextBoxTransMitServerPort.Name = "TextBoxTransMitServerPort"
        Me.TextBoxTransMitServerPort.Size = New System.Drawing.Size(38, 21)
        Me.TextBoxTransMitServerPort.TabIndex = 44
        Me.TextBoxTransMitServerPort.ValidatingType = GetType(Integer)
        '
        'TextBoxLocalPort
        '
        Me.TextBoxLocalPort.Location = New System.Drawing.Point(100, 75)
        Me.TextBoxLocalPort.Mask = "99999"
        Me.TextBoxLocalPort.PromptChar = Global.Microsoft.VisualBasic.ChrW(32) ' 空格提示符：TextChanged 中 Trim 后即为数字
        Me.TextBoxLocalPort.Name = "TextBoxLocalPort"
        Me.TextBoxLocalPort.Size = New System.Drawing.Size(38, 21)
        Me.TextBoxLocalPort.TabIndex = 43
        Me.TextBoxLocalPort.ValidatingType = GetType(Integer)
        '
        'TextBoxCommPort
        '
        Me.TextBoxCommPort.Location = New System.Drawing.Point(100, 45)
        Me.TextBoxCommPort.Mask = "99999"
        Me.TextBoxCommPort.PromptChar = Global.Microsoft.VisualBasic.ChrW(32) ' 空格提示符：TextChanged 中 Trim 后即为数字
        Me.TextBoxCommPort.Name = "TextBoxCommPort"
        Me.TextBoxCommPort.Size = New System.Drawing.Size(38, 21)
        Me.TextBoxCommPort.TabIndex = 42
        Me.TextBoxCommPort.ValidatingType = GetType(Integer)
        '
        'ButtonModi
        '
        Me.ButtonModi.Location = New System.Drawing.Point(125, 312)
        Me.ButtonModi.Name = "ButtonModi"
        Me.ButtonModi.Size = New System.Drawing.Size(75, 23)
        Me.ButtonModi.TabIndex = 41
        Me.ButtonModi.Text = "修改"
        Me.ButtonModi.UseVisualStyleBackColor = True
        '
        'LabelTransMitServerPort
        '
        Me.LabelTransMitServerPort.AutoSize = True
        Me.LabelTransMitServerPort.Location = New System.Drawing.Point(5, 167)
        Me.LabelTransMitServerPort.Name = "LabelTransMitServerPort"
        Me.LabelTransMitServerPort.Size = New System.Drawing.Size(95, 12)
        Me.LabelTransMitServerPort.TabIndex = 39
        Me.LabelTransMitServerPort.Text = "转发服务器PORT:"
        '
        'TextBoxTransMitServerIP
        '
        Me.TextBoxTransMitServerIP.Location = New System.Drawing.Point(100, 135)
        Me.TextBoxTransMitServerIP.Name = "TextBoxTransMitServerIP"
        Me.TextBoxTransMitServerIP.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxTransMitServerIP.TabIndex = 38
        '
        'LabelTransMitServerIP
        '
        Me.LabelTransMitServerIP.AutoSize = True
        Me.LabelTransMitServerIP.Location = New System.Drawing.Point(5, 137)
        Me.LabelTransMitServerIP.Name = "LabelTransMitServerIP"
        Me.LabelTransMitServerIP.Size = New System.Drawing.Size(89, 12)
        Me.LabelTransMitServerIP.TabIndex = 37
        Me.LabelTransMitServerIP.Text = "转发服务器IP："
        '
        'TextBoxDBAddr
        '
        Me.TextBoxDBAddr.Location = New System.Drawing.Point(100, 105)
        Me.TextBoxDBAddr.Name = "TextBoxDBAddr"
        Me.TextBoxDBAddr.Size = New System.Drawing.Size(100, 21)
        Me.TextBoxDBAddr.TabIndex = 36
        '
        'LabelDBAddr
        '
        Me.LabelDBAddr.AutoSize = True
        Me.LabelDBAddr.Location = New System.Drawing.Point(5, 107)
        Me.LabelDBAddr.Name = "LabelDBAddr"
        Me.LabelDBAddr.Size = New System.Drawing.Size(101, 12)
        Me.LabelDBAddr.TabIndex = 35
        Me.LabelDBAddr.Text = "数据服务器地址："
        '
        'LabelLocalPort
        '
        Me.LabelLocalPort.AutoSize = True
        Me.LabelLocalPort.Location = New System.Drawing.Point(5, 77)
        Me.LabelLocalPort.Name = "LabelLocalPort"
        Me.LabelLocalPort.Size = New System.Drawing.Size(89, 12)
        Me.LabelLocalPort.TabIndex = 33
        Me.LabelLocalPort.Text = "本地监听端口："
        '
        'LabelCommPort
        '
        Me.LabelCommPort.AutoSize = True
        Me.LabelCommPort.Location = New System.Drawing.Point(5, 47)
        Me.LabelCommPort.Name = "LabelCommPort"
        Me.LabelCommPort.Size = New System.Drawing.Size(101, 12)
        Me.LabelCommPort.TabIndex = 31
        Me.LabelCommPort.Text = "通讯服务器端口："
        '
        'TextBoxCommAddr
        '
        Me.TextBoxCommAddr.Location = New System.Drawing.Point(100, 15)
        Me.TextBoxCommAddr.Name = "TextBoxCommAddr"
        Me.TextBoxCommAddr.Size = New System.Drawing.Size(86, 21)
        Me.TextBoxCommAddr.TabIndex = 30
        Me.TextBoxCommAddr.Text = "127.0.0.1"
        '
        'LabelCommAddr
        '
        Me.LabelCommAddr.AutoSize = True
        Me.LabelCommAddr.Location = New System.Drawing.Point(5, 17)
        Me.LabelCommAddr.Name = "LabelCommAddr"
        Me.LabelCommAddr.Size = New System.Drawing.Size(101, 12)
        Me.LabelCommAddr.TabIndex = 29
        Me.LabelCommAddr.Text = "通讯服务器地址："
        '
        'UserControlGateGB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxCfg)
        Me.Name = "UserControlGateGB"
        Me.Size = New System.Drawing.Size(210, 341)
        Me.GroupBoxCfg.ResumeLayout(False)
        Me.GroupBoxCfg.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxCfg As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents ButtonModi As System.Windows.Forms.Button
    Friend WithEvents LabelTransMitServerPort As System.Windows.Forms.Label
    Friend WithEvents TextBoxTransMitServerIP As System.Windows.Forms.TextBox
    Friend WithEvents LabelTransMitServerIP As System.Windows.Forms.Label
    Friend WithEvents TextBoxDBAddr As System.Windows.Forms.TextBox
    Friend WithEvents LabelDBAddr As System.Windows.Forms.Label
    Friend WithEvents LabelLocalPort As System.Windows.Forms.Label
    Friend WithEvents LabelCommPort As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommAddr As System.Windows.Forms.TextBox
    Friend WithEvents LabelCommAddr As System.Windows.Forms.Label
    Friend WithEvents TextBoxCommPort As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxLocalPort As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxTransMitServerPort As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxDatabasePass As System.Windows.Forms.TextBox
    Friend WithEvents LabelDatabasePass As System.Windows.Forms.Label
    Friend WithEvents TextBoxDatabaseUsername As System.Windows.Forms.TextBox
    Friend WithEvents LabelDatabaseUserName As System.Windows.Forms.Label
    Friend WithEvents MaskedTextBoxDatabaseServerPort As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelDatabaseServerPort As System.Windows.Forms.Label
    Friend WithEvents TextBoxDatabaseServerAddr As System.Windows.Forms.TextBox
    Friend WithEvents LabelDataBaseServer As System.Windows.Forms.Label
End Class
