''' <summary>
''' A user control that lets the user pick a serial port and its settings from combo boxes, opens or
''' closes the port with one button, and passes the port's events on to the host. Each combo box's
''' TextChanged handler copies its text into a field or property. ButtonOC_Click builds a new
''' SerialPort from those values when opening. SetButtonText then switches the button caption
''' between "打开" and "关闭" and locks the settings while the port is open, so the caption itself
''' records the state the click handler switches on. Exceptions are reported through RecError
''' instead of being thrown.
''' </summary>
Public Class UserControlComList
    ''' <summary>
    ''' 串口选择列表
    ''' </summary>
    ''' <remarks></remarks>


    Public Enum EnumBaudrates
        _9600 = 9600
        _19200 = 19200
        _38400 = 38400
        _57600 = 57600
        _115200 = 115200
    End Enum
    ''' <summary>
    ''' WithEvents ties the portValue_* handlers below to whatever SerialPort this field holds, and
    ''' reassigning the field on opening moves those handlers to the new instance.
    ''' </summary>
    Private WithEvents portValue As New IO.Ports.SerialPort

    Private portNameValue As String = Nothing
    ''' <summary>
    ''' Set only by ComboBoxComList_TextChanged once the text matches an existing port name; while
    ''' it is still Nothing, opening does nothing.
    ''' </summary>
    Public Property PortName() As String
        Get
            Return portNameValue
        End Get
        Set(ByVal value As String)
            portNameValue = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the instance currently held; because opening replaces it, a reference taken earlier
    ''' keeps pointing at the old, closed port.
    ''' </summary>
    Public Function Port() As System.IO.Ports.SerialPort
        Return portValue
    End Function

    Public Event RecError(ByVal o As Object, ByVal errorStr As String) '错误消息反馈
    ''' <summary>
    ''' 更新所有串口
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UserControlComList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            With My.Computer.Ports
                ComboBoxComList.DataSource = .SerialPortNames
                ' Selecting the first name changes the box text, which lets the TextChanged
                ' handler copy it into PortName; with no ports the box stays empty.
                If .SerialPortNames.Count > 0 Then ComboBoxComList.SelectedIndex = 0
                ComboBoxCrcBit.DataSource = [Enum].GetValues(GetType(IO.Ports.Parity))
                ' GetValues lists members in value order, so index 0 is Parity.None.
                ComboBoxCrcBit.SelectedIndex = 0
                ' The integer becomes the text "8", which the TextChanged handler converts back
                ' into DataBits.
                ComboBoxDataBits.Text = 8
                ComboBoxStopBit.DataSource = [Enum].GetValues(GetType(IO.Ports.StopBits))
                ' In value order StopBits reads None, One, Two, OnePointFive, so index 1 selects
                ' StopBits.One.
                ComboBoxStopBit.SelectedIndex = 1
            End With
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Form Init
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        InitializeComponent()
        ' Names rather than values are bound so that SelectedItem is a string Enum.Parse can read
        ' when the port is opened; filling the list in the constructor makes it exist before Load.
        ComboBoxHs.DataSource = [Enum].GetNames(GetType(IO.Ports.Handshake))
    End Sub

    ''' <summary>
    ''' Stays 9600 until the baud rate box produces numeric text.
    ''' </summary>
    Private baudRate As Integer = EnumBaudrates._9600
    ''' <summary>
    ''' These three stay at their type defaults (0) until Load selects the combo boxes and their
    ''' handlers assign real values.
    ''' </summary>
    Private portParityValue As IO.Ports.Parity
    Private portStopBitsValue As IO.Ports.StopBits
    Private dataBitsValue As Integer
    Public Property PortParity() As IO.Ports.Parity
        Get
            Return portParityValue
        End Get
        Set(ByVal value As System.IO.Ports.Parity)
            portParityValue = value
        End Set
    End Property
    Public Property PortStopBits() As IO.Ports.StopBits
        Get
            Return portStopBitsValue
        End Get
        Set(ByVal value As System.IO.Ports.StopBits)
            portStopBitsValue = value
        End Set
    End Property
    Public Property DataBits() As Integer
        Get
            Return dataBitsValue
        End Get
        Set(ByVal value As Integer)
            dataBitsValue = value
        End Set
    End Property
    ''' <summary>
    ''' 打开和关闭串口
    ''' </summary>
    ''' <remarks></remarks>
    Public Event HandShake(ByVal sender As Object, ByVal hsStr As String)
    Private Sub ButtonOC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOC.Click
        Try
            ' The caption, kept in step by SetButtonText, decides whether this click opens or
            ' closes the port.
            Select Case ButtonOC.Text
                Case "打开"
                    With My.Computer.Ports
                        If PortName IsNot Nothing Then
                            ' Closes the previous instance before a new one is created, taking the
                            ' settings in the order name, baud, parity, data bits, stop bits.
                            portValue.Close()
                            portValue = New System.IO.Ports.SerialPort(PortName, baudRate, PortParity, DataBits, PortStopBits)
                            With portValue
                                ' Handshake is read from the combo box at this moment rather than
                                ' cached like the other settings.
                                .Handshake = [Enum].Parse(GetType(IO.Ports.Handshake), ComboBoxHs.SelectedItem)
                                RaiseEvent HandShake(sender, ComboBoxHs.SelectedItem)
                            End With
                            portValue.Open()
                        End If
                    End With
                Case "关闭"
                    With My.Computer.Ports
                        portValue.Close()
                    End With
            End Select
            ' Runs after both branches, and also when no port name was set, so the caption follows
            ' IsOpen even when nothing was opened.
            SetButtonText()
            '串口控件在串口打开或关闭时发生
            RaiseEvent portStatusChanged(New Object, PortName, portValue.IsOpen, portValue) '如果串口状态发生改变，则发出串口状态改变事件，用户程序可以捕捉这个事件
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub
    Public Sub SetButtonText()
        ' Named constants make the Select Case on IsOpen read as port states. The settings boxes
        ' are enabled only while the port is closed, so they cannot change under an open port.
        Const Open As Boolean = True
        Const Close As Boolean = Not Open
        Try
            If portValue IsNot Nothing Then
                Select Case portValue.IsOpen
                    Case Close
                        ButtonOC.Text = "打开"
                        SetComponetState(Open)
                    Case Open
                        ButtonOC.Text = "关闭"
                        SetComponetState(Close)
                End Select
            End If
        Catch ex As Exception
            RaiseEvent RecError(New Object, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Enables or disables all six settings boxes together; ButtonOC itself is left enabled.
    ''' </summary>
    Public Sub SetComponetState(ByVal b As Boolean)
        With Me
            .ComboBoxBaudrate.Enabled = b
            .ComboBoxComList.Enabled = b
            .ComboBoxCrcBit.Enabled = b
            .ComboBoxDataBits.Enabled = b
            .ComboBoxStopBit.Enabled = b
            .ComboBoxHs.Enabled = b
        End With
    End Sub
    ''' 将收到的字节送至显示窗体
    ''' <summary>
    ''' 向Form中的控件更新数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub portValue_DataReceived(ByVal sender As Object, ByVal e As IO.Ports.SerialDataReceivedEventArgs) Handles portValue.DataReceived
        With portValue
            ' Allocates at least 4096 bytes, then reads no more than what is pending. For example,
            ' with 10 bytes waiting the array is 4096 long, Read returns up to 10, and Resize
            ' trims the array to the count actually read.
            Dim buffer(Math.Max(.BytesToRead, 4096) - 1) As Byte
            Dim count As Integer = .Read(buffer, 0, Math.Min(.BytesToRead, buffer.Length))
            Array.Resize(buffer, count)
            ' SerialPort raises DataReceived on a secondary thread, so portDataReceived handlers
            ' run there too and must marshal any UI work.
            RaiseEvent portDataReceived(sender, e, buffer, PortName)

        End With
    End Sub
    ''' <summary>
    ''' 串口对象被删除时发生。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub portValue_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles portValue.Disposed
        ' Forwards the disposal with the selected port name added, as the two handlers below do
        ' for errors and pin changes.
        RaiseEvent portDisposed(sender, e, PortName)
    End Sub
    ''' <summary>
    ''' 串口驱动程序引发错误时发生
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub portValue_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles portValue.ErrorReceived
        RaiseEvent portErrorReceived(sender, e, PortName)
    End Sub
    ''' <summary>
    ''' 更新Form中控件的状态
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub portValue_PinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles portValue.PinChanged
        RaiseEvent portPinChanged(sender, e, PortName)
    End Sub

    Public Event portDataReceived(ByVal sender As Object, ByVal e As IO.Ports.SerialDataReceivedEventArgs, ByVal buff As Byte(), ByVal portName As String)
    Public Event portDisposed(ByVal sender As Object, ByVal e As EventArgs, ByVal portName As String)
    Public Event portErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs, ByVal portName As String)
    Public Event portPinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs, ByVal portName As String)
    ''' <summary>
    ''' status carries IsOpen after the click and sp the current instance; sender is a new Object
    ''' rather than this control.
    ''' </summary>
    Public Event portStatusChanged(ByVal sender As Object, ByVal portName As String, ByVal status As Boolean, ByVal sp As System.IO.Ports.SerialPort)

    Private Sub ComboBoxComList_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxComList.TextChanged
        Try
            Dim str = ComboBoxComList.Text
            With My.Computer.Ports
                ' Checks the text against the ports present now; rejected text leaves PortName at
                ' its previous value.
                If .SerialPortNames.Count = 0 Then
                    MsgBox("没有串口?", MsgBoxStyle.Critical)
                ElseIf Not .SerialPortNames.Contains(str) Then
                    MsgBox("必须选择一个，不能修改名称", MsgBoxStyle.Critical)
                Else
                    PortName = str
                End If
            End With
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxBaudrate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxBaudrate.TextChanged
        Try
            ' The text is converted implicitly to Integer; non-numeric text throws, is reported
            ' through RecError, and baudRate keeps its old value.
            baudRate = ComboBoxBaudrate.Text
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxCrcBit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxCrcBit.TextChanged
        Try
            ' Parses the displayed enum name, so "Even" becomes Parity.Even; unknown text throws
            ' and leaves PortParity unchanged.
            PortParity = [Enum].Parse(GetType(IO.Ports.Parity), ComboBoxCrcBit.Text)
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxDataBits_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxDataBits.TextChanged
        Try
            ' Uses the same implicit conversion as the baud rate, so "8" gives 8.
            DataBits = ComboBoxDataBits.Text
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    Private Sub ComboBoxStopBit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxStopBit.TextChanged
        Try
            ' Parses the displayed name, so "One" gives StopBits.One.
            PortStopBits = [Enum].Parse(GetType(System.IO.Ports.StopBits), ComboBoxStopBit.Text)
        Catch ex As Exception
            RaiseEvent RecError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The handshake choice is not cached here, because ButtonOC_Click reads
    ''' ComboBoxHs.SelectedItem when opening.
    ''' </summary>
    Private Sub ComboBoxHs_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxHs.SelectedIndexChanged

    End Sub

    Private Sub ComboBoxHs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxHs.SelectionChangeCommitted

    End Sub
End Class
