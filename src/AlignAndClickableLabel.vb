' Draws one line of text, aligned left, right or centred, into an offscreen bitmap and then copies
' that bitmap to the screen in one step. OnResize recreates the bitmap at the client size, OnPaint
' fills it with BackColor and draws Text into it, and setting Text requests a repaint.
Imports System.Windows.Forms
Imports System.Drawing

Public Class AlignAndClickableLabel
    Inherits System.Windows.Forms.Control

    Private displayBuffer As Bitmap
    ''' <summary>
    ''' Defaults to Right and is read only in OnPaint, so a changed alignment appears at the next
    ''' repaint.
    ''' </summary>
    Private alignment As HorizontalAlignment = HorizontalAlignment.Right

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics = Graphics.FromImage(Me.displayBuffer)
        Dim backBrush As New SolidBrush(Me.BackColor)
        Dim textBrush As New SolidBrush(Me.ForeColor)
        g.FillRectangle(backBrush, Me.ClientRectangle)
        Dim textSize As Size = g.MeasureString(Me.Text, Me.Font).ToSize
        If Me.TextAlign = HorizontalAlignment.Right Then
            ' Right alignment keeps a 2-pixel margin: with Width 100 and text 40 wide, x is 58,
            ' and centred text would start at 30. All three branches centre the text vertically in
            ' the same way.
            g.DrawString(Me.Text, Me.Font, textBrush, Me.Width - textSize.Width - 2, (Me.Height - textSize.Height) / 2)
        ElseIf Me.TextAlign = HorizontalAlignment.Left Then
            g.DrawString(Me.Text, Me.Font, textBrush, 1, (Me.Height - textSize.Height) / 2)
        Else
            g.DrawString(Me.Text, Me.Font, textBrush, (Me.Width - textSize.Width) / 2, (Me.Height - textSize.Height) / 2)
        End If

        backBrush.Dispose()
        textBrush.Dispose()
        g.Dispose()

        e.Graphics.DrawImage(Me.displayBuffer, 0, 0)

    End Sub

    ''' <summary>
    ''' Left empty because OnPaint fills the whole buffer with BackColor and draws it over the
    ''' client area.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)

    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        If Not Me.displayBuffer Is Nothing Then
            Me.displayBuffer.Dispose()
        End If
        Me.displayBuffer = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)

    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal newText As String)
            MyBase.Text = newText
            Me.Invalidate()
        End Set
    End Property

    Public Property TextAlign() As HorizontalAlignment
        Get
            Return Me.alignment
        End Get
        Set(ByVal align As HorizontalAlignment)
            Me.alignment = align
        End Set
    End Property
End Class
