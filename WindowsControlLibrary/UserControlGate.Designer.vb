<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlGate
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
        Me.GroupBoxCfg = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.TextBoxDatabaseAddr = New System.Windows.Forms.TextBox()
        Me.LabelDatabaseAddr = New System.Windows.Forms.Label()
        Me.TextBoxDatabasePwd = New System.Windows.Forms.TextBox()
        Me.LabelDatabasePwd = New System.Windows.Forms.Label()
        Me.TextBoxDatabaseUsername = New System.Windows.Forms.TextBox()
        Me.LabelDatabaseUsername = New System.Windows.Forms.Label()
        Me.TextBoxDatabasePort = New System.Windows.Forms.TextBox()
        Me.LabelDatabasePort = New System.Windows.Forms.Label()
        Me.TextBoxTransMitServerPort = New System.Windows.Forms.MaskedTextBox()
        Me.TextBoxLocalPort = New System.Windows.Forms.MaskedTextBox()
        Me.TextBoxCommPort = New System.Windows.Forms.MaskedTextBox()
        Me.ButtonModi = New System.Windows.Forms.Button()
        Me.LabelTransMitServerPort = New System.Windows.Forms.Label()
        Me.TextBoxTransMitServerIP = New System.Windows.Forms.TextBox()
        Me.LabelTransMitServerIP = New System.Windows.Forms.Label()
        Me.TextBoxDBAddr = New System.Windows.Forms.TextBox()
        Me.LabelDBAddr = New System.Windows.Forms.Label()
        Me.LabelLocalPort = New System.Windows.Forms.Label()
        Me.LabelCommPort = New System.Windows.Forms.Label()
        Me.TextBoxCommAddr = New System.Windows.Forms.TextBox()
        Me.LabelCommAddr = New System.Windows.Forms.Label()
        Me.GroupBoxCfg.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxCfg
        '
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxDatabaseAddr)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDatabaseAddr)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxDatabasePwd)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDatabasePwd)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxDatabaseUsername)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDatabaseUsername)
        Me.GroupBoxCfg.Controls.Add(Me.TextBoxDatabasePort)
        Me.GroupBoxCfg.Controls.Add(Me.LabelDatabasePort)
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
        Me.GroupBoxCfg.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBoxCfg.Name = "GroupBoxCfg"
        Me.GroupBoxCfg.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBoxCfg.Size = New System.Drawing.Size(293, 398)
        Me.GroupBoxCfg.TabIndex = 0
        Me.GroupBoxCfg.TabStop = False
        Me.GroupBoxCfg.Text = "网关配置"
        '
        'TextBoxDatabaseAddr
        '
        Me.TextBoxDatabaseAddr.Location = New System.Drawing.Point(133, 172)
        Me.TextBoxDatabaseAddr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxDatabaseAddr.Name = "TextBoxDatabaseAddr"
        Me.TextBoxDatabaseAddr.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxDatabaseAddr.TabIndex = 52
        Me.TextBoxDatabaseAddr.Text = "127.0.0.1"
        '
        'LabelDatabaseAddr
        '
        Me.LabelDatabaseAddr.AutoSize = True
        Me.LabelDatabaseAddr.Location = New System.Drawing.Point(9, 178)
        Me.LabelDatabaseAddr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelDatabaseAddr.Name = "LabelDatabaseAddr"
        Me.LabelDatabaseAddr.Size = New System.Drawing.Size(97, 15)
        Me.LabelDatabaseAddr.TabIndex = 51
        Me.LabelDatabaseAddr.Text = "数据库地址："
        '
        'TextBoxDatabasePwd
        '
        Me.TextBoxDatabasePwd.Location = New System.Drawing.Point(133, 288)
        Me.TextBoxDatabasePwd.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxDatabasePwd.Name = "TextBoxDatabasePwd"
        Me.TextBoxDatabasePwd.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxDatabasePwd.TabIndex = 50
        Me.TextBoxDatabasePwd.Text = "sa"
        Me.TextBoxDatabasePwd.UseSystemPasswordChar = True
        '
        'LabelDatabasePwd
        '
        Me.LabelDatabasePwd.AutoSize = True
        Me.LabelDatabasePwd.Location = New System.Drawing.Point(7, 290)
        Me.LabelDatabasePwd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelDatabasePwd.Name = "LabelDatabasePwd"
        Me.LabelDatabasePwd.Size = New System.Drawing.Size(97, 15)
        Me.LabelDatabasePwd.TabIndex = 49
        Me.LabelDatabasePwd.Text = "数据库密码："
        '
        'TextBoxDatabaseUsername
        '
        Me.TextBoxDatabaseUsername.Location = New System.Drawing.Point(133, 250)
        Me.TextBoxDatabaseUsername.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxDatabaseUsername.Name = "TextBoxDatabaseUsername"
        Me.TextBoxDatabaseUsername.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxDatabaseUsername.TabIndex = 48
        Me.TextBoxDatabaseUsername.Text = "sa"
        '
        'LabelDatabaseUsername
        '
        Me.LabelDatabaseUsername.AutoSize = True
        Me.LabelDatabaseUsername.Location = New System.Drawing.Point(7, 252)
        Me.LabelDatabaseUsername.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelDatabaseUsername.Name = "LabelDatabaseUsername"
        Me.LabelDatabaseUsername.Size = New System.Drawing.Size(112, 15)
        Me.LabelDatabaseUsername.TabIndex = 47
        Me.LabelDatabaseUsername.Text = "数据库用户名："
        '
        'TextBoxDatabasePort
        '
        Me.TextBoxDatabasePort.Location = New System.Drawing.Point(152, 212)
        Me.TextBoxDatabasePort.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxDatabasePort.Name = "TextBoxDatabasePort"
        Me.TextBoxDatabasePort.Size = New System.Drawing.Size(113, 25)
        Me.TextBoxDatabasePort.TabIndex = 46
        Me.TextBoxDatabasePort.Text = "4133"
        '
        'LabelDatabasePort
        '
        Me.LabelDatabasePort.AutoSize = True
        Me.LabelDatabasePort.Location = New System.Drawing.Point(7, 215)
        Me.LabelDatabasePort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelDatabasePort.Name = "LabelDatabasePort"
        Me.LabelDatabasePort.Size = New System.Drawing.Size(135, 15)
        Me.LabelDatabasePort.TabIndex = 45
        Me.LabelDatabasePort.Text = "数据库服务器端口:"
        '
        'TextBoxTransMitServerPort
        '
        Me.TextBoxTransMitServerPort.Location = New System.Drawing.Point(133, 362)
        Me.TextBoxTransMitServerPort.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxTransMitServerPort.Mask = "99999"
        Me.TextBoxTransMitServerPort.Name = "TextBoxTransMitServerPort"
        Me.TextBoxTransMitServerPort.Size = New System.Drawing.Size(49, 25)
        Me.TextBoxTransMitServerPort.TabIndex = 44
        Me.TextBoxTransMitServerPort.Text = "2222"
        Me.TextBoxTransMitServerPort.ValidatingType = GetType(Integer)
        '
        'TextBoxLocalPort
        '
        Me.TextBoxLocalPort.Location = New System.Drawing.Point(133, 94)
        Me.TextBoxLocalPort.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxLocalPort.Mask = "99999"
        Me.TextBoxLocalPort.Name = "TextBoxLocalPort"
        Me.TextBoxLocalPort.Size = New System.Drawing.Size(49, 25)
        Me.TextBoxLocalPort.TabIndex = 43
        Me.TextBoxLocalPort.Text = "1111"
        Me.TextBoxLocalPort.ValidatingType = GetType(Integer)
        '
        'TextBoxCommPort
        '
        Me.TextBoxCommPort.Location = New System.Drawing.Point(133, 56)
        Me.TextBoxCommPort.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxCommPort.Mask = "99999"
        Me.TextBoxCommPort.Name = "TextBoxCommPort"
        Me.TextBoxCommPort.Size = New System.Drawing.Size(49, 25)
        Me.TextBoxCommPort.TabIndex = 42
        Me.TextBoxCommPort.Text = "5556"
        Me.TextBoxCommPort.ValidatingType = GetType(Integer)
        '
        'ButtonModi
        '
        Me.ButtonModi.Location = New System.Drawing.Point(185, 362)
        Me.ButtonModi.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonModi.Name = "ButtonModi"
        Me.ButtonModi.Size = New System.Drawing.Size(100, 29)
        Me.ButtonModi.TabIndex = 41
        Me.ButtonModi.Text = "修改"
        Me.ButtonModi.UseVisualStyleBackColor = True
        '
        'LabelTransMitServerPort
        '
        Me.LabelTransMitServerPort.AutoSize = True
        Me.LabelTransMitServerPort.Location = New System.Drawing.Point(7, 365)
        Me.LabelTransMitServerPort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTransMitServerPort.Name = "LabelTransMitServerPort"
        Me.LabelTransMitServerPort.Size = New System.Drawing.Size(122, 15)
        Me.LabelTransMitServerPort.TabIndex = 39
        Me.LabelTransMitServerPort.Text = "转发服务器PORT:"
        '
        'TextBoxTransMitServerIP
        '
        Me.TextBoxTransMitServerIP.Location = New System.Drawing.Point(133, 325)
        Me.TextBoxTransMitServerIP.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxTransMitServerIP.Name = "TextBoxTransMitServerIP"
        Me.TextBoxTransMitServerIP.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxTransMitServerIP.TabIndex = 38
        Me.TextBoxTransMitServerIP.Text = "127.0.0.1"
        '
        'LabelTransMitServerIP
        '
        Me.LabelTransMitServerIP.AutoSize = True
        Me.LabelTransMitServerIP.Location = New System.Drawing.Point(7, 328)
        Me.LabelTransMitServerIP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTransMitServerIP.Name = "LabelTransMitServerIP"
        Me.LabelTransMitServerIP.Size = New System.Drawing.Size(113, 15)
        Me.LabelTransMitServerIP.TabIndex = 37
        Me.LabelTransMitServerIP.Text = "转发服务器IP："
        '
        'TextBoxDBAddr
        '
        Me.TextBoxDBAddr.Location = New System.Drawing.Point(133, 131)
        Me.TextBoxDBAddr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxDBAddr.Name = "TextBoxDBAddr"
        Me.TextBoxDBAddr.Size = New System.Drawing.Size(132, 25)
        Me.TextBoxDBAddr.TabIndex = 36
        Me.TextBoxDBAddr.Text = "127.0.0.1"
        '
        'LabelDBAddr
        '
        Me.LabelDBAddr.AutoSize = True
        Me.LabelDBAddr.Location = New System.Drawing.Point(7, 134)
        Me.LabelDBAddr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelDBAddr.Name = "LabelDBAddr"
        Me.LabelDBAddr.Size = New System.Drawing.Size(127, 15)
        Me.LabelDBAddr.TabIndex = 35
        Me.LabelDBAddr.Text = "数据服务器地址："
        '
        'LabelLocalPort
        '
        Me.LabelLocalPort.AutoSize = True
        Me.LabelLocalPort.Location = New System.Drawing.Point(7, 96)
        Me.LabelLocalPort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelLocalPort.Name = "LabelLocalPort"
        Me.LabelLocalPort.Size = New System.Drawing.Size(112, 15)
        Me.LabelLocalPort.TabIndex = 33
        Me.LabelLocalPort.Text = "本地监听端口："
        '
        'LabelCommPort
        '
        Me.LabelCommPort.AutoSize = True
        Me.LabelCommPort.Location = New System.Drawing.Point(7, 59)
        Me.LabelCommPort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCommPort.Name = "LabelCommPort"
        Me.LabelCommPort.Size = New System.Drawing.Size(127, 15)
        Me.LabelCommPort.TabIndex = 31
        Me.LabelCommPort.Text = "通讯服务器端口："
        '
        'TextBoxCommAddr
        '
        Me.TextBoxCommAddr.Location = New System.Drawing.Point(133, 19)
        Me.TextBoxCommAddr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TextBoxCommAddr.Name = "TextBoxCommAddr"
        Me.TextBoxCommAddr.Size = New System.Drawing.Size(113, 25)
        Me.TextBoxCommAddr.TabIndex = 30
        Me.TextBoxCommAddr.Text = "127.0.0.1"
        '
        'LabelCommAddr
        '
        Me.LabelCommAddr.AutoSize = True
        Me.LabelCommAddr.Location = New System.Drawing.Point(7, 21)
        Me.LabelCommAddr.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCommAddr.Name = "LabelCommAddr"
        Me.LabelCommAddr.Size = New System.Drawing.Size(127, 15)
        Me.LabelCommAddr.TabIndex = 29
        Me.LabelCommAddr.Text = "通讯服务器地址："
        '
        'UserControlGate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxCfg)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "UserControlGate"
        Me.Size = New System.Drawing.Size(293, 398)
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
    Friend WithEvents TextBoxDatabasePwd As System.Windows.Forms.TextBox
    Friend WithEvents LabelDatabasePwd As System.Windows.Forms.Label
    Friend WithEvents TextBoxDatabaseUsername As System.Windows.Forms.TextBox
    Friend WithEvents LabelDatabaseUsername As System.Windows.Forms.Label
    Friend WithEvents TextBoxDatabasePort As System.Windows.Forms.TextBox
    Friend WithEvents LabelDatabasePort As System.Windows.Forms.Label
    Friend WithEvents TextBoxDatabaseAddr As System.Windows.Forms.TextBox
    Friend WithEvents LabelDatabaseAddr As System.Windows.Forms.Label
End Class
