''' <summary>
''' Lets the user enter a point name, longitude and latitude, writing each text box edit straight
''' into application settings and saving them. On load the boxes are filled from those settings. The
''' OK and Cancel buttons both raise valueChanged with a ManulInput built from the current settings
''' values, and the two differ only in BtnOk. Setting the ptname, Lng or Lat property also writes
''' its text box, so the new value reaches the settings through the same TextChanged path.
''' </summary>
Public Class UserControlmanulInputPointDialog
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Carries the settings values plus which button was pressed, and a new instance is built on
    ''' each click.
    ''' </summary>
    Public Class ManulInput
        Dim ptnameValue As String
        Dim lngValue As Single
        Dim latValue As Single
        Dim btnOKValue As Boolean

        Public Property ptname() As String
            Get
                Return ptnameValue
            End Get
            Set(ByVal value As String)
                ptnameValue = value
            End Set
        End Property

        Public Property Lng() As Single
            Get
                Return lngValue
            End Get
            Set(ByVal value As Single)
                lngValue = value
            End Set
        End Property

        Public Property Lat() As Single
            Get
                Return latValue
            End Get
            Set(ByVal value As Single)
                latValue = value
            End Set
        End Property

        ''' <summary>
        ''' True when raised from OK, False when raised from Cancel.
        ''' </summary>
        Public Property BtnOk() As Boolean
            Get
                Return btnOKValue
            End Get
            Set(ByVal value As Boolean)
                btnOKValue = value
            End Set
        End Property
    End Class

    '控件值改变事件
    Public Event valueChanged(ByVal sender As Object, ByVal e As ManulInput)

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        ' Values are read from My.Settings, which the TextChanged handlers keep in step with the
        ' boxes, not from this control's Lng, Lat or ptname backing fields.
        Dim mymanulInputValues As New ManulInput
        With mymanulInputValues
            .Lat = My.Settings.appLat
            .Lng = My.Settings.appLng
            .ptname = My.Settings.appPtName
            .BtnOk = True
        End With

        ' The clicked button is passed as sender, not this control.
        RaiseEvent valueChanged(sender, mymanulInputValues)
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        ' Same payload as OK except BtnOk, so handlers must check BtnOk to recognise a cancel.
        Dim mymanulInputValues As New ManulInput
        With mymanulInputValues
            .Lat = My.Settings.appLat
            .Lng = My.Settings.appLng
            .ptname = My.Settings.appPtName
            .BtnOk = False
        End With

        RaiseEvent valueChanged(sender, mymanulInputValues)
    End Sub

    Private Sub manulInputPointDialog_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Each assignment fires its box's TextChanged handler, which writes the same value back
        ' and saves the settings.
        TextBoxPtName.Text = My.Settings.appPtName
        TextBoxLng.Text = My.Settings.appLng
        TextBoxLat.Text = My.Settings.appLat
    End Sub

    Dim ptnameValue As String
    Public Property ptname() As String
        Get
            Return ptnameValue
        End Get
        Set(ByVal value As String)
            ptnameValue = value
            TextBoxPtName.Text = value
        End Set
    End Property

    Dim lngValue As Single
    Public Property Lng() As Single
        Get
            Return lngValue
        End Get
        Set(ByVal Value As Single)
            lngValue = Value
            ' CStr formats with the current culture, so the decimal separator depends on the
            ' machine's settings.
            TextBoxLng.Text = CStr(Value)
        End Set
    End Property

    Dim latValue As Single
    Public Property Lat() As Single
        Get
            Return latValue
        End Get
        Set(ByVal Value As Single)
            latValue = Value
            TextBoxLat.Text = CStr(Value)
        End Set
    End Property

    Private Sub TextBoxPtName_TextChanged(sender As Object, e As System.EventArgs) Handles TextBoxPtName.TextChanged
        Try
            ' Trim removes surrounding spaces only in the stored value; the box keeps them. Save
            ' runs on every change, so typing saves once per keystroke.
            My.Settings.appPtName = Trim(TextBoxPtName.Text)
            My.Settings.Save()
        Catch ex As Exception
            ' A failure in the assignment or in Save shows its message with the resource text
            ' appended and leaves the box as typed.
            MsgBox(ex.Message + My.Resources.appError)
        End Try
    End Sub

    Private Sub TextBoxLng_TextChanged(sender As Object, e As System.EventArgs) Handles TextBoxLng.TextChanged
        Try
            ' If the setting holds a number, text that does not convert, such as a lone "-" while
            ' typing, throws here and ends in the Catch.
            My.Settings.appLng = Trim(TextBoxLng.Text)
            My.Settings.Save()
        Catch ex As Exception
            MsgBox(ex.Message + My.Resources.appError)
        End Try
    End Sub

    Private Sub TextBoxLat_TextChanged(sender As Object, e As System.EventArgs) Handles TextBoxLat.TextChanged

        Try
            My.Settings.appLat = Trim(TextBoxLat.Text)
            My.Settings.Save()
        Catch ex As Exception
            MsgBox(ex.Message + My.Resources.appError)
        End Try
    End Sub

    Private Sub manulInputPointDialog_valueChanged(sender As System.Object, e As ManulInput) Handles Me.valueChanged

    End Sub
End Class
