<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlWorkSheet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlWorkSheet))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.SplitContainerWorkSheet = New System.Windows.Forms.SplitContainer
        Me.GroupBoxWorkSheetSet = New WindowsControlLibrary.MyControls.YGroupBox
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox
        Me.RadioButtonClear = New System.Windows.Forms.RadioButton
        Me.RadioButtonSet = New System.Windows.Forms.RadioButton
        Me.RadioButtonQuery = New System.Windows.Forms.RadioButton
        Me.ButtonSyncWithServer = New WindowsControlLibrary.MyControls.YNButton
        Me.ButtonUpdateData = New WindowsControlLibrary.MyControls.YNButton
        Me.ComboBoxPowerOffMod = New System.Windows.Forms.ComboBox
        Me.LabelPowerOffMod = New WindowsControlLibrary.MyControls.YLabel
        Me.MaskedTextBoxWorkTime = New System.Windows.Forms.MaskedTextBox
        Me.LabelWorkTime = New WindowsControlLibrary.MyControls.YLabel
        Me.ComboBoxStartTime = New System.Windows.Forms.ComboBox
        Me.LabelStartTime = New WindowsControlLibrary.MyControls.YLabel
        Me.ComboBoxGpsWorkState = New System.Windows.Forms.ComboBox
        Me.LabelGpsWorkState = New WindowsControlLibrary.MyControls.YLabel
        Me.ComboBoxIsWorkSheetEnabled = New System.Windows.Forms.ComboBox
        Me.LabelIsWorkSheetValid = New WindowsControlLibrary.MyControls.YLabel
        Me.LabelWorkPoint = New WindowsControlLibrary.MyControls.YLabel
        Me.ComboBoxWorkDayPoint = New System.Windows.Forms.ComboBox
        Me.LabelWorkDay = New WindowsControlLibrary.MyControls.YLabel
        Me.ComboBoxWorkDay = New System.Windows.Forms.ComboBox
        Me.DataGridViewWorkSheetList = New WindowsControlLibrary.MyControls.YDataGridView
        Me.SplitContainerWorkSheet.Panel1.SuspendLayout()
        Me.SplitContainerWorkSheet.Panel2.SuspendLayout()
        Me.SplitContainerWorkSheet.SuspendLayout()
        Me.GroupBoxWorkSheetSet.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGridViewWorkSheetList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainerWorkSheet
        '
        Me.SplitContainerWorkSheet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerWorkSheet.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerWorkSheet.IsSplitterFixed = True
        Me.SplitContainerWorkSheet.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerWorkSheet.Name = "SplitContainerWorkSheet"
        '
        'SplitContainerWorkSheet.Panel1
        '
        Me.SplitContainerWorkSheet.Panel1.Controls.Add(Me.GroupBoxWorkSheetSet)
        '
        'SplitContainerWorkSheet.Panel2
        '
        Me.SplitContainerWorkSheet.Panel2.Controls.Add(Me.DataGridViewWorkSheetList)
        Me.SplitContainerWorkSheet.Size = New System.Drawing.Size(667, 198)
        Me.SplitContainerWorkSheet.SplitterDistance = 185
        Me.SplitContainerWorkSheet.SplitterWidth = 1
        Me.SplitContainerWorkSheet.TabIndex = 0
        '
        'GroupBoxWorkSheetSet
        '
        Me.GroupBoxWorkSheetSet.BackColor = System.Drawing.Color.Transparent
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.GroupBox1)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.ButtonSyncWithServer)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.ButtonUpdateData)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.ComboBoxPowerOffMod)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.LabelPowerOffMod)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.MaskedTextBoxWorkTime)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.LabelWorkTime)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.ComboBoxStartTime)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.LabelStartTime)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.ComboBoxGpsWorkState)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.LabelGpsWorkState)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.ComboBoxIsWorkSheetEnabled)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.LabelIsWorkSheetValid)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.LabelWorkPoint)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.ComboBoxWorkDayPoint)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.LabelWorkDay)
        Me.GroupBoxWorkSheetSet.Controls.Add(Me.ComboBoxWorkDay)
        Me.GroupBoxWorkSheetSet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBoxWorkSheetSet.ForeColor = System.Drawing.Color.Black
        Me.GroupBoxWorkSheetSet.Location = New System.Drawing.Point(0, 0)
        Me.GroupBoxWorkSheetSet.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBoxWorkSheetSet.Name = "GroupBoxWorkSheetSet"
        Me.GroupBoxWorkSheetSet.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBoxWorkSheetSet.Size = New System.Drawing.Size(185, 198)
        Me.GroupBoxWorkSheetSet.TabIndex = 0
        Me.GroupBoxWorkSheetSet.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.RadioButtonClear)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSet)
        Me.GroupBox1.Controls.Add(Me.RadioButtonQuery)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(4, 3)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(170, 20)
        Me.GroupBox1.TabIndex = 17
        Me.GroupBox1.TabStop = False
        '
        'RadioButtonClear
        '
        Me.RadioButtonClear.AutoSize = True
        Me.RadioButtonClear.Location = New System.Drawing.Point(116, -1)
        Me.RadioButtonClear.Name = "RadioButtonClear"
        Me.RadioButtonClear.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonClear.TabIndex = 2
        Me.RadioButtonClear.Text = "清除"
        Me.RadioButtonClear.UseVisualStyleBackColor = True
        '
        'RadioButtonSet
        '
        Me.RadioButtonSet.AutoSize = True
        Me.RadioButtonSet.Location = New System.Drawing.Point(61, -1)
        Me.RadioButtonSet.Name = "RadioButtonSet"
        Me.RadioButtonSet.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonSet.TabIndex = 1
        Me.RadioButtonSet.Text = "设置"
        Me.RadioButtonSet.UseVisualStyleBackColor = True
        '
        'RadioButtonQuery
        '
        Me.RadioButtonQuery.AutoSize = True
        Me.RadioButtonQuery.Checked = True
        Me.RadioButtonQuery.Location = New System.Drawing.Point(4, -1)
        Me.RadioButtonQuery.Name = "RadioButtonQuery"
        Me.RadioButtonQuery.Size = New System.Drawing.Size(58, 19)
        Me.RadioButtonQuery.TabIndex = 0
        Me.RadioButtonQuery.TabStop = True
        Me.RadioButtonQuery.Text = "查询"
        Me.RadioButtonQuery.UseVisualStyleBackColor = True
        '
        'ButtonSyncWithServer
        '
        Me.ButtonSyncWithServer.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSyncWithServer.BackgroundImage = CType(resources.GetObject("ButtonSyncWithServer.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSyncWithServer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonSyncWithServer.FlatAppearance.BorderSize = 0
        Me.ButtonSyncWithServer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonSyncWithServer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonSyncWithServer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSyncWithServer.ForeColor = System.Drawing.Color.Black
        Me.ButtonSyncWithServer.Location = New System.Drawing.Point(100, 173)
        Me.ButtonSyncWithServer.Name = "ButtonSyncWithServer"
        Me.ButtonSyncWithServer.Size = New System.Drawing.Size(77, 23)
        Me.ButtonSyncWithServer.TabIndex = 16
        Me.ButtonSyncWithServer.Text = "下载数据"
        Me.ButtonSyncWithServer.UseVisualStyleBackColor = True
        '
        'ButtonUpdateData
        '
        Me.ButtonUpdateData.BackColor = System.Drawing.Color.Transparent
        Me.ButtonUpdateData.BackgroundImage = CType(resources.GetObject("ButtonUpdateData.BackgroundImage"), System.Drawing.Image)
        Me.ButtonUpdateData.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ButtonUpdateData.FlatAppearance.BorderSize = 0
        Me.ButtonUpdateData.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.ButtonUpdateData.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.ButtonUpdateData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonUpdateData.ForeColor = System.Drawing.Color.Black
        Me.ButtonUpdateData.Location = New System.Drawing.Point(1, 173)
        Me.ButtonUpdateData.Name = "ButtonUpdateData"
        Me.ButtonUpdateData.Size = New System.Drawing.Size(65, 23)
        Me.ButtonUpdateData.TabIndex = 14
        Me.ButtonUpdateData.Text = "更新表"
        Me.ButtonUpdateData.UseVisualStyleBackColor = True
        '
        'ComboBoxPowerOffMod
        '
        Me.ComboBoxPowerOffMod.FormattingEnabled = True
        Me.ComboBoxPowerOffMod.Location = New System.Drawing.Point(92, 147)
        Me.ComboBoxPowerOffMod.Name = "ComboBoxPowerOffMod"
        Me.ComboBoxPowerOffMod.Size = New System.Drawing.Size(89, 23)
        Me.ComboBoxPowerOffMod.TabIndex = 13
        '
        'LabelPowerOffMod
        '
        Me.LabelPowerOffMod.AutoSize = True
        Me.LabelPowerOffMod.BackColor = System.Drawing.Color.Transparent
        Me.LabelPowerOffMod.Location = New System.Drawing.Point(89, 130)
        Me.LabelPowerOffMod.Name = "LabelPowerOffMod"
        Me.LabelPowerOffMod.Size = New System.Drawing.Size(97, 15)
        Me.LabelPowerOffMod.TabIndex = 12
        Me.LabelPowerOffMod.Text = "关机触发条件"
        '
        'MaskedTextBoxWorkTime
        '
        Me.MaskedTextBoxWorkTime.Location = New System.Drawing.Point(0, 147)
        Me.MaskedTextBoxWorkTime.Mask = "99999"
        Me.MaskedTextBoxWorkTime.Name = "MaskedTextBoxWorkTime"
        Me.MaskedTextBoxWorkTime.Size = New System.Drawing.Size(84, 25)
        Me.MaskedTextBoxWorkTime.TabIndex = 11
        Me.MaskedTextBoxWorkTime.Text = "300"
        Me.MaskedTextBoxWorkTime.ValidatingType = GetType(Integer)
        '
        'LabelWorkTime
        '
        Me.LabelWorkTime.AutoSize = True
        Me.LabelWorkTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelWorkTime.Location = New System.Drawing.Point(-2, 129)
        Me.LabelWorkTime.Name = "LabelWorkTime"
        Me.LabelWorkTime.Size = New System.Drawing.Size(98, 15)
        Me.LabelWorkTime.TabIndex = 10
        Me.LabelWorkTime.Text = "运行时间(秒)"
        '
        'ComboBoxStartTime
        '
        Me.ComboBoxStartTime.FormattingEnabled = True
        Me.ComboBoxStartTime.Location = New System.Drawing.Point(2, 103)
        Me.ComboBoxStartTime.Name = "ComboBoxStartTime"
        Me.ComboBoxStartTime.Size = New System.Drawing.Size(82, 23)
        Me.ComboBoxStartTime.TabIndex = 9
        '
        'LabelStartTime
        '
        Me.LabelStartTime.AutoSize = True
        Me.LabelStartTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelStartTime.Location = New System.Drawing.Point(-3, 87)
        Me.LabelStartTime.Name = "LabelStartTime"
        Me.LabelStartTime.Size = New System.Drawing.Size(67, 15)
        Me.LabelStartTime.TabIndex = 8
        Me.LabelStartTime.Text = "开机时间"
        '
        'ComboBoxGpsWorkState
        '
        Me.ComboBoxGpsWorkState.FormattingEnabled = True
        Me.ComboBoxGpsWorkState.Location = New System.Drawing.Point(92, 104)
        Me.ComboBoxGpsWorkState.Name = "ComboBoxGpsWorkState"
        Me.ComboBoxGpsWorkState.Size = New System.Drawing.Size(89, 23)
        Me.ComboBoxGpsWorkState.TabIndex = 7
        '
        'LabelGpsWorkState
        '
        Me.LabelGpsWorkState.AutoSize = True
        Me.LabelGpsWorkState.BackColor = System.Drawing.Color.Transparent
        Me.LabelGpsWorkState.Location = New System.Drawing.Point(89, 87)
        Me.LabelGpsWorkState.Name = "LabelGpsWorkState"
        Me.LabelGpsWorkState.Size = New System.Drawing.Size(91, 15)
        Me.LabelGpsWorkState.TabIndex = 6
        Me.LabelGpsWorkState.Text = "GPS工作状态"
        '
        'ComboBoxIsWorkSheetEnabled
        '
        Me.ComboBoxIsWorkSheetEnabled.FormattingEnabled = True
        Me.ComboBoxIsWorkSheetEnabled.Location = New System.Drawing.Point(92, 62)
        Me.ComboBoxIsWorkSheetEnabled.Name = "ComboBoxIsWorkSheetEnabled"
        Me.ComboBoxIsWorkSheetEnabled.Size = New System.Drawing.Size(89, 23)
        Me.ComboBoxIsWorkSheetEnabled.TabIndex = 5
        '
        'LabelIsWorkSheetValid
        '
        Me.LabelIsWorkSheetValid.AutoSize = True
        Me.LabelIsWorkSheetValid.BackColor = System.Drawing.Color.Transparent
        Me.LabelIsWorkSheetValid.Location = New System.Drawing.Point(89, 46)
        Me.LabelIsWorkSheetValid.Name = "LabelIsWorkSheetValid"
        Me.LabelIsWorkSheetValid.Size = New System.Drawing.Size(52, 15)
        Me.LabelIsWorkSheetValid.TabIndex = 4
        Me.LabelIsWorkSheetValid.Text = "有效性"
        '
        'LabelWorkPoint
        '
        Me.LabelWorkPoint.AutoSize = True
        Me.LabelWorkPoint.BackColor = System.Drawing.Color.Transparent
        Me.LabelWorkPoint.Location = New System.Drawing.Point(-1, 46)
        Me.LabelWorkPoint.Name = "LabelWorkPoint"
        Me.LabelWorkPoint.Size = New System.Drawing.Size(52, 15)
        Me.LabelWorkPoint.TabIndex = 3
        Me.LabelWorkPoint.Text = "工作点"
        '
        'ComboBoxWorkDayPoint
        '
        Me.ComboBoxWorkDayPoint.FormattingEnabled = True
        Me.ComboBoxWorkDayPoint.Location = New System.Drawing.Point(2, 62)
        Me.ComboBoxWorkDayPoint.Name = "ComboBoxWorkDayPoint"
        Me.ComboBoxWorkDayPoint.Size = New System.Drawing.Size(80, 23)
        Me.ComboBoxWorkDayPoint.TabIndex = 2
        '
        'LabelWorkDay
        '
        Me.LabelWorkDay.AutoSize = True
        Me.LabelWorkDay.BackColor = System.Drawing.Color.Transparent
        Me.LabelWorkDay.Location = New System.Drawing.Point(-2, 25)
        Me.LabelWorkDay.Name = "LabelWorkDay"
        Me.LabelWorkDay.Size = New System.Drawing.Size(60, 15)
        Me.LabelWorkDay.TabIndex = 1
        Me.LabelWorkDay.Text = "工作日:"
        '
        'ComboBoxWorkDay
        '
        Me.ComboBoxWorkDay.FormattingEnabled = True
        Me.ComboBoxWorkDay.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8"})
        Me.ComboBoxWorkDay.Location = New System.Drawing.Point(60, 22)
        Me.ComboBoxWorkDay.Name = "ComboBoxWorkDay"
        Me.ComboBoxWorkDay.Size = New System.Drawing.Size(63, 23)
        Me.ComboBoxWorkDay.TabIndex = 0
        Me.ComboBoxWorkDay.Text = "1"
        '
        'DataGridViewWorkSheetList
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewWorkSheetList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewWorkSheetList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewWorkSheetList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewWorkSheetList.EnableHeadersVisualStyles = False
        Me.DataGridViewWorkSheetList.Location = New System.Drawing.Point(0, 0)
        Me.DataGridViewWorkSheetList.Name = "DataGridViewWorkSheetList"
        Me.DataGridViewWorkSheetList.RowTemplate.Height = 27
        Me.DataGridViewWorkSheetList.Size = New System.Drawing.Size(481, 198)
        Me.DataGridViewWorkSheetList.TabIndex = 0
        '
        'UserControlWorkSheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainerWorkSheet)
        Me.Name = "UserControlWorkSheet"
        Me.Size = New System.Drawing.Size(667, 198)
        Me.SplitContainerWorkSheet.Panel1.ResumeLayout(False)
        Me.SplitContainerWorkSheet.Panel2.ResumeLayout(False)
        Me.SplitContainerWorkSheet.ResumeLayout(False)
        Me.GroupBoxWorkSheetSet.ResumeLayout(False)
        Me.GroupBoxWorkSheetSet.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DataGridViewWorkSheetList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainerWorkSheet As System.Windows.Forms.SplitContainer
    Friend WithEvents GroupBoxWorkSheetSet As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents DataGridViewWorkSheetList As WindowsControlLibrary.MyControls.YDataGridView
    Friend WithEvents LabelWorkDay As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxWorkDay As System.Windows.Forms.ComboBox
    Friend WithEvents LabelWorkPoint As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxWorkDayPoint As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxIsWorkSheetEnabled As System.Windows.Forms.ComboBox
    Friend WithEvents LabelIsWorkSheetValid As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxGpsWorkState As System.Windows.Forms.ComboBox
    Friend WithEvents LabelGpsWorkState As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents LabelStartTime As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxStartTime As System.Windows.Forms.ComboBox
    Friend WithEvents MaskedTextBoxWorkTime As System.Windows.Forms.MaskedTextBox
    Friend WithEvents LabelWorkTime As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ComboBoxPowerOffMod As System.Windows.Forms.ComboBox
    Friend WithEvents LabelPowerOffMod As WindowsControlLibrary.MyControls.YLabel
    Friend WithEvents ButtonUpdateData As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents ButtonSyncWithServer As WindowsControlLibrary.MyControls.YNButton
    Friend WithEvents GroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents RadioButtonClear As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSet As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonQuery As System.Windows.Forms.RadioButton

End Class
