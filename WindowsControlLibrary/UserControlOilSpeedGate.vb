''' <summary>
''' Exposes four 16-bit unsigned gate values, each backed by its own masked text box. Setters write
''' the number into the box as text, and getters parse it back through CheckTextValue, so reading a
''' property can rewrite the box's text to 10.
''' </summary>
Public Class UserControlOilSpeedGate

    Public Property OilAddGate As UInt16
        Get
            Return CheckTextValue(Me.MaskedTextBoxOilAddGate)
        End Get
        Set(value As UInt16)
            ' The UInt16 is implicitly converted to its decimal text, e.g. 250 becomes "250".
            Me.MaskedTextBoxOilAddGate.Text = value
        End Set
    End Property

    Public Property OilSubGate As UInt16
        Get
            Return CheckTextValue(Me.MaskedTextBoxOilSubGate)
        End Get
        Set(value As UInt16)
            Me.MaskedTextBoxOilSubGate.Text = value
        End Set
    End Property

    Public Property OverSpeedGate As UInt16
        Get
            Return CheckTextValue(Me.MaskedTextBoxOverspeedGate)
        End Get
        Set(value As UInt16)
            Me.MaskedTextBoxOverspeedGate.Text = value
        End Set
    End Property

    Public Property LowSpeedGate As UInt16
        Get
            Return CheckTextValue(Me.MaskedTextBoxLowSpeedGate)
        End Get
        Set(value As UInt16)
            Me.MaskedTextBoxLowSpeedGate.Text = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the box's text as a UInt16 and falls back to 10, writing 10 into the box as well.
    ''' </summary>
    Private Function CheckTextValue(ByVal msk As MaskedTextBox) As UInt16
        Dim value = msk.Text

        If value Is Nothing Then
            msk.Text = 10
            Return 10
        Else
            ' Text of exactly 10 characters, e.g. "1234567890", is replaced by 10 without parsing.
            If value.Length = 10 Then
                msk.Text = 10
                Return 10
            End If
            Try
                ' CUShort throws on empty or non-numeric text or values above 65535, such as
                ' "70000"; the Catch turns each case into 10.
                Return CUShort(value)
            Catch ex As Exception
                msk.Text = 10
                Return 10
            End Try

        End If
    End Function
End Class
