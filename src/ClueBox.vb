' Shows a numbered clue with its text wrapped into lines, using the first font in a descending
' size and weight search that fits the control's height. Display(number, text) runs that search,
' wraps the text with SplitLines and caches the chosen font per clue number. It then calls the
' private Display(), which draws into an offscreen bitmap and forces a repaint. OnPaint only
' copies from that bitmap, while OnResize recreates it and redraws the current clue. The number is
' drawn either in its own column or joined to the front of the text.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections

Public Class ClueBox
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' These set the bounds of the font search in Display(number, text), which steps down from
    ''' MAX_FONT_SIZE to MIN_FONT_SIZE.
    ''' </summary>
    Public Const MIN_FONT_SIZE As Single = 8
    Public Const MAX_FONT_SIZE As Single = 10
    Dim backgroundColor As Color = Color.Gainsboro
    Dim displayBuffer As Bitmap
    Private displayGraphics As Graphics
    Dim lines() As String
    Dim clueNumber As String
    Dim numberWidth As Integer
    ''' <summary>
    ''' Maps a clue number to the font chosen for it, so later calls with that number skip the
    ''' search. The key is the number alone, so the text is not part of it.
    ''' </summary>
    Dim fontHash As New System.Collections.Hashtable
    Dim linePen As New Pen(Color.Black)
    Dim fontName As String
    Dim separateNumberValue As Boolean = True

    Public Sub New(ByVal fontName As String)
        MyBase.new()
        Me.fontName = fontName
        Me.Font = New Font(fontName, MIN_FONT_SIZE, FontStyle.Regular)
    End Sub

    Public Sub New()
        MyBase.new()
        Me.fontName = "Tahoma"
        Me.Font = New Font(Me.fontName, MIN_FONT_SIZE, FontStyle.Regular)
    End Sub

    Public WriteOnly Property SeparateNumber() As Boolean
        Set(ByVal Value As Boolean)
            Me.separateNumberValue = Value
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Copies only the invalidated region from the buffer that Display() has already drawn.
        e.Graphics.DrawImage(Me.displayBuffer, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        If Not displayBuffer Is Nothing Then
            Me.displayBuffer.Dispose()
            Me.displayGraphics.Dispose()
        End If
        ' The buffer and its Graphics are rebuilt at the new size, and the current clue is redrawn
        ' into them.
        Me.displayBuffer = New Bitmap(Me.Width, Me.Height)
        Me.displayGraphics = Graphics.FromImage(Me.displayBuffer)

        Display()
    End Sub

    Private Sub Display()
        ' No clue has been set yet, for example on the first resize, so the buffer is left
        ' untouched.
        If clueNumber = "" Then

            Exit Sub
        End If
        ' Every line is spaced by the height of the clue number measured in the current font.
        Dim lineHeight As Integer = Me.displayGraphics.MeasureString(Me.clueNumber, Me.Font).ToSize.Height
        Dim acc As Integer = 0

        Me.displayGraphics.Clear(Me.backgroundColor)
        Me.displayGraphics.DrawLine(Me.linePen, 0, Me.Height - 1, Me.Width, Me.Height - 1)

        Dim textBrush As New SolidBrush(Color.DarkRed)
        Dim first As Boolean = False
        ' When the number is separate, it is drawn at x=4 on the first line only, and every text
        ' line starts at numberWidth, which gives a hanging indent. Otherwise the number was
        ' joined to the text and wrapped with it from x=4.
        If Me.separateNumberValue Then
            For i As Integer = 0 To Me.lines.Length - 1
                If i = 0 Then
                    Me.displayGraphics.DrawString(Me.clueNumber, Me.Font, textBrush, 4, acc)
                End If

                Me.displayGraphics.DrawString(Me.lines(i), Me.Font, textBrush, Me.numberWidth, acc)
                acc += lineHeight
            Next
        Else
            For i As Integer = 0 To Me.lines.Length - 1
                Me.displayGraphics.DrawString(Me.lines(i), Me.Font, textBrush, 4, acc)
                acc += lineHeight
            Next
        End If

        textBrush.Dispose()
        ' Update makes the control repaint the invalidated area immediately.
        Invalidate()
        Update()
    End Sub

    ''' <summary>
    ''' Chooses a font and wrapped lines, stores them in fields, then renders through Display().
    ''' displayGraphics must already exist, so the control must have been resized before this is
    ''' called.
    ''' </summary>
    Public Sub Display(ByVal number As String, ByVal text As String)
        Me.clueNumber = number
        Dim lineSize As Size
        Dim sl As Mobile_Crossword.SplitLines
        If Me.fontHash.ContainsKey(number) Then
            Dim cachedFont As Font = CType(Me.fontHash(number), Font)
            Me.Font.Dispose()
            ' A fresh copy is made so that disposing Me.Font later never disposes the instance
            ' held in the cache.
            Me.Font = New Font(cachedFont.Name, cachedFont.Size, cachedFont.Style)
            If Me.separateNumberValue Then
                ' A 6-pixel gap follows the number. The width left after it, less a 2-pixel
                ' margin, is what the text wraps into.
                Me.numberWidth = Me.displayGraphics.MeasureString(number, Me.Font).ToSize.Width + 6
                sl = New Mobile_Crossword.SplitLines(Me.CreateGraphics, Me.Width - Me.numberWidth - 2)
                sl.Font = New Font(cachedFont.Name, cachedFont.Size, cachedFont.Style)
                Me.lines = sl.SplitIntoLines(text)

            Else
                sl = New Mobile_Crossword.SplitLines(Me.CreateGraphics, Me.Width - 8)
                sl.Font = New Font(cachedFont.Name, cachedFont.Size, cachedFont.Style)
                Me.lines = sl.SplitIntoLines(number + " " + text)
            End If
            cachedFont = Nothing
        Else

            Dim currentSize As Single = MAX_FONT_SIZE
            Dim currentStyle As FontStyle = FontStyle.Bold
            sl = New Mobile_Crossword.SplitLines(Me.CreateGraphics, 0)

            If Me.separateNumberValue Then
                ' Tries 10 Bold, 10 Regular, 9 Bold, 9 Regular, 8 Bold and 8 Regular, stopping at
                ' the first that fits. If 8 Regular still overflows, the loop exits and keeps it
                ' anyway.
                While True
                    sl.Font = New Font(Me.fontName, currentSize, currentStyle)
                    lineSize = Me.displayGraphics.MeasureString(number, sl.Font).ToSize
                    Me.numberWidth = lineSize.Width + 6
                    sl.Width = Me.Width - Me.numberWidth - 2

                    Me.lines = sl.SplitIntoLines(text)

                    If lineSize.Height * Me.lines.Length <= Me.Height - 2 Then
                        Exit While
                    End If

                    If currentStyle = FontStyle.Bold Then
                        currentStyle = FontStyle.Regular
                    Else
                        If currentSize = MIN_FONT_SIZE Then
                            Exit While
                        Else
                            currentSize -= 1
                            currentStyle = FontStyle.Bold
                        End If
                    End If
                End While
            Else
                Dim t As String = number + " " + text
                While True
                    sl.Font = New Font(Me.fontName, currentSize, currentStyle)
                    sl.Width = Me.Width - 8
                    lineSize = Me.displayGraphics.MeasureString(t, sl.Font).ToSize

                    Me.lines = sl.SplitIntoLines(t)

                    If lineSize.Height * Me.lines.Length <= Me.Height - 2 Then
                        Exit While
                    End If

                    If currentStyle = FontStyle.Bold Then
                        currentStyle = FontStyle.Regular
                    Else
                        If currentSize = MIN_FONT_SIZE Then
                            Exit While
                        Else
                            currentSize -= 1
                            currentStyle = FontStyle.Bold
                        End If
                    End If
                End While
            End If

            Me.Font.Dispose()
            Me.Font = New Font(sl.Font.Name, sl.Font.Size, sl.Font.Style)
            ' The number was checked against the cache above and was not there, so Add cannot meet
            ' a duplicate key.
            Me.fontHash.Add(Me.clueNumber, New Font(sl.Font.Name, sl.Font.Size, sl.Font.Style))
        End If
        sl.Dispose()

        Display()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Me.linePen.Dispose()
        ' The buffer exists only once the control has been resized.
        If Not displayBuffer Is Nothing Then
            Me.displayBuffer.Dispose()
            Me.displayGraphics.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub
End Class
