' Edits the work-time schedules of eight work days and shows the points of the selected day in a
' read-only grid. The constructor creates the eight sheets, fills the selector combo boxes from
' enum names and a 20-minute time list, builds the grid columns and shows day 0. Choosing a day
' refills the grid and stores the 1-based day in SelectedWorkDay, and the update button writes a
' point built from the editors into both the sheet and its grid row. Start times are kept as
' "HHmm" in the sheets and shown as "HH:mm" in the grid. The radio buttons set SetMode, and the
' sync button only raises SyncWithServer for the host to act on.
Imports WindowsControlLibrary.TerminalWorkSheet
Public Class UserControlWorkSheet
    ''' <summary>
    ''' 与服务器同步按钮发生Click事件时，就会产生该事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Public Event SyncWithServer(ByVal sender As Object)
    ''' <summary>
    ''' VB array bounds are upper bounds, so this holds eight sheets at indices 0 to 7. Sheet i gets
    ''' WorkDayIndex i + 1, so WorkDayIndex is 1-based while the array is 0-based.
    ''' </summary>
    Private workDay(7) As ClassTerminalWorkSheet 'index从0开始
    Dim setModeValue As EnumCmdCorrectTimeMode2
    Dim selectedWorkDayValue As Integer
    Public Sub New()
        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        For i = 0 To workDay.Length - 1
            ' Each slot starts as Nothing, so it must get a new sheet before WorkDayIndex can be
            ' set on it.
            workDay.SetValue(New ClassTerminalWorkSheet, i)
            workDay(i).WorkDayIndex = i + 1
        Next

        ' The point selector offers indices 0 to 71, and this index also picks the grid row that
        ' the update button writes to.
        For i = 0 To 71
            ComboBoxWorkDayPoint.Items.Add(i)
        Next
        ComboBoxWorkDayPoint.SelectedIndex = 0
        With ComboBoxIsWorkSheetEnabled
            ' Binding the enum names makes SelectedItem a name string, which
            ' ButtonUpdateData_Click parses back with [Enum].Parse and SetWorkDayData sets through
            ' [Enum].GetName.
            .DataSource = [Enum].GetNames(GetType(EnumIsWorkSheetEnabled))
            .SelectedIndex = 0
        End With
        With ComboBoxGpsWorkState
            .DataSource = [Enum].GetNames(GetType(EnumGpsWorkStateForWorkSheet))
            .SelectedIndex = 0
        End With

        With ComboBoxPowerOffMod
            .DataSource = [Enum].GetNames(GetType(EnumPowerOffForWorkSheet))
            .SelectedIndex = 0
        End With
        Dim i1 = 0
        Dim v(71) As String
        ' The list starts at 00:00:01 today, and "HH:mm" drops the seconds, so it reads 00:00,
        ' 00:20 … 23:40, which is 72 entries. The last step ends at 23:40:01, so the date never
        ' rolls over.
        Dim d = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 1)
        While i1 < 72
            v(i1) = d.ToString("HH:mm")
            d = DateAdd(DateInterval.Minute, 20, d)
            i1 += 1
        End While

        With ComboBoxStartTime
            .DataSource = v
            .SelectedIndex = 0
        End With

        ' The column order here must match the order of the values passed to Rows.Add and
        ' SetValues later.
        With DataGridViewWorkSheetList
            .Columns.Clear()
            .Columns.Add(GetDataCol("sn", "序号", 70))
            .Columns.Add(GetDataCol("IsWorkSheetValid", "有效性", 80))
            .Columns.Add(GetDataCol("StartTime", "开机时间", 100))
            .Columns.Add(GetDataCol("GpsWorkState", "GPS工作状态", 120))
            .Columns.Add(GetDataCol("PowerOffMod", "关机触发条件", 130))
            .Columns.Add(GetDataCol("WorkTime", "运行时间", 100))

            .AllowUserToAddRows = False     '禁止用户添加行
            .AllowUserToDeleteRows = False   '禁止用户删除行
            .AllowUserToOrderColumns = False '禁止用户对列重新排序
            .AllowUserToResizeRows = False   '禁止用户调整行大小
            .MultiSelect = False             '禁止用户同时选中多行
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect 'DataGridView的选择模式为整行选择
            ' Cells can't be edited directly; points change only through the editors and the
            ' update button.
            .ReadOnly = True

        End With
       
        BatchFillDataGridView(0)


    End Sub
    ''' <summary>
    ''' 返回一个表列
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="header"></param>
    ''' <param name="width"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetDataCol(ByVal name As String, ByVal header As String, ByVal width As Integer) As DataGridViewColumn
        ' The columns are not sortable, so a row's position stays equal to its point index, which
        ' the update button and SetWorkDayData rely on when they address rows by index.
        Dim col As System.Windows.Forms.DataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        col.Name = name
        col.Width = width
        col.HeaderText = header
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        Return col
    End Function

    ''' <summary>
    ''' fill datagrid data of work day(index) 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ComboBoxWorkDay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxWorkDay.SelectedIndexChanged
        ' The day is 0-based for the array and 1-based in SelectedWorkDay; for example, the third
        ' entry gives index 2 and SelectedWorkDay 3.
        Me.BatchFillDataGridView(Me.ComboBoxWorkDay.SelectedIndex)
        SelectedWorkDay = Me.ComboBoxWorkDay.SelectedIndex + 1
    End Sub
    ''' <summary>
    ''' fill the datagrid view with work day(index) 
    ''' </summary>
    ''' <param name="index">work day index</param>
    ''' <remarks></remarks>
    Public Sub BatchFillDataGridView(ByVal index As Integer)
        ' Clears the rows, then adds one row per point in sheet order, with the row number as the
        ' "sn" cell. A Nothing sheet leaves the grid empty, and any exception, such as an index
        ' outside 0–7, is logged as critical and not rethrown.
        Try
            With DataGridViewWorkSheetList
                .Rows.Clear()
            End With
            Dim i = 0
            If Not workDay(index) Is Nothing Then
                While i < workDay(index).workSheetPoint.Length()
                    Dim p = workDay(index).workSheetPoint(i)
                    DataGridViewWorkSheetList.Rows.Add(i, p.workProperty.IsWorkSheetEnabled, ConvertStartTimeToDG(p.StartTime), p.workProperty.GpsWorkState, p.workProperty.PowerOffMod, p.WorkTime)
                    i = i + 1

                End While
            End If
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "BatchFillDataGridView")
        End Try
    End Sub
    ''' <summary>
    ''' 把"0000"标准格式开机时间转化为datagrid view的"开机时间"列显示的标准格式"00:00"
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertStartTimeToDG(ByVal s As String) As String
        ' Mid is 1-based, so "0720" becomes "07" + ":" + "20" = "07:20".
        Return Mid(s, 1, 2) + ":" + Mid(s, 3, 2)
    End Function
    ''' <summary>
    ''' 把datagrid view的"开机时间"列显示的标准格式"00:00"转化为"0000"
    ''' </summary>
    ''' <param name="s"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConvertStartTimeToClass(ByVal s As String) As String
        ' This is the inverse of ConvertStartTimeToDG, turning "07:20" into "0720".
        Return s.Replace(":", "")
    End Function
    ''' <summary>
    ''' 更新点信息到workDay对象
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonUpdateData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUpdateData.Click
        Try

            Dim indexOfWorkDay As Integer = Me.ComboBoxWorkDay.SelectedIndex
            Dim indexOfWorkDayPoint As Integer = Me.ComboBoxWorkDayPoint.SelectedIndex
            ' A new point is built each time rather than editing the stored one, so UpdateData
            ' receives a complete replacement for the selected index.
            Dim workPoint As ClassTerminalWorkSheetPoint = New ClassTerminalWorkSheetPoint
            Dim wp As ClassTerminalWorkSheetProperty = New ClassTerminalWorkSheetProperty
            With wp
                .GpsWorkState = [Enum].Parse(GetType(EnumGpsWorkStateForWorkSheet), ComboBoxGpsWorkState.SelectedItem)
                .IsWorkSheetEnabled = [Enum].Parse(GetType(EnumIsWorkSheetEnabled), ComboBoxIsWorkSheetEnabled.SelectedItem)
                .PowerOffMod = [Enum].Parse(GetType(EnumPowerOffForWorkSheet), ComboBoxPowerOffMod.SelectedItem)
            End With

            With workPoint
                ' The time is stored as "HHmm", so "13:40" becomes "1340".
                .StartTime = ComboBoxStartTime.SelectedItem.ToString.Replace(":", "")
                .workProperty = wp
                .WorkTime = MaskedTextBoxWorkTime.Text
                ' The sheet is updated before the grid, so if grid row indexOfWorkDayPoint does
                ' not exist, the sheet keeps the change, the grid does not show it, and the
                ' exception is only logged.
                .PointIndex = indexOfWorkDayPoint
            End With
            '更新参数workPoint到workDay对象
            workDay(indexOfWorkDay).UpdateData(workPoint, indexOfWorkDayPoint)
            '重新显示到DataGridView中

            DataGridViewWorkSheetList.Rows(indexOfWorkDayPoint).SetValues(indexOfWorkDayPoint, workPoint.workProperty.IsWorkSheetEnabled, ConvertStartTimeToDG(workPoint.StartTime), workPoint.workProperty.GpsWorkState, workPoint.workProperty.PowerOffMod, workPoint.WorkTime)
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonUpdateData_Click")
        End Try
    End Sub

    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Public Function GetWorkDayData() As ClassTerminalWorkSheet()
        ' Returns the control's own array rather than a copy, so callers that change its sheets
        ' change what this control holds.
        Return workDay
    End Function

    ''' <summary>
    ''' set whole work sheets
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    Public Sub SetWorkDayData(ByVal value() As ClassTerminalWorkSheet)
        ' Only the array reference is replaced, and the grid shows old values until
        ' BatchFillDataGridView runs again, for example on a day change.
        workDay = value
    End Sub

    ''' <summary>
    ''' set one work sheet specified by value.WorkDayIndex 
    ''' </summary>
    ''' <param name="value">new work sheet to be set</param>
    ''' <remarks></remarks>
    Public Sub SetWorkDayData(ByVal value As ClassTerminalWorkSheet)
        Try
            ' WorkDayIndex is 1-based, so day 3 goes into slot 2 and selects combo entry 2. If
            ' that changes the selection, SelectedIndexChanged refills the grid and updates
            ' SelectedWorkDay.
            workDay(value.WorkDayIndex - 1) = value
            ComboBoxWorkDay.SelectedIndex = value.WorkDayIndex - 1
            ComboBoxWorkDayPoint.SelectedIndex = 0
            ' The editors show point 0 because the point selector was just reset to 0.
            ComboBoxGpsWorkState.SelectedItem = [Enum].GetName(GetType(EnumGpsWorkStateForWorkSheet), value.workSheetPoint(0).workProperty.GpsWorkState)
            ComboBoxIsWorkSheetEnabled.SelectedItem = [Enum].GetName(GetType(EnumIsWorkSheetEnabled), value.workSheetPoint(0).workProperty.IsWorkSheetEnabled)
            ComboBoxPowerOffMod.SelectedItem = [Enum].GetName(GetType(EnumPowerOffForWorkSheet), value.workSheetPoint(0).workProperty.PowerOffMod)
            ' The time is converted back to "HH:mm" so it can match an entry of the 20-minute
            ' list.
            ComboBoxStartTime.SelectedItem = ConvertStartTimeToDG(value.workSheetPoint(0).StartTime)
            MaskedTextBoxWorkTime.Text = value.workSheetPoint(0).WorkTime
            With value
                Dim i = 0
                ' Existing rows are overwritten by index rather than added, so the grid must
                ' already have at least as many rows as the sheet has points.
                While i < value.workSheetPoint.Length
                    Dim p = value.workSheetPoint(i)
                    DataGridViewWorkSheetList.Rows(i).SetValues(i, p.workProperty.IsWorkSheetEnabled, ConvertStartTimeToDG(p.StartTime), p.workProperty.GpsWorkState, p.workProperty.PowerOffMod, p.WorkTime)
                    i = i + 1
                End While
            End With

        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "SetWorkDayData")
        End Try
    End Sub

    Private Sub ButtonSyncWithServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSyncWithServer.Click
        ' Forwards the button as sender; handlers can read SetMode, SelectedWorkDay and
        ' GetWorkDayData to build their request.
        RaiseEvent SyncWithServer(sender)
    End Sub

    ''' <summary>
    ''' 执行与服务器同步时的命令模式码
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SetMode() As EnumCmdCorrectTimeMode2
        Get
            Return setModeValue
        End Get
        Set(ByVal value As EnumCmdCorrectTimeMode2)
            setModeValue = value
        End Set
    End Property

    ''' <summary>
    ''' 当前选择TAB页面的工作日
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedWorkDay() As Integer
        Get
            ' This is 0 until ComboBoxWorkDay first changes selection, after which it holds the
            ' 1-based day.
            Return selectedWorkDayValue
        End Get
        Set(ByVal value As Integer)
            selectedWorkDayValue = value
        End Set
    End Property
    Private Sub RadioButtonQuery_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonQuery.CheckedChanged
        ' The button being unchecked also raises CheckedChanged, so only the one that became
        ' checked writes SetMode.
        If RadioButtonQuery.Checked Then

            Me.SetMode = EnumCmdCorrectTimeMode2.查询设置
        End If
    End Sub


    Private Sub RadioButtonSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSet.CheckedChanged
        If RadioButtonSet.Checked Then

            ' Selecting set mode means the sync sends work time points for the work days.
            Me.SetMode = EnumCmdCorrectTimeMode2.设置8种类型工作日的工作时间点
        End If
    End Sub

    Private Sub RadioButtonClear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonClear.CheckedChanged
        If RadioButtonClear.Checked Then

            ' Selecting clear mode means the sync clears the time points of one work-day type.
            Me.SetMode = EnumCmdCorrectTimeMode2.清除某类型工作日工作时间点
        End If
    End Sub
End Class
