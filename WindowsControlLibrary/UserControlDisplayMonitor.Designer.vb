<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlDisplayMonitor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlDisplayMonitor))
        Me.CheckBoxcolLongtitude = New System.Windows.Forms.CheckBox()
        Me.CheckBoxcolLatitude = New System.Windows.Forms.CheckBox()
        Me.CheckBoxcolAngle = New System.Windows.Forms.CheckBox()
        Me.CheckBoxColAreaName = New System.Windows.Forms.CheckBox()
        Me.CheckBoxcolInterval = New System.Windows.Forms.CheckBox()
        Me.CheckBoxcolIsValide = New System.Windows.Forms.CheckBox()
        Me.CheckBoxcolIsOnline = New System.Windows.Forms.CheckBox()
        Me.CheckBoxColumnIsLoadOn = New System.Windows.Forms.CheckBox()
        Me.CheckBoxColumnTerminalID = New System.Windows.Forms.CheckBox()
        Me.CheckBoxColumnMemo = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New WindowsControlLibrary.MyControls.YGroupBox()
        Me.CheckBoxColVol = New System.Windows.Forms.CheckBox()
        Me.CheckBoxColAltitude = New System.Windows.Forms.CheckBox()
        Me.CheckBoxColTemp = New System.Windows.Forms.CheckBox()
        Me.CheckBoxColDistance = New System.Windows.Forms.CheckBox()
        Me.CheckBoxColOil = New System.Windows.Forms.CheckBox()
        Me.CheckBoxWeight = New System.Windows.Forms.CheckBox()
        Me.CheckBoxPresure = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxcolLongtitude
        '
        Me.CheckBoxcolLongtitude.AutoSize = True
        Me.CheckBoxcolLongtitude.Location = New System.Drawing.Point(13, 25)
        Me.CheckBoxcolLongtitude.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxcolLongtitude.Name = "CheckBoxcolLongtitude"
        Me.CheckBoxcolLongtitude.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxcolLongtitude.TabIndex = 0
        Me.CheckBoxcolLongtitude.Text = "经度"
        Me.CheckBoxcolLongtitude.UseVisualStyleBackColor = True
        '
        'CheckBoxcolLatitude
        '
        Me.CheckBoxcolLatitude.AutoSize = True
        Me.CheckBoxcolLatitude.Location = New System.Drawing.Point(83, 25)
        Me.CheckBoxcolLatitude.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxcolLatitude.Name = "CheckBoxcolLatitude"
        Me.CheckBoxcolLatitude.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxcolLatitude.TabIndex = 1
        Me.CheckBoxcolLatitude.Text = "纬度"
        Me.CheckBoxcolLatitude.UseVisualStyleBackColor = True
        '
        'CheckBoxcolAngle
        '
        Me.CheckBoxcolAngle.AutoSize = True
        Me.CheckBoxcolAngle.Location = New System.Drawing.Point(153, 25)
        Me.CheckBoxcolAngle.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxcolAngle.Name = "CheckBoxcolAngle"
        Me.CheckBoxcolAngle.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxcolAngle.TabIndex = 2
        Me.CheckBoxcolAngle.Text = "方向"
        Me.CheckBoxcolAngle.UseVisualStyleBackColor = True
        '
        'CheckBoxColAreaName
        '
        Me.CheckBoxColAreaName.AutoSize = True
        Me.CheckBoxColAreaName.Location = New System.Drawing.Point(223, 25)
        Me.CheckBoxColAreaName.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColAreaName.Name = "CheckBoxColAreaName"
        Me.CheckBoxColAreaName.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxColAreaName.TabIndex = 3
        Me.CheckBoxColAreaName.Text = "所在地"
        Me.CheckBoxColAreaName.UseVisualStyleBackColor = True
        '
        'CheckBoxcolInterval
        '
        Me.CheckBoxcolInterval.AutoSize = True
        Me.CheckBoxcolInterval.Location = New System.Drawing.Point(13, 55)
        Me.CheckBoxcolInterval.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxcolInterval.Name = "CheckBoxcolInterval"
        Me.CheckBoxcolInterval.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxcolInterval.TabIndex = 4
        Me.CheckBoxcolInterval.Text = "间隔"
        Me.CheckBoxcolInterval.UseVisualStyleBackColor = True
        '
        'CheckBoxcolIsValide
        '
        Me.CheckBoxcolIsValide.AutoSize = True
        Me.CheckBoxcolIsValide.Location = New System.Drawing.Point(83, 55)
        Me.CheckBoxcolIsValide.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxcolIsValide.Name = "CheckBoxcolIsValide"
        Me.CheckBoxcolIsValide.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxcolIsValide.TabIndex = 5
        Me.CheckBoxcolIsValide.Text = "有效"
        Me.CheckBoxcolIsValide.UseVisualStyleBackColor = True
        '
        'CheckBoxcolIsOnline
        '
        Me.CheckBoxcolIsOnline.AutoSize = True
        Me.CheckBoxcolIsOnline.Location = New System.Drawing.Point(153, 55)
        Me.CheckBoxcolIsOnline.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxcolIsOnline.Name = "CheckBoxcolIsOnline"
        Me.CheckBoxcolIsOnline.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxcolIsOnline.TabIndex = 6
        Me.CheckBoxcolIsOnline.Text = "在线"
        Me.CheckBoxcolIsOnline.UseVisualStyleBackColor = True
        '
        'CheckBoxColumnIsLoadOn
        '
        Me.CheckBoxColumnIsLoadOn.AutoSize = True
        Me.CheckBoxColumnIsLoadOn.Location = New System.Drawing.Point(223, 55)
        Me.CheckBoxColumnIsLoadOn.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColumnIsLoadOn.Name = "CheckBoxColumnIsLoadOn"
        Me.CheckBoxColumnIsLoadOn.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxColumnIsLoadOn.TabIndex = 7
        Me.CheckBoxColumnIsLoadOn.Text = "载客"
        Me.CheckBoxColumnIsLoadOn.UseVisualStyleBackColor = True
        '
        'CheckBoxColumnTerminalID
        '
        Me.CheckBoxColumnTerminalID.AutoSize = True
        Me.CheckBoxColumnTerminalID.Location = New System.Drawing.Point(83, 115)
        Me.CheckBoxColumnTerminalID.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColumnTerminalID.Name = "CheckBoxColumnTerminalID"
        Me.CheckBoxColumnTerminalID.Size = New System.Drawing.Size(74, 19)
        Me.CheckBoxColumnTerminalID.TabIndex = 9
        Me.CheckBoxColumnTerminalID.Text = "终端号"
        Me.CheckBoxColumnTerminalID.UseVisualStyleBackColor = True
        '
        'CheckBoxColumnMemo
        '
        Me.CheckBoxColumnMemo.AutoSize = True
        Me.CheckBoxColumnMemo.Location = New System.Drawing.Point(223, 115)
        Me.CheckBoxColumnMemo.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColumnMemo.Name = "CheckBoxColumnMemo"
        Me.CheckBoxColumnMemo.Size = New System.Drawing.Size(89, 19)
        Me.CheckBoxColumnMemo.TabIndex = 10
        Me.CheckBoxColumnMemo.Text = "到期信息"
        Me.CheckBoxColumnMemo.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroupBox1.Controls.Add(Me.CheckBoxPresure)
        Me.GroupBox1.Controls.Add(Me.CheckBoxWeight)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColVol)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColAltitude)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColTemp)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColDistance)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColOil)
        Me.GroupBox1.Controls.Add(Me.CheckBoxcolInterval)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColumnMemo)
        Me.GroupBox1.Controls.Add(Me.CheckBoxcolLongtitude)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColumnTerminalID)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColumnIsLoadOn)
        Me.GroupBox1.Controls.Add(Me.CheckBoxcolIsValide)
        Me.GroupBox1.Controls.Add(Me.CheckBoxcolIsOnline)
        Me.GroupBox1.Controls.Add(Me.CheckBoxcolLatitude)
        Me.GroupBox1.Controls.Add(Me.CheckBoxcolAngle)
        Me.GroupBox1.Controls.Add(Me.CheckBoxColAreaName)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(0, 4, 0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.Size = New System.Drawing.Size(349, 163)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "显示列"
        '
        'CheckBoxColVol
        '
        Me.CheckBoxColVol.AutoSize = True
        Me.CheckBoxColVol.Location = New System.Drawing.Point(13, 115)
        Me.CheckBoxColVol.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColVol.Name = "CheckBoxColVol"
        Me.CheckBoxColVol.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxColVol.TabIndex = 15
        Me.CheckBoxColVol.Text = "电压"
        Me.CheckBoxColVol.UseVisualStyleBackColor = True
        '
        'CheckBoxColAltitude
        '
        Me.CheckBoxColAltitude.AutoSize = True
        Me.CheckBoxColAltitude.Location = New System.Drawing.Point(223, 85)
        Me.CheckBoxColAltitude.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColAltitude.Name = "CheckBoxColAltitude"
        Me.CheckBoxColAltitude.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxColAltitude.TabIndex = 14
        Me.CheckBoxColAltitude.Text = "高度"
        Me.CheckBoxColAltitude.UseVisualStyleBackColor = True
        '
        'CheckBoxColTemp
        '
        Me.CheckBoxColTemp.AutoSize = True
        Me.CheckBoxColTemp.Location = New System.Drawing.Point(153, 85)
        Me.CheckBoxColTemp.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColTemp.Name = "CheckBoxColTemp"
        Me.CheckBoxColTemp.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxColTemp.TabIndex = 13
        Me.CheckBoxColTemp.Text = "温度"
        Me.CheckBoxColTemp.UseVisualStyleBackColor = True
        '
        'CheckBoxColDistance
        '
        Me.CheckBoxColDistance.AutoSize = True
        Me.CheckBoxColDistance.Location = New System.Drawing.Point(83, 85)
        Me.CheckBoxColDistance.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColDistance.Name = "CheckBoxColDistance"
        Me.CheckBoxColDistance.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxColDistance.TabIndex = 12
        Me.CheckBoxColDistance.Text = "里程"
        Me.CheckBoxColDistance.UseVisualStyleBackColor = True
        '
        'CheckBoxColOil
        '
        Me.CheckBoxColOil.AutoSize = True
        Me.CheckBoxColOil.Location = New System.Drawing.Point(13, 85)
        Me.CheckBoxColOil.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBoxColOil.Name = "CheckBoxColOil"
        Me.CheckBoxColOil.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxColOil.TabIndex = 11
        Me.CheckBoxColOil.Text = "油耗"
        Me.CheckBoxColOil.UseVisualStyleBackColor = True
        '
        'CheckBoxWeight
        '
        Me.CheckBoxWeight.AutoSize = True
        Me.CheckBoxWeight.Location = New System.Drawing.Point(13, 145)
        Me.CheckBoxWeight.Name = "CheckBoxWeight"
        Me.CheckBoxWeight.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxWeight.TabIndex = 16
        Me.CheckBoxWeight.Text = "重量"
        Me.CheckBoxWeight.UseVisualStyleBackColor = True
        '
        'CheckBoxPresure
        '
        Me.CheckBoxPresure.AutoSize = True
        Me.CheckBoxPresure.Location = New System.Drawing.Point(83, 145)
        Me.CheckBoxPresure.Name = "CheckBoxPresure"
        Me.CheckBoxPresure.Size = New System.Drawing.Size(59, 19)
        Me.CheckBoxPresure.TabIndex = 17
        Me.CheckBoxPresure.Text = "压力"
        Me.CheckBoxPresure.UseVisualStyleBackColor = True
        '
        'UserControlDisplayMonitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "UserControlDisplayMonitor"
        Me.Size = New System.Drawing.Size(349, 163)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CheckBoxcolLongtitude As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxcolLatitude As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxcolAngle As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxColAreaName As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxcolInterval As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxcolIsValide As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxcolIsOnline As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxColumnIsLoadOn As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxColumnTerminalID As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxColumnMemo As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As WindowsControlLibrary.MyControls.YGroupBox
    Friend WithEvents CheckBoxColVol As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxColAltitude As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxColTemp As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxColDistance As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxColOil As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxPresure As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxWeight As System.Windows.Forms.CheckBox

End Class
