<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlLongTimeControl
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControlWorkMode = New WindowsControlLibrary.MyControls.YTabControl()
        Me.TabPageStandardSleepMode = New WindowsControlLibrary.MyControls.YTabPage()
        Me.MaskedTextBoxZhou7 = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxZhou6 = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxZhou5 = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxZhou4 = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxZhou3 = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxZhou2 = New System.Windows.Forms.MaskedTextBox()
        Me.MaskedTextBoxZhou1 = New System.Windows.Forms.MaskedTextBox()
        Me.CheckBoxZhou7 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZhou6 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZhou5 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZhou4 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZhou3 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZhou2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxZhou1 = New System.Windows.Forms.CheckBox()
        Me.TabPageIntervalSleepMode = New WindowsControlLibrary.MyControls.YTabPage()
        Me.LabelIntervalSleepBaseTime = New WindowsControlLibrary.MyControls.YLabel()
        Me.DateTimePickerIntervalSleepBaseTime = New System.Windows.Forms.DateTimePicker()
        Me.NumericUpDownIntervalSleep = New System.Windows.Forms.NumericUpDown()
        Me.LabelIntervalSleep = New WindowsControlLibrary.MyControls.YLabel()
        Me.TabPageUnIntervalSleep = New WindowsControlLibrary.MyControls.YTabPage()
        Me.GroupBoxSelectModeOther = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.RadioButtonSat = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLoc = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAlarm = New System.Windows.Forms.RadioButton()
        Me.RadioButtonNormal = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDaDun = New System.Windows.Forms.RadioButton()
        Me.LabelUnIntervalSleepZhou7 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelUnIntervalSleepZhou6 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelUnIntervalSleepZhou5 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelUnIntervalSleepZhou4 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelUnIntervalSleepZhou3 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelUnIntervalSleepZhou2 = New WindowsControlLibrary.MyControls.YLabel()
        Me.LabelUnIntervalSleepZhou1 = New WindowsControlLibrary.MyControls.YLabel()
        Me.ComboBoxUnIntervalSleepZhou7 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxUnIntervalSleepZhou6 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxUnIntervalSleepZhou5 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxUnIntervalSleepZhou4 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxUnIntervalSleepZhou3 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxUnIntervalSleepZhou2 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxUnIntervalSleepZhou1 = New System.Windows.Forms.ComboBox()
        Me.RadioButtonGetMode = New System.Windows.Forms.RadioButton()
        Me.TabControlWorkMode.SuspendLayout
        Me.TabPageStandardSleepMode.SuspendLayout
        Me.TabPageIntervalSleepMode.SuspendLayout
        CType(Me.NumericUpDownIntervalSleep,System.ComponentModel.ISupportInitialize).BeginInit
        Me.TabPageUnIntervalSleep.SuspendLayout
        Me.GroupBoxSelectModeOther.SuspendLayout
        Me.SuspendLayout
        '
        'TabControlWorkMode
        '
        Me.TabControlWorkMode.Controls.Add(Me.TabPageStandardSleepMode)
        Me.TabControlWorkMode.Controls.Add(Me.TabPageIntervalSleepMode)
        Me.TabControlWorkMode.Controls.Add(Me.TabPageUnIntervalSleep)
        Me.TabControlWorkMode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlWorkMode.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.TabControlWorkMode.ForeColor = System.Drawing.Color.Black
        Me.TabControlWorkMode.Location = New System.Drawing.Point(0, 0)
        Me.TabControlWorkMode.Name = "TabControlWorkMode"
        Me.TabControlWorkMode.SelectedIndex = 0
        Me.TabControlWorkMode.Size = New System.Drawing.Size(484, 179)
        Me.TabControlWorkMode.TabIndex = 0
        '
        'TabPageStandardSleepMode
        '
        Me.TabPageStandardSleepMode.Controls.Add(Me.MaskedTextBoxZhou7)
        Me.TabPageStandardSleepMode.Controls.Add(Me.MaskedTextBoxZhou6)
        Me.TabPageStandardSleepMode.Controls.Add(Me.MaskedTextBoxZhou5)
        Me.TabPageStandardSleepMode.Controls.Add(Me.MaskedTextBoxZhou4)
        Me.TabPageStandardSleepMode.Controls.Add(Me.MaskedTextBoxZhou3)
        Me.TabPageStandardSleepMode.Controls.Add(Me.MaskedTextBoxZhou2)
        Me.TabPageStandardSleepMode.Controls.Add(Me.MaskedTextBoxZhou1)
        Me.TabPageStandardSleepMode.Controls.Add(Me.CheckBoxZhou7)
        Me.TabPageStandardSleepMode.Controls.Add(Me.CheckBoxZhou6)
        Me.TabPageStandardSleepMode.Controls.Add(Me.CheckBoxZhou5)
        Me.TabPageStandardSleepMode.Controls.Add(Me.CheckBoxZhou4)
        Me.TabPageStandardSleepMode.Controls.Add(Me.CheckBoxZhou3)
        Me.TabPageStandardSleepMode.Controls.Add(Me.CheckBoxZhou2)
        Me.TabPageStandardSleepMode.Controls.Add(Me.CheckBoxZhou1)
        Me.TabPageStandardSleepMode.ForeColor = System.Drawing.Color.Black
        Me.TabPageStandardSleepMode.Location = New System.Drawing.Point(1, 22)
        Me.TabPageStandardSleepMode.Name = "TabPageStandardSleepMode"
        Me.TabPageStandardSleepMode.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageStandardSleepMode.Size = New System.Drawing.Size(482, 156)
        Me.TabPageStandardSleepMode.TabIndex = 0
        Me.TabPageStandardSleepMode.Text = "标准睡眠模式"
        Me.ToolTip1.SetToolTip(Me.TabPageStandardSleepMode, "标准睡眠模式(GPS关)")
        Me.TabPageStandardSleepMode.UseVisualStyleBackColor = true
        '
        'MaskedTextBoxZhou7
        '
        Me.MaskedTextBoxZhou7.Location = New System.Drawing.Point(102, 102)
        Me.MaskedTextBoxZhou7.Mask = "90:00"
        Me.MaskedTextBoxZhou7.Name = "MaskedTextBoxZhou7"
        Me.MaskedTextBoxZhou7.Size = New System.Drawing.Size(68, 25)
        Me.MaskedTextBoxZhou7.TabIndex = 13
        Me.MaskedTextBoxZhou7.Text = "0000"
        Me.MaskedTextBoxZhou7.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxZhou6
        '
        Me.MaskedTextBoxZhou6.Location = New System.Drawing.Point(2, 102)
        Me.MaskedTextBoxZhou6.Mask = "90:00"
        Me.MaskedTextBoxZhou6.Name = "MaskedTextBoxZhou6"
        Me.MaskedTextBoxZhou6.Size = New System.Drawing.Size(68, 25)
        Me.MaskedTextBoxZhou6.TabIndex = 12
        Me.MaskedTextBoxZhou6.Text = "0000"
        Me.MaskedTextBoxZhou6.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxZhou5
        '
        Me.MaskedTextBoxZhou5.Location = New System.Drawing.Point(402, 32)
        Me.MaskedTextBoxZhou5.Mask = "90:00"
        Me.MaskedTextBoxZhou5.Name = "MaskedTextBoxZhou5"
        Me.MaskedTextBoxZhou5.Size = New System.Drawing.Size(68, 25)
        Me.MaskedTextBoxZhou5.TabIndex = 11
        Me.MaskedTextBoxZhou5.Text = "0000"
        Me.MaskedTextBoxZhou5.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxZhou4
        '
        Me.MaskedTextBoxZhou4.Location = New System.Drawing.Point(301, 32)
        Me.MaskedTextBoxZhou4.Mask = "90:00"
        Me.MaskedTextBoxZhou4.Name = "MaskedTextBoxZhou4"
        Me.MaskedTextBoxZhou4.Size = New System.Drawing.Size(68, 25)
        Me.MaskedTextBoxZhou4.TabIndex = 10
        Me.MaskedTextBoxZhou4.Text = "0000"
        Me.MaskedTextBoxZhou4.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxZhou3
        '
        Me.MaskedTextBoxZhou3.Location = New System.Drawing.Point(201, 32)
        Me.MaskedTextBoxZhou3.Mask = "90:00"
        Me.MaskedTextBoxZhou3.Name = "MaskedTextBoxZhou3"
        Me.MaskedTextBoxZhou3.Size = New System.Drawing.Size(68, 25)
        Me.MaskedTextBoxZhou3.TabIndex = 9
        Me.MaskedTextBoxZhou3.Text = "0000"
        Me.MaskedTextBoxZhou3.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxZhou2
        '
        Me.MaskedTextBoxZhou2.Location = New System.Drawing.Point(101, 32)
        Me.MaskedTextBoxZhou2.Mask = "90:00"
        Me.MaskedTextBoxZhou2.Name = "MaskedTextBoxZhou2"
        Me.MaskedTextBoxZhou2.Size = New System.Drawing.Size(68, 25)
        Me.MaskedTextBoxZhou2.TabIndex = 8
        Me.MaskedTextBoxZhou2.Text = "0000"
        Me.MaskedTextBoxZhou2.ValidatingType = GetType(Date)
        '
        'MaskedTextBoxZhou1
        '
        Me.MaskedTextBoxZhou1.Location = New System.Drawing.Point(2, 32)
        Me.MaskedTextBoxZhou1.Mask = "90:00"
        Me.MaskedTextBoxZhou1.Name = "MaskedTextBoxZhou1"
        Me.MaskedTextBoxZhou1.Size = New System.Drawing.Size(68, 25)
        Me.MaskedTextBoxZhou1.TabIndex = 7
        Me.MaskedTextBoxZhou1.Text = "0000"
        Me.MaskedTextBoxZhou1.ValidatingType = GetType(Date)
        '
        'CheckBoxZhou7
        '
        Me.CheckBoxZhou7.AutoSize = true
        Me.CheckBoxZhou7.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxZhou7.Location = New System.Drawing.Point(102, 72)
        Me.CheckBoxZhou7.Name = "CheckBoxZhou7"
        Me.CheckBoxZhou7.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZhou7.TabIndex = 6
        Me.CheckBoxZhou7.Text = "星期天"
        Me.CheckBoxZhou7.UseVisualStyleBackColor = false
        '
        'CheckBoxZhou6
        '
        Me.CheckBoxZhou6.AutoSize = true
        Me.CheckBoxZhou6.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxZhou6.Location = New System.Drawing.Point(2, 72)
        Me.CheckBoxZhou6.Name = "CheckBoxZhou6"
        Me.CheckBoxZhou6.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZhou6.TabIndex = 5
        Me.CheckBoxZhou6.Text = "星期六"
        Me.CheckBoxZhou6.UseVisualStyleBackColor = false
        '
        'CheckBoxZhou5
        '
        Me.CheckBoxZhou5.AutoSize = true
        Me.CheckBoxZhou5.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxZhou5.Location = New System.Drawing.Point(402, 2)
        Me.CheckBoxZhou5.Name = "CheckBoxZhou5"
        Me.CheckBoxZhou5.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZhou5.TabIndex = 4
        Me.CheckBoxZhou5.Text = "星期五"
        Me.CheckBoxZhou5.UseVisualStyleBackColor = false
        '
        'CheckBoxZhou4
        '
        Me.CheckBoxZhou4.AutoSize = true
        Me.CheckBoxZhou4.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxZhou4.Location = New System.Drawing.Point(301, 2)
        Me.CheckBoxZhou4.Name = "CheckBoxZhou4"
        Me.CheckBoxZhou4.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZhou4.TabIndex = 3
        Me.CheckBoxZhou4.Text = "星期四"
        Me.CheckBoxZhou4.UseVisualStyleBackColor = false
        '
        'CheckBoxZhou3
        '
        Me.CheckBoxZhou3.AutoSize = true
        Me.CheckBoxZhou3.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxZhou3.Location = New System.Drawing.Point(201, 2)
        Me.CheckBoxZhou3.Name = "CheckBoxZhou3"
        Me.CheckBoxZhou3.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZhou3.TabIndex = 2
        Me.CheckBoxZhou3.Text = "星期三"
        Me.CheckBoxZhou3.UseVisualStyleBackColor = false
        '
        'CheckBoxZhou2
        '
        Me.CheckBoxZhou2.AutoSize = true
        Me.CheckBoxZhou2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxZhou2.Location = New System.Drawing.Point(101, 2)
        Me.CheckBoxZhou2.Name = "CheckBoxZhou2"
        Me.CheckBoxZhou2.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZhou2.TabIndex = 1
        Me.CheckBoxZhou2.Text = "星期二"
        Me.CheckBoxZhou2.UseVisualStyleBackColor = false
        '
        'CheckBoxZhou1
        '
        Me.CheckBoxZhou1.AutoSize = true
        Me.CheckBoxZhou1.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxZhou1.Location = New System.Drawing.Point(2, 2)
        Me.CheckBoxZhou1.Name = "CheckBoxZhou1"
        Me.CheckBoxZhou1.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxZhou1.TabIndex = 0
        Me.CheckBoxZhou1.Text = "星期一"
        Me.CheckBoxZhou1.UseVisualStyleBackColor = false
        '
        'TabPageIntervalSleepMode
        '
        Me.TabPageIntervalSleepMode.Controls.Add(Me.LabelIntervalSleepBaseTime)
        Me.TabPageIntervalSleepMode.Controls.Add(Me.DateTimePickerIntervalSleepBaseTime)
        Me.TabPageIntervalSleepMode.Controls.Add(Me.NumericUpDownIntervalSleep)
        Me.TabPageIntervalSleepMode.Controls.Add(Me.LabelIntervalSleep)
        Me.TabPageIntervalSleepMode.ForeColor = System.Drawing.Color.Black
        Me.TabPageIntervalSleepMode.Location = New System.Drawing.Point(1, 22)
        Me.TabPageIntervalSleepMode.Name = "TabPageIntervalSleepMode"
        Me.TabPageIntervalSleepMode.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageIntervalSleepMode.Size = New System.Drawing.Size(482, 156)
        Me.TabPageIntervalSleepMode.TabIndex = 1
        Me.TabPageIntervalSleepMode.Text = "周期睡眠模式"
        Me.ToolTip1.SetToolTip(Me.TabPageIntervalSleepMode, "周期睡眠模式(GPS关)")
        Me.TabPageIntervalSleepMode.UseVisualStyleBackColor = true
        '
        'LabelIntervalSleepBaseTime
        '
        Me.LabelIntervalSleepBaseTime.AutoSize = true
        Me.LabelIntervalSleepBaseTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelIntervalSleepBaseTime.Location = New System.Drawing.Point(4, 42)
        Me.LabelIntervalSleepBaseTime.Name = "LabelIntervalSleepBaseTime"
        Me.LabelIntervalSleepBaseTime.Size = New System.Drawing.Size(82, 15)
        Me.LabelIntervalSleepBaseTime.TabIndex = 3
        Me.LabelIntervalSleepBaseTime.Text = "基准时间："
        '
        'DateTimePickerIntervalSleepBaseTime
        '
        Me.DateTimePickerIntervalSleepBaseTime.CustomFormat = "yyyy-MM-dd HH:mm"
        Me.DateTimePickerIntervalSleepBaseTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePickerIntervalSleepBaseTime.Location = New System.Drawing.Point(86, 40)
        Me.DateTimePickerIntervalSleepBaseTime.Name = "DateTimePickerIntervalSleepBaseTime"
        Me.DateTimePickerIntervalSleepBaseTime.ShowUpDown = true
        Me.DateTimePickerIntervalSleepBaseTime.Size = New System.Drawing.Size(157, 25)
        Me.DateTimePickerIntervalSleepBaseTime.TabIndex = 2
        '
        'NumericUpDownIntervalSleep
        '
        Me.NumericUpDownIntervalSleep.Location = New System.Drawing.Point(125, 7)
        Me.NumericUpDownIntervalSleep.Maximum = New Decimal(New Integer() {10080, 0, 0, 0})
        Me.NumericUpDownIntervalSleep.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDownIntervalSleep.Name = "NumericUpDownIntervalSleep"
        Me.NumericUpDownIntervalSleep.Size = New System.Drawing.Size(79, 25)
        Me.NumericUpDownIntervalSleep.TabIndex = 1
        Me.NumericUpDownIntervalSleep.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'LabelIntervalSleep
        '
        Me.LabelIntervalSleep.AutoSize = true
        Me.LabelIntervalSleep.BackColor = System.Drawing.Color.Transparent
        Me.LabelIntervalSleep.Location = New System.Drawing.Point(4, 9)
        Me.LabelIntervalSleep.Name = "LabelIntervalSleep"
        Me.LabelIntervalSleep.Size = New System.Drawing.Size(128, 15)
        Me.LabelIntervalSleep.TabIndex = 0
        Me.LabelIntervalSleep.Text = "报到间隔(分钟)："
        '
        'TabPageUnIntervalSleep
        '
        Me.TabPageUnIntervalSleep.Controls.Add(Me.GroupBoxSelectModeOther)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.LabelUnIntervalSleepZhou7)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.LabelUnIntervalSleepZhou6)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.LabelUnIntervalSleepZhou5)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.LabelUnIntervalSleepZhou4)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.LabelUnIntervalSleepZhou3)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.LabelUnIntervalSleepZhou2)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.LabelUnIntervalSleepZhou1)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.ComboBoxUnIntervalSleepZhou7)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.ComboBoxUnIntervalSleepZhou6)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.ComboBoxUnIntervalSleepZhou5)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.ComboBoxUnIntervalSleepZhou4)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.ComboBoxUnIntervalSleepZhou3)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.ComboBoxUnIntervalSleepZhou2)
        Me.TabPageUnIntervalSleep.Controls.Add(Me.ComboBoxUnIntervalSleepZhou1)
        Me.TabPageUnIntervalSleep.ForeColor = System.Drawing.Color.Black
        Me.TabPageUnIntervalSleep.Location = New System.Drawing.Point(1, 22)
        Me.TabPageUnIntervalSleep.Name = "TabPageUnIntervalSleep"
        Me.TabPageUnIntervalSleep.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageUnIntervalSleep.Size = New System.Drawing.Size(482, 156)
        Me.TabPageUnIntervalSleep.TabIndex = 2
        Me.TabPageUnIntervalSleep.Text = "其它模式"
        Me.ToolTip1.SetToolTip(Me.TabPageUnIntervalSleep, "打盹模式(GPS关)")
        Me.TabPageUnIntervalSleep.UseVisualStyleBackColor = true
        '
        'GroupBoxSelectModeOther
        '
        Me.GroupBoxSelectModeOther.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxSelectModeOther.Controls.Add(Me.RadioButtonGetMode)
        Me.GroupBoxSelectModeOther.Controls.Add(Me.RadioButtonSat)
        Me.GroupBoxSelectModeOther.Controls.Add(Me.RadioButtonLoc)
        Me.GroupBoxSelectModeOther.Controls.Add(Me.RadioButtonAlarm)
        Me.GroupBoxSelectModeOther.Controls.Add(Me.RadioButtonNormal)
        Me.GroupBoxSelectModeOther.Controls.Add(Me.RadioButtonDaDun)
        Me.GroupBoxSelectModeOther.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxSelectModeOther.Location = New System.Drawing.Point(3, 67)
        Me.GroupBoxSelectModeOther.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxSelectModeOther.Name = "GroupBoxSelectModeOther"
        Me.GroupBoxSelectModeOther.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxSelectModeOther.Size = New System.Drawing.Size(468, 57)
        Me.GroupBoxSelectModeOther.TabIndex = 23
        Me.GroupBoxSelectModeOther.TabStop = false
        Me.GroupBoxSelectModeOther.Text = "选择模式"
        '
        'RadioButtonSat
        '
        Me.RadioButtonSat.AutoSize = true
        Me.RadioButtonSat.Location = New System.Drawing.Point(294, 24)
        Me.RadioButtonSat.Name = "RadioButtonSat"
        Me.RadioButtonSat.Size = New System.Drawing.Size(88, 19)
        Me.RadioButtonSat.TabIndex = 4
        Me.RadioButtonSat.TabStop = true
        Me.RadioButtonSat.Text = "卫星全速"
        Me.RadioButtonSat.UseVisualStyleBackColor = true
        '
        'RadioButtonLoc
        '
        Me.RadioButtonLoc.AutoSize = true
        Me.RadioButtonLoc.Location = New System.Drawing.Point(199, 24)
        Me.RadioButtonLoc.Name = "RadioButtonLoc"
        Me.RadioButtonLoc.Size = New System.Drawing.Size(88, 19)
        Me.RadioButtonLoc.TabIndex = 3
        Me.RadioButtonLoc.TabStop = true
        Me.RadioButtonLoc.Text = "基站全速"
        Me.RadioButtonLoc.UseVisualStyleBackColor = true
        '
        'RadioButtonAlarm
        '
        Me.RadioButtonAlarm.AutoSize = true
        Me.RadioButtonAlarm.Location = New System.Drawing.Point(137, 25)
        Me.RadioButtonAlarm.Name = "RadioButtonAlarm"
        Me.RadioButtonAlarm.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonAlarm.TabIndex = 2
        Me.RadioButtonAlarm.Text = "警戒"
        Me.RadioButtonAlarm.UseVisualStyleBackColor = true
        '
        'RadioButtonNormal
        '
        Me.RadioButtonNormal.AutoSize = true
        Me.RadioButtonNormal.Location = New System.Drawing.Point(72, 25)
        Me.RadioButtonNormal.Name = "RadioButtonNormal"
        Me.RadioButtonNormal.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonNormal.TabIndex = 1
        Me.RadioButtonNormal.Text = "正常"
        Me.RadioButtonNormal.UseVisualStyleBackColor = true
        '
        'RadioButtonDaDun
        '
        Me.RadioButtonDaDun.AutoSize = true
        Me.RadioButtonDaDun.Checked = true
        Me.RadioButtonDaDun.Location = New System.Drawing.Point(7, 25)
        Me.RadioButtonDaDun.Name = "RadioButtonDaDun"
        Me.RadioButtonDaDun.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonDaDun.TabIndex = 0
        Me.RadioButtonDaDun.TabStop = true
        Me.RadioButtonDaDun.Text = "打盹"
        Me.RadioButtonDaDun.UseVisualStyleBackColor = true
        '
        'LabelUnIntervalSleepZhou7
        '
        Me.LabelUnIntervalSleepZhou7.AutoSize = true
        Me.LabelUnIntervalSleepZhou7.BackColor = System.Drawing.Color.Transparent
        Me.LabelUnIntervalSleepZhou7.Location = New System.Drawing.Point(419, 5)
        Me.LabelUnIntervalSleepZhou7.Name = "LabelUnIntervalSleepZhou7"
        Me.LabelUnIntervalSleepZhou7.Size = New System.Drawing.Size(52, 15)
        Me.LabelUnIntervalSleepZhou7.TabIndex = 22
        Me.LabelUnIntervalSleepZhou7.Text = "星期天"
        '
        'LabelUnIntervalSleepZhou6
        '
        Me.LabelUnIntervalSleepZhou6.AutoSize = true
        Me.LabelUnIntervalSleepZhou6.BackColor = System.Drawing.Color.Transparent
        Me.LabelUnIntervalSleepZhou6.Location = New System.Drawing.Point(349, 5)
        Me.LabelUnIntervalSleepZhou6.Name = "LabelUnIntervalSleepZhou6"
        Me.LabelUnIntervalSleepZhou6.Size = New System.Drawing.Size(52, 15)
        Me.LabelUnIntervalSleepZhou6.TabIndex = 21
        Me.LabelUnIntervalSleepZhou6.Text = "星期六"
        '
        'LabelUnIntervalSleepZhou5
        '
        Me.LabelUnIntervalSleepZhou5.AutoSize = true
        Me.LabelUnIntervalSleepZhou5.BackColor = System.Drawing.Color.Transparent
        Me.LabelUnIntervalSleepZhou5.Location = New System.Drawing.Point(279, 5)
        Me.LabelUnIntervalSleepZhou5.Name = "LabelUnIntervalSleepZhou5"
        Me.LabelUnIntervalSleepZhou5.Size = New System.Drawing.Size(52, 15)
        Me.LabelUnIntervalSleepZhou5.TabIndex = 20
        Me.LabelUnIntervalSleepZhou5.Text = "星期五"
        '
        'LabelUnIntervalSleepZhou4
        '
        Me.LabelUnIntervalSleepZhou4.AutoSize = true
        Me.LabelUnIntervalSleepZhou4.BackColor = System.Drawing.Color.Transparent
        Me.LabelUnIntervalSleepZhou4.Location = New System.Drawing.Point(213, 5)
        Me.LabelUnIntervalSleepZhou4.Name = "LabelUnIntervalSleepZhou4"
        Me.LabelUnIntervalSleepZhou4.Size = New System.Drawing.Size(52, 15)
        Me.LabelUnIntervalSleepZhou4.TabIndex = 19
        Me.LabelUnIntervalSleepZhou4.Text = "星期四"
        '
        'LabelUnIntervalSleepZhou3
        '
        Me.LabelUnIntervalSleepZhou3.AutoSize = true
        Me.LabelUnIntervalSleepZhou3.BackColor = System.Drawing.Color.Transparent
        Me.LabelUnIntervalSleepZhou3.Location = New System.Drawing.Point(143, 5)
        Me.LabelUnIntervalSleepZhou3.Name = "LabelUnIntervalSleepZhou3"
        Me.LabelUnIntervalSleepZhou3.Size = New System.Drawing.Size(52, 15)
        Me.LabelUnIntervalSleepZhou3.TabIndex = 18
        Me.LabelUnIntervalSleepZhou3.Text = "星期三"
        '
        'LabelUnIntervalSleepZhou2
        '
        Me.LabelUnIntervalSleepZhou2.AutoSize = true
        Me.LabelUnIntervalSleepZhou2.BackColor = System.Drawing.Color.Transparent
        Me.LabelUnIntervalSleepZhou2.Location = New System.Drawing.Point(73, 5)
        Me.LabelUnIntervalSleepZhou2.Name = "LabelUnIntervalSleepZhou2"
        Me.LabelUnIntervalSleepZhou2.Size = New System.Drawing.Size(52, 15)
        Me.LabelUnIntervalSleepZhou2.TabIndex = 17
        Me.LabelUnIntervalSleepZhou2.Text = "星期二"
        '
        'LabelUnIntervalSleepZhou1
        '
        Me.LabelUnIntervalSleepZhou1.AutoSize = true
        Me.LabelUnIntervalSleepZhou1.BackColor = System.Drawing.Color.Transparent
        Me.LabelUnIntervalSleepZhou1.Location = New System.Drawing.Point(3, 5)
        Me.LabelUnIntervalSleepZhou1.Name = "LabelUnIntervalSleepZhou1"
        Me.LabelUnIntervalSleepZhou1.Size = New System.Drawing.Size(52, 15)
        Me.LabelUnIntervalSleepZhou1.TabIndex = 14
        Me.LabelUnIntervalSleepZhou1.Text = "星期一"
        '
        'ComboBoxUnIntervalSleepZhou7
        '
        Me.ComboBoxUnIntervalSleepZhou7.FormattingEnabled = true
        Me.ComboBoxUnIntervalSleepZhou7.Location = New System.Drawing.Point(419, 27)
        Me.ComboBoxUnIntervalSleepZhou7.Name = "ComboBoxUnIntervalSleepZhou7"
        Me.ComboBoxUnIntervalSleepZhou7.Size = New System.Drawing.Size(60, 23)
        Me.ComboBoxUnIntervalSleepZhou7.TabIndex = 13
        '
        'ComboBoxUnIntervalSleepZhou6
        '
        Me.ComboBoxUnIntervalSleepZhou6.FormattingEnabled = true
        Me.ComboBoxUnIntervalSleepZhou6.Location = New System.Drawing.Point(349, 27)
        Me.ComboBoxUnIntervalSleepZhou6.Name = "ComboBoxUnIntervalSleepZhou6"
        Me.ComboBoxUnIntervalSleepZhou6.Size = New System.Drawing.Size(60, 23)
        Me.ComboBoxUnIntervalSleepZhou6.TabIndex = 12
        '
        'ComboBoxUnIntervalSleepZhou5
        '
        Me.ComboBoxUnIntervalSleepZhou5.FormattingEnabled = true
        Me.ComboBoxUnIntervalSleepZhou5.Location = New System.Drawing.Point(279, 27)
        Me.ComboBoxUnIntervalSleepZhou5.Name = "ComboBoxUnIntervalSleepZhou5"
        Me.ComboBoxUnIntervalSleepZhou5.Size = New System.Drawing.Size(60, 23)
        Me.ComboBoxUnIntervalSleepZhou5.TabIndex = 11
        '
        'ComboBoxUnIntervalSleepZhou4
        '
        Me.ComboBoxUnIntervalSleepZhou4.FormattingEnabled = true
        Me.ComboBoxUnIntervalSleepZhou4.Location = New System.Drawing.Point(213, 27)
        Me.ComboBoxUnIntervalSleepZhou4.Name = "ComboBoxUnIntervalSleepZhou4"
        Me.ComboBoxUnIntervalSleepZhou4.Size = New System.Drawing.Size(60, 23)
        Me.ComboBoxUnIntervalSleepZhou4.TabIndex = 10
        '
        'ComboBoxUnIntervalSleepZhou3
        '
        Me.ComboBoxUnIntervalSleepZhou3.FormattingEnabled = true
        Me.ComboBoxUnIntervalSleepZhou3.Location = New System.Drawing.Point(143, 27)
        Me.ComboBoxUnIntervalSleepZhou3.Name = "ComboBoxUnIntervalSleepZhou3"
        Me.ComboBoxUnIntervalSleepZhou3.Size = New System.Drawing.Size(60, 23)
        Me.ComboBoxUnIntervalSleepZhou3.TabIndex = 9
        '
        'ComboBoxUnIntervalSleepZhou2
        '
        Me.ComboBoxUnIntervalSleepZhou2.FormattingEnabled = true
        Me.ComboBoxUnIntervalSleepZhou2.Location = New System.Drawing.Point(73, 27)
        Me.ComboBoxUnIntervalSleepZhou2.Name = "ComboBoxUnIntervalSleepZhou2"
        Me.ComboBoxUnIntervalSleepZhou2.Size = New System.Drawing.Size(60, 23)
        Me.ComboBoxUnIntervalSleepZhou2.TabIndex = 8
        '
        'ComboBoxUnIntervalSleepZhou1
        '
        Me.ComboBoxUnIntervalSleepZhou1.FormattingEnabled = true
        Me.ComboBoxUnIntervalSleepZhou1.Location = New System.Drawing.Point(3, 27)
        Me.ComboBoxUnIntervalSleepZhou1.Name = "ComboBoxUnIntervalSleepZhou1"
        Me.ComboBoxUnIntervalSleepZhou1.Size = New System.Drawing.Size(60, 23)
        Me.ComboBoxUnIntervalSleepZhou1.TabIndex = 7
        '
        'RadioButtonGetMode
        '
        Me.RadioButtonGetMode.AutoSize = true
        Me.RadioButtonGetMode.Location = New System.Drawing.Point(388, 24)
        Me.RadioButtonGetMode.Name = "RadioButtonGetMode"
        Me.RadioButtonGetMode.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonGetMode.TabIndex = 5
        Me.RadioButtonGetMode.TabStop = true
        Me.RadioButtonGetMode.Text = "读取"
        Me.RadioButtonGetMode.UseVisualStyleBackColor = true
        '
        'UserControlLongTimeControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8!, 15!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TabControlWorkMode)
        Me.Name = "UserControlLongTimeControl"
        Me.Size = New System.Drawing.Size(484, 179)
        Me.TabControlWorkMode.ResumeLayout(false)
        Me.TabPageStandardSleepMode.ResumeLayout(false)
        Me.TabPageStandardSleepMode.PerformLayout
        Me.TabPageIntervalSleepMode.ResumeLayout(false)
        Me.TabPageIntervalSleepMode.PerformLayout
        CType(Me.NumericUpDownIntervalSleep,System.ComponentModel.ISupportInitialize).EndInit
        Me.TabPageUnIntervalSleep.ResumeLayout(false)
        Me.TabPageUnIntervalSleep.PerformLayout
        Me.GroupBoxSelectModeOther.ResumeLayout(false)
        Me.GroupBoxSelectModeOther.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TabControlWorkMode As WindowsControlLibrary.MyControls.YTabControl
    Friend WithEvents TabPageStandardSleepMode As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents TabPageIntervalSleepMode As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents TabPageUnIntervalSleep As WindowsControlLibrary.MyControls.YTabPage
    Friend WithEvents MaskedTextBoxZhou7 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxZhou6 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxZhou5 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxZhou4 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxZhou3 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxZhou2 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents MaskedTextBoxZhou1 As System.Windows.Forms.MaskedTextBox
    Friend WithEvents CheckBoxZhou7 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxZhou6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxZhou5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxZhou4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxZhou3 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxZhou2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxZhou1 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelIntervalSleep As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents NumericUpDownIntervalSleep As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelIntervalSleepBaseTime As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents DateTimePickerIntervalSleepBaseTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents ComboBoxUnIntervalSleepZhou7 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxUnIntervalSleepZhou6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxUnIntervalSleepZhou5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxUnIntervalSleepZhou4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxUnIntervalSleepZhou3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxUnIntervalSleepZhou2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxUnIntervalSleepZhou1 As System.Windows.Forms.ComboBox
    Friend WithEvents LabelUnIntervalSleepZhou1 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelUnIntervalSleepZhou7 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelUnIntervalSleepZhou6 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelUnIntervalSleepZhou5 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelUnIntervalSleepZhou4 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelUnIntervalSleepZhou3 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelUnIntervalSleepZhou2 As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents GroupBoxSelectModeOther As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents RadioButtonSat As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLoc As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAlarm As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonNormal As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDaDun As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonGetMode As System.Windows.Forms.RadioButton
End Class
