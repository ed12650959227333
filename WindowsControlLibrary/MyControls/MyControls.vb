Imports System.Drawing.Drawing2D
Namespace MyControls
    ''' <summary>
    ''' 其余部分在 MyControls.Designer.vb：那里的绘制代码读取的渐变画刷、填充区域与颜色在此生成，
    ''' 颜色与 YSplitContainer、YDataGridView 相同（白色到 241,242,244），控件大小改变时按新大小重建。
    ''' </summary>
    Friend Module ModuleMyControlsFill
        ''' <summary>
        ''' This pair is the gradient used by each of the five classes below, and YTabControl's
        ''' solid brush also uses FillColor1.
        ''' </summary>
        Friend ReadOnly FillColor1 As Color = Color.FromArgb(255, 255, 255)
        Friend ReadOnly FillColor2 As Color = Color.FromArgb(241, 242, 244)

        ''' <summary>
        ''' 按区域生成竖向渐变画刷（区域为空时按 1×1 生成），并释放旧画刷。
        ''' </summary>
        Friend Function NewFillBrush(ByVal old As Brush, ByVal rec As Rectangle, ByVal c1 As Color, ByVal c2 As Color) As LinearGradientBrush
            ' The old brush is disposed before its replacement is made, so each resize frees one
            ' GDI+ object rather than leaving it to the finalizer.
            If old IsNot Nothing Then old.Dispose()
            ' The rectangle is anchored at 0,0 with the area's size, so the gradient spans the
            ' control's height. LinearGradientBrush rejects a zero width or height, which a
            ' minimized or collapsed control would give.
            Return New LinearGradientBrush(New Rectangle(0, 0, Math.Max(1, rec.Width), Math.Max(1, rec.Height)), c1, c2, LinearGradientMode.Vertical)
        End Function
    End Module

    Partial Public Class YTableLayoutPanel
        Public Sub New()
            MyBase.New()
            ' The colour fields are set before SetFill because SetFill builds the brush from them.
            color1 = FillColor1
            color2 = FillColor2
            SetFill()
        End Sub
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            ' The base handler runs first. Then fillRec and the brush follow the new
            ' ClientRectangle, so painting after a resize uses the new size.
            MyBase.OnSizeChanged(e)
            SetFill()
        End Sub
        Private Sub SetFill()
            fillRec = ClientRectangle
            LG = NewFillBrush(LG, fillRec, color1, color2)
        End Sub
    End Class

    Partial Public Class YWinForm
        Public Sub New()
            MyBase.New()
            color1 = FillColor1
            color2 = FillColor2
            SetFill()
        End Sub
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            SetFill()
        End Sub
        Private Sub SetFill()
            fillRec = ClientRectangle
            LG = NewFillBrush(LG, fillRec, color1, color2)
        End Sub
    End Class

    Partial Public Class YGroupBox
        Public Sub New()
            MyBase.New()
            SetFill()
        End Sub
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            SetFill()
        End Sub
        Private Sub SetFill()
            fillRec = ClientRectangle
            LG = NewFillBrush(LG, fillRec, FillColor1, FillColor2)
        End Sub
    End Class

    Partial Public Class YTabControl
        Public Sub New()
            MyBase.New()
            color2 = FillColor1
            color3 = FillColor2
            ' The solid brush and pen are created once here and are not rebuilt on resize; only
            ' the background gradient follows the size.
            lgSolidBrush = New SolidBrush(FillColor1)
            pen = New Pen(Color.Black)
            SetFill()
        End Sub
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            SetFill()
        End Sub
        Private Sub SetFill()
            fillRec = ClientRectangle
            ' In this class color2 and color3 are the gradient ends, and the constructor sets them
            ' from FillColor1 and FillColor2.
            LGBackGround = NewFillBrush(LGBackGround, fillRec, color2, color3)
        End Sub
    End Class

    Partial Public Class YTabPage
        Public Sub New()
            MyBase.New()
            SetFill()
        End Sub
        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            SetFill()
        End Sub
        Private Sub SetFill()
            fillRec = ClientRectangle
            LG = NewFillBrush(LG, fillRec, FillColor1, FillColor2)
        End Sub
    End Class
End Namespace
