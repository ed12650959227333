' Makes a flat, borderless button drawn from a stretched background image. The image swaps to the
' press resource while the mouse is over the button and back to normal when it leaves.
Imports System.Drawing
Imports System.Windows.Forms
Namespace MyControls
Public Class YNButton
    Inherits System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()

        BackgroundImage = My.Resources.Resources.normal
        FlatStyle = FlatStyle.Flat
        BackgroundImageLayout = ImageLayout.Stretch
        ForeColor = Color.Black
        BackColor = Drawing.Color.Transparent

        With FlatAppearance
            .BorderSize = 0
            ' Transparent hover and press colours stop the flat style from tinting over the image.
            .MouseDownBackColor = Color.Transparent
            .MouseOverBackColor = Color.Transparent
        End With
    End Sub

    Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
        Get
            ' Hides the dotted focus rectangle even while the button has keyboard focus.
            Return False
        End Get
    End Property

    Protected Overloads Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        BackgroundImage = My.Resources.Resources.press
    End Sub

    Protected Overloads Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        BackgroundImage = My.Resources.Resources.normal
    End Sub
End Class
End Namespace
