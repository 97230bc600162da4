Public Class ColorBox
    Inherits Control

    Private blackBrush As New SolidBrush(Color.Black)

    ''' <summary>
    ''' Empty because OnPaint covers the whole control.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Draw a black border around the box
        e.Graphics.FillRectangle(blackBrush, 0, 0, Me.Width, Me.Height)
        ' Fill the rest of the box with the given color
        Dim colorBrush As New SolidBrush(Me.BackColor)
        e.Graphics.FillRectangle(colorBrush, 1, 1, Me.Width - 2, Me.Height - 2)
        colorBrush.Dispose()
    End Sub
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        blackBrush.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
