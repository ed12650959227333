''' <summary>
''' Exposes a user-configuration form as plain properties, each reading or writing a child control
''' directly, so no value is kept separately and a read always returns what the user has currently
''' typed or checked.
''' </summary>
Public Class UserControlUserConfig


    Property UserConfigHeader() As String
        Get
            Return (Me.TextBoxUserCfgHeader.Text)
        End Get
        Set(ByVal value As String)
            Me.TextBoxUserCfgHeader.Text = value
        End Set
    End Property
    ''' <summary>
    ''' The false, true and zero strings come back exactly as entered, with no parsing or
    ''' validation, so an empty box yields an empty string.
    ''' </summary>
    Property userConfigFalse() As String
        Get
            Return (Me.TextBoxUserCfgFalse.Text)

        End Get
        Set(ByVal value As String)
            Me.TextBoxUserCfgFalse.Text = value
        End Set
    End Property
    Property userConfigTrue() As String
        Get
            Return (Me.TextBoxUserCfgTrue.Text)

        End Get
        Set(ByVal value As String)
            Me.TextBoxUserCfgTrue.Text = value
        End Set
    End Property
    Property userConfigZero() As String
        Get
            Return (Me.TextBoxUserCfgZero.Text)

        End Get
        Set(ByVal value As String)
            Me.TextBoxUserCfgZero.Text = value
        End Set
    End Property
    Property UserConfigIsEnable() As Boolean
        Get
            Return (Me.CheckBoxIsEnable.Checked)

        End Get
        Set(ByVal value As Boolean)
            Me.CheckBoxIsEnable.Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Sets the group box caption, which is separate from the header text box behind
    ''' UserConfigHeader.
    ''' </summary>
    Property DisplayHeader() As String
        Get
            Return (Me.GroupBoxUserConfig.Text)

        End Get
        Set(ByVal value As String)
            Me.GroupBoxUserConfig.Text = value
        End Set
    End Property

End Class
