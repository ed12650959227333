' Paints a DataGridView whose row and column header cells get a two-colour gradient from
' FillColor1 and FillColor2. The constructor turns off header visual styles and makes header
' backgrounds transparent, so the gradient drawn in OnCellPainting stays visible under the header
' content.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Namespace MyControls
Public Class YDataGridView
    Inherits System.Windows.Forms.DataGridView
    Private color1 As Color = FillColor1
    Private color2 As Color = FillColor2

    Public Sub New()
        MyBase.New()
        ' Header visual styles would replace the header cell styles, so they must be off for the
        ' back colours below to take effect.
        EnableHeadersVisualStyles = False

        RowTemplate.HeaderCell.Style.BackColor = Drawing.Color.Transparent
        ColumnHeadersDefaultCellStyle.BackColor = Drawing.Color.Transparent
        SelectionMode = DataGridViewSelectionMode.FullRowSelect
    End Sub

    Protected Overrides Sub OnCellPainting(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        MyBase.OnCellPainting(e)
        ' Column index -1 marks the row header strip, so each row header cell gets a gradient
        ' running left to right.
        If e.ColumnIndex = -1 Then
            Using br As New LinearGradientBrush( _
                                    e.CellBounds, _
                                    color1, _
                                    color2, _
                                    LinearGradientMode.Horizontal)
                e.Graphics.FillRectangle(br, e.CellBounds)
            End Using
        End If

        ' Row index -1 marks the column header row. The top-left corner cell has both indices at
        ' -1, so it is filled twice and ends with this vertical gradient.
        If e.RowIndex = -1 Then
            Using br As New LinearGradientBrush( _
                                    e.CellBounds, _
                                    color1, _
                                    color2, _
                                    LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(br, e.CellBounds)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnScroll(ByVal e As System.Windows.Forms.ScrollEventArgs)
        ' Only forwards to the base, so scrolling behaves as in a plain grid.
        MyBase.OnScroll(e)
    End Sub

    'Overriding the mousewheel scroll results in slower scrolling response
    'We use regular control method
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseWheel(e)
    End Sub
End Class
End Namespace
