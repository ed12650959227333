''' <summary>
''' User control that turns a sleep schedule, taken from whichever of three tabs is selected, into a
''' comma-separated parameter string. The constructor fills the seven per-day combo boxes with the
''' values 1 to 8. GetParaSet then reads the active tab and writes a leading mode code followed by
''' that tab's values into the para field. The standard tab's time digits come from
''' GetTimeStringFromMaskedTextBox.
''' </summary>
Public Class UserControlLongTimeControl

    ''' <summary>
    ''' Holds the last built string; if no case matches or an exception is thrown, GetParaSet
    ''' returns whatever value it held before, which may be Nothing.
    ''' </summary>
    Dim para As String
    Public Event UserSelectOk(ByVal sender As Object, ByVal para As String)
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou1)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou2)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou3)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou4)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou5)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou6)
        InitComboBoxUnIntervalSleep(ComboBoxUnIntervalSleepZhou7)
    End Sub
    Public Sub  InitComboBoxUnIntervalSleep(ByVal cmb As ComboBox)
        Dim itemList() As Integer = {1, 2, 3, 4, 5, 6, 7, 8}
        With cmb
            .DataSource = itemList
            ' Index 0 preselects 1, so each day starts with a value even if the user never touches
            ' it.
            .SelectedIndex = 0
        End With
    End Sub
    ''' <summary>
    '''得到设置参数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetParaSet() As String
        Try
            Select Case TabControlWorkMode.SelectedTab.Name
                Case "TabPageStandardSleepMode"
                    ' Mode 1 writes each day's CheckState as its integer value, ending with a
                    ' comma so the time digits follow directly.
                    para = 1 & "," & CheckBoxZhou1.CheckState & "," & CheckBoxZhou2.CheckState & "," & CheckBoxZhou3.CheckState & "," & CheckBoxZhou4.CheckState & "," & CheckBoxZhou5.CheckState & _
                         "," & CheckBoxZhou6.CheckState & "," & CheckBoxZhou7.CheckState & ","
                    ' The seven times are joined with no separators; each is fixed width because
                    ' unfilled positions become zeros.
                    para = para & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou1) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou2) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou3) & _
                        GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou4) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou5) & _
                        GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou6) & GetTimeStringFromMaskedTextBox(MaskedTextBoxZhou7)
                Case "TabPageIntervalSleepMode"
                    ' Mode 2 writes the base time as ten digits (hour, minute, day, month,
                    ' two-digit year), then the interval count.
                    para = "2," & DateTimePickerIntervalSleepBaseTime.Value.ToString("HHmmddMMyy") & "," & NumericUpDownIntervalSleep.Value
                Case "TabPageUnIntervalSleep"
                    ' These checks run in order and each overwrites para. Codes 3 to 5 append the
                    ' seven selected counts, while 6, 7 and 0 stand alone.
                    If RadioButtonDaDun.Checked Then para = "3," & ComboBoxUnIntervalSleepZhou1.SelectedItem & "," & ComboBoxUnIntervalSleepZhou2.SelectedItem & "," & ComboBoxUnIntervalSleepZhou3.SelectedItem & "," & ComboBoxUnIntervalSleepZhou4.SelectedItem & "," & ComboBoxUnIntervalSleepZhou5.SelectedItem & "," & ComboBoxUnIntervalSleepZhou6.SelectedItem & "," & ComboBoxUnIntervalSleepZhou7.SelectedItem
                    If RadioButtonNormal.Checked Then para = "4," & ComboBoxUnIntervalSleepZhou1.SelectedItem & "," & ComboBoxUnIntervalSleepZhou2.SelectedItem & "," & ComboBoxUnIntervalSleepZhou3.SelectedItem & "," & ComboBoxUnIntervalSleepZhou4.SelectedItem & "," & ComboBoxUnIntervalSleepZhou5.SelectedItem & "," & ComboBoxUnIntervalSleepZhou6.SelectedItem & "," & ComboBoxUnIntervalSleepZhou7.SelectedItem
                    If RadioButtonAlarm.Checked Then para = "5," & ComboBoxUnIntervalSleepZhou1.SelectedItem & "," & ComboBoxUnIntervalSleepZhou2.SelectedItem & "," & ComboBoxUnIntervalSleepZhou3.SelectedItem & "," & ComboBoxUnIntervalSleepZhou4.SelectedItem & "," & ComboBoxUnIntervalSleepZhou5.SelectedItem & "," & ComboBoxUnIntervalSleepZhou6.SelectedItem & "," & ComboBoxUnIntervalSleepZhou7.SelectedItem
                    If RadioButtonLoc.Checked Then para = "6"
                    If RadioButtonSat.Checked Then para = "7"
                    If RadioButtonGetMode.Checked = True Then para = "0"

            End Select
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ButtonOK_Click")
        End Try
        Return para
    End Function
    Public Function GetTimeStringFromMaskedTextBox(ByVal msk As MaskedTextBox) As String
        ' Literals are dropped and prompts are kept, then turned into 0, so "9_:3_" becomes
        ' "9030".
        Return msk.MaskedTextProvider.ToString(True, False).Replace(msk.PromptChar, "0"c)
    End Function
    Public Function GetHHmmDDMMyy(ByVal dt As DateTimePicker) As String
        Return dt.Value.ToString("HHmmddMMyy")
    End Function
End Class
