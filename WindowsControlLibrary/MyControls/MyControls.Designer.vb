Imports System.Drawing.Drawing2D
Namespace MyControls
Public Class YPanel
    Inherits System.Windows.Forms.Panel
    Public Sub New()
        MyBase.New()
        Me.BackColor = Color.Transparent
    End Sub
End Class


Public Class YTableLayoutPanel
    Inherits TableLayoutPanel

    Private color1 As Color
    Private color2 As Color
    Private fillRec As Rectangle

    Private LG As LinearGradientBrush


    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)

        Me.ResizeRedraw = True
        e.Graphics.FillRectangle(LG, Me.fillRec)
    End Sub


End Class

Public Class YWinForm
    Inherits Form

    Private color1 As Color
    Private color2 As Color


    Private fillRec As Rectangle

    Private LG As LinearGradientBrush


    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)

        Me.ResizeRedraw = True
        e.Graphics.FillRectangle(LG, Me.fillRec)


    End Sub

End Class


Public Class YGroupBox
    Inherits GroupBox

    Private fillRec As Rectangle

    Private LG As LinearGradientBrush

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaintBackground(pevent)
        pevent.Graphics.FillRectangle(LG, Me.fillRec)

    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.DrawString(Text, Font, Brushes.Black, 10, 1)
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get

        Set(value As String)
            MyBase.Text = value
            Me.Invalidate()
        End Set
    End Property

End Class

Public Class YSplitContainer
    Inherits SplitContainer

    Private color1 As Color = FillColor1
    Private color2 As Color = FillColor2

    Public Sub New()
        Me.Margin = New System.Windows.Forms.Padding(0)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        MyBase.OnPaintBackground(e)

        Using linearBrush = New LinearGradientBrush(e.ClipRectangle, color1, color2, LinearGradientMode.Vertical)

            e.Graphics.FillRectangle(linearBrush, e.ClipRectangle)
        End Using
    End Sub

End Class


Public Class YTabControl
    Inherits System.Windows.Forms.TabControl

    Private LGBackGround As Brush
    Private fillRec As Rectangle
    Private lgSolidBrush As SolidBrush
    Private color2 As Color
    Private color3 As Color
    Private pen As Pen

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)

        MyBase.OnPaintBackground(pevent)
        pevent.Graphics.FillRectangle(LGBackGround, Me.fillRec)

    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)

        ' Choose colors based on page selected or not.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then

            ' Fill background with the solid brush.
            e.Graphics.FillRectangle(Me.lgSolidBrush, e.Bounds)

        Else
            Using lgBrush As New LinearGradientBrush(e.Bounds, Me.color2, Me.color3, LinearGradientMode.Vertical)
                ' Fill background with a gradient.
                e.Graphics.FillRectangle(lgBrush, e.Bounds)
            End Using

        End If

        ' Rectangle integer structure to pass in parameters.
        Dim myRect As Rectangle = Me.GetTabRect(Me.TabPages.Count - 1)
        Dim myPoint As New Point(myRect.X + myRect.Width, myRect.Y)

        ' Perform the second gradient fill.
        Dim lgBrush2 As New LinearGradientBrush(e.Bounds, Me.color2, Me.color3, LinearGradientMode.Vertical)
        Try
            e.Graphics.FillRectangle(lgBrush2, New Rectangle(myPoint, New Size((Me.Width - (myRect.X + myRect.Width)), myRect.Height)))
        Finally
            If (Not (lgBrush2 Is Nothing)) Then
                CType(lgBrush2, IDisposable).Dispose()
            End If
        End Try

        ' Draw the tab text.
        Using textBrush As Brush = Me.pen.Brush
            e.Graphics.DrawString(Me.TabPages(e.Index).Text, Me.Font, textBrush, e.Bounds.X + Me.Margin.Left, e.Bounds.Y + Me.Margin.Top)
        End Using


        MyBase.OnDrawItem(e)

    End Sub

    ' Constants that we need for the call inside the WndProc
    Private Const TCM_FIRST As Integer = &H1300
    Private Const TCM_ADJUSTRECT As Integer = TCM_FIRST + 40



    ' We need to intercept the TCM_ADJUSTRECT message
    ' to properly position the TabControl at run time.
    ' Without intercepting this message, the TabControl
    ' does not display correctly in design view

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Try
            If m.Msg = TCM_ADJUSTRECT Then
                Dim Rct = CType(m.GetLParam(GetType(RECT)), RECT)
                'Left
                Rct.Left -= 3
                'Right
                Rct.Right += 3
                'Top
                Rct.Top -= 3
                'Bottom
                Rct.Bottom += 3
                'Copy the new size
                System.Runtime.InteropServices.Marshal.StructureToPtr(Rct, m.LParam, True)
            End If
            MyBase.WndProc(m)
        Catch ex As Exception

        End Try

    End Sub

    ' We need this to intercept the TCM_ADJUSTRECT message.
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure


End Class


Public Class YTabPage
    Inherits TabPage

    Private LG As Brush

    Private fillRec As Rectangle



    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)

        e.Graphics.FillRectangle(LG, fillRec)
    End Sub
End Class

Public Class YLabel
    Inherits Label
#Region "Public Constructors "

    ''' <summary>
    ''' Initializes a new instance of the <see cref="YLabel" /> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.BackColor = Color.Transparent
        Me.BorderStyle = System.Windows.Forms.BorderStyle.None
    End Sub

#End Region
End Class
End Namespace
