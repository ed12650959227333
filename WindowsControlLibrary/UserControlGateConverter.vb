''' <summary>
''' Lets the user view and edit a listen port and two IP and port pairs, and lets the host set the
''' caption of each field. The input boxes start disabled when the control loads. One button
''' switches between two modes: 修改 enables the boxes, and 保存 checks that all three port boxes hold
''' integers, disables the boxes again and raises UserSaved with a StruGateConverterValue filled
''' from the typed properties.
''' </summary>
Public Class UserControlGateConverter

    ''' <summary>
    ''' 用户保存修改
    ''' </summary>
    Public Event UserSaved(ByVal sender As System.Object, ByVal sv As StruGateConverterValue)
    ''' <summary>
    ''' The button caption doubles as the mode flag, so changing either literal breaks the toggle;
    ''' any other caption does nothing.
    ''' </summary>
    Private Sub ButtonModify_Click(sender As Object, e As EventArgs) Handles ButtonModify.Click
        Select Case ButtonModify.Text
            Case "修改"
                SetEnableState(True)
                ButtonModify.Text = "保存"

            Case "保存"
                Dim p As Integer
                ' If any port box fails to parse, the method returns silently, leaving the boxes
                ' editable and the caption 保存 so the user can correct them; p only receives the
                ' parsed value.
                If Not Integer.TryParse(MaskedTextBoxListenPort.Text, p) OrElse
                   Not Integer.TryParse(MaskedTextBoxTmTransPort.Text, p) OrElse
                   Not Integer.TryParse(MaskedTextBoxTransPort.Text, p) Then Return
                SetEnableState(False)
                ButtonModify.Text = "修改"
                Dim sv As New StruGateConverterValue
                sv.listenPort = ListenPort
                sv.tmTransIP = TMTransIp
                sv.tmTransPort = TmTransPort
                sv.transIP = TransIP
                sv.transPort = TransPort
                ' The button's sender is forwarded, not Me.
                RaiseEvent UserSaved(sender, sv)
        End Select
    End Sub

    ''' <summary>
    ''' Only the five input boxes change; the labels and the button keep their state.
    ''' </summary>
    Public Sub SetEnableState(s As Boolean)
        MaskedTextBoxListenPort.Enabled = s
        TextBoxTMTransIp.Enabled = s
        TextBoxTransIp.Enabled = s
        MaskedTextBoxTmTransPort.Enabled = s
        MaskedTextBoxTransPort.Enabled = s
    End Sub

	Public Property GroupBoxLabel As String
		Get
			Return GroupBox1.Text
		End Get
		Set(value As String)
			GroupBox1.Text = value
		End Set
	End Property

	''' <summary>
	''' Get converts the box text with CInt, so "8080" gives 8080 but empty or non-numeric text
	''' throws; Set writes the number's text.
	''' </summary>
	Property TransPort As Integer
		Get
			Return CInt(MaskedTextBoxTransPort.Text)
		End Get
		Set(value As Integer)
			MaskedTextBoxTransPort.Text = CStr(value)
		End Set
	End Property

	Public Property TransPortLabel As String
		Get
			Return LabelTransPort.Text
		End Get
		Set(value As String)
			LabelTransPort.Text = value
		End Set
	End Property

	Public Property TransIP As String
		Get
			Return TextBoxTransIp.Text
		End Get
		Set(value As String)
			TextBoxTransIp.Text = value
		End Set
	End Property

	Public Property TransIPLabel As String
		Get
			Return LabelTransIp.Text
		End Get
		Set(value As String)
			LabelTransIp.Text = value
		End Set
	End Property

	Property TmTransPort As Integer
		Get
			Return CInt(MaskedTextBoxTmTransPort.Text)
		End Get
		Set(value As Integer)
			MaskedTextBoxTmTransPort.Text = CStr(value)
		End Set
	End Property

	Public Property TmTransPortLabel As String
		Get
			Return LabelTmTransPort.Text
		End Get
		Set(value As String)
			LabelTmTransPort.Text = value
		End Set
	End Property

	Public Property TMTransIp As String
		Get
			Return TextBoxTMTransIp.Text
		End Get
		Set(value As String)
			TextBoxTMTransIp.Text = value
		End Set
	End Property

	Public Property TMTransIpLabel As String
		Get
			Return LabelTmTransIp.Text
		End Get
		Set(value As String)
			LabelTmTransIp.Text = value
		End Set
	End Property

	Property ListenPort As Integer
		Get
			Return CInt(MaskedTextBoxListenPort.Text)
		End Get
		Set(value As Integer)
			MaskedTextBoxListenPort.Text = CStr(value)
		End Set
	End Property

	Public Property ListenPortLabel As String
		Get
			Return LabelListenPort.Text
		End Get
		Set(value As String)
			LabelListenPort.Text = value
		End Set
	End Property

	''' <summary>
	''' Starts read-only, so the user must press 修改 before any value can be edited.
	''' </summary>
	Private Sub UserControlGateConverter_Load(sender As Object, e As EventArgs) Handles Me.Load
		SetEnableState(False)
	End Sub
End Class
