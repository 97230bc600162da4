''' <summary>
''' Owner-drawn clue list. Each clue is wrapped into lines, and itemArray holds one entry per line.
''' A clue's first line has its positive number, continuation lines have the negated number, and a
''' trailing dummy line has 0. Lines are drawn into an off-screen bitmap that OnPaint copies to the
''' screen.
''' </summary>
Public NotInheritable Class CluesListView
    Inherits Control


    ''' <summary>
    ''' Gives the index into the clue array, not the clue number.
    ''' </summary>
    Public Delegate Sub ClueClickedEventHandler(ByVal clueIndex As Integer)
    Public Event ClueClicked As ClueClickedEventHandler
    Public Delegate Sub CloseEventHandler()
    Public Event Close As CloseEventHandler

    Private Structure DrawFlags
        Private isHighlighted As Boolean
        Private isCompleted As Boolean
    End Structure

    ''' <summary>
    ''' The clue number is drawn at NumberLeftPosition and its text at TextLeftPosition.
    ''' </summary>
    Private TextLeftPosition As Integer = 30, NumberLeftPosition As Integer = 2
    Private Const textBottomPady As Integer = 2

    Private itemArray As New System.Collections.ArrayList()
    Private itemTopIndex As Integer = 0
    ''' <summary>
    ''' -1 means nothing is selected. Otherwise this is the index of the selected clue's first line.
    ''' </summary>
    Private itemSelectedIndex As Integer = -1
    Private WithEvents vsb As VScrollBar

    Friend Sub New(ByVal clueList As Clue(), Optional ByVal clueFont As Font = Nothing)
        vsb = New VScrollBar()
        m_Clues = clueList

        ' ------ define properties for the scrollbar
        Me.vsb.Parent = Me
        Me.vsb.Minimum = 0
        Me.vsb.SmallChange = 1

        ' Font used to display events. Font of the class is used to 
        ' display non-finished clue
        If Not clueFont Is Nothing Then
            ' Replaces the default font, which other controls share. FontUnfinishedClue then takes a
            ' copy of the control's font.
            Me.Font = clueFont
        Else
            ' The device's font, Tahoma 9: Mono draws no strike-out line at the desktop's 8.25 points.
            Me.Font = New Font("Tahoma", 9, FontStyle.Regular)
        End If
        FontUnfinishedClue = New Font(Me.Font.Name, Me.Font.Size, Me.Font.Style)
        FontFinishedClue = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Strikeout)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        'Dispose the bitmap
        FontUnfinishedClue.Dispose()
        FontFinishedClue.Dispose()
        ' The buffer exists only once the control has been resized.
        If Not screenBufferImage Is Nothing Then
            screenBufferImage.Dispose()
            screenBufferGraphics.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private screenBufferImage As Bitmap
    Private screenBufferGraphics As Graphics
    ''' <summary>
    ''' Set by RefreshLines and consumed by the next OnPaint.
    ''' </summary>
    Private needReDraw As Boolean = False

    Private m_Clues As Clue()
    Private pointerToClueAcross As Integer
    ''' <summary>
    ''' Row height in pixels: the height of "M" plus textBottomPady.
    ''' </summary>
    Private rowHeight As Integer
    ''' <summary>
    ''' Includes a partially visible last row.
    ''' </summary>
    Private maxLineOnOneScreen As Integer

    Private ReadOnly FontUnfinishedClue As Font
    Private ReadOnly FontFinishedClue As Font
    ''' <summary>
    ''' Rebuilt on every width change together with itemArray.
    ''' </summary>
    Private clueNoPositions As System.Collections.Hashtable = New System.Collections.Hashtable  'toget clue index from clue no

    ''' <summary>
    ''' startRow is relative to itemTopIndex. For example, with a row height of 16, row 3 is drawn
    ''' at y = 1 + 3*16 = 49.
    ''' </summary>
    Private Sub ReDrawLines(ByVal startRow As Integer, ByVal NumberOfRowsToBeRedrawn As Integer, ByVal isEnsureVisibleCalled As Boolean)
        ' This routine is called to redraw or draw the next screen. The task is to redraw starting at Row #startRow during next numbersOfRowToPaint rows.
        ' The value startRow is relative to the offset. If not a separate variable would have been used.
        ' thus startAt = 4 and offset = 4 means real row is 8 when the complete screen is filled
        If Me.itemArray.Count = 0 Then Return
        Dim nRow As Integer = 1 + startRow * rowHeight

        ' Create a Brush object 
        Dim blankBrush As New SolidBrush(Color.White)

        ' Clear the rectangle area where the lines will be redraw
        Me.screenBufferGraphics.FillRectangle(blankBrush, 0, nRow, Me.Width - vsb.Width, NumberOfRowsToBeRedrawn * Me.rowHeight)
        blankBrush.Dispose()
        ' Create another Brush object
        Dim textBrush As New SolidBrush(Color.Black)

        ' process
        Dim isSearchingClueFinished As Boolean = False
        startRow = startRow + itemTopIndex

        Dim current_clueNo As Integer
        ' -1 never equals an absolute clue number, so no line is highlighted.
        If Me.itemSelectedIndex = -1 Then
            current_clueNo = -1
        Else
            current_clueNo = CType(itemArray(itemSelectedIndex), ItemClues).ClueNo
        End If
        ' No more rows are drawn than there are items from startRow on.
        If itemArray.Count - startRow < NumberOfRowsToBeRedrawn Then NumberOfRowsToBeRedrawn = itemArray.Count - startRow
        While True
            Dim clueItem As ItemClues = CType(Me.itemArray(startRow), ItemClues)
            ' Lines are compared by absolute number, so every line of the selected clue is
            ' highlighted as one block.
            If Math.Abs(clueItem.ClueNo) = current_clueNo Then

                ' Create a Brush object for new selected clue
                Dim selectBrush As New SolidBrush(SystemColors.ActiveCaption)
                ' highlight the selected clue

                Me.screenBufferGraphics.FillRectangle(selectBrush, 0, nRow, Me.Width - vsb.Width, Me.rowHeight)
                selectBrush.Dispose()

                textBrush.Dispose()
                textBrush = New SolidBrush(SystemColors.ActiveCaptionText)
                isSearchingClueFinished = True
            ElseIf (isSearchingClueFinished) Then
                isSearchingClueFinished = False
                textBrush.Dispose()
                textBrush = New SolidBrush(Color.Black)
                isSearchingClueFinished = True
            End If

            ' The number is drawn only on a clue's first line.
            If clueItem.ClueNo > 0 Then
                Me.screenBufferGraphics.DrawString(clueItem.ClueNo.ToString() & ".", Me.Font, textBrush, Me.NumberLeftPosition, nRow)
            End If

            ' State is read from m_Clues on every draw, so strike-through follows solving without
            ' rebuilding itemArray.
            If Me.m_Clues(clueItem.ClueIndex).ClueState = ClueState.Completed Then
                Me.screenBufferGraphics.DrawString(clueItem.Text, Me.FontFinishedClue, textBrush, Me.TextLeftPosition, nRow)
            Else
                Me.screenBufferGraphics.DrawString(clueItem.Text, Me.FontUnfinishedClue, textBrush, Me.TextLeftPosition, nRow)
            End If

            nRow += Me.rowHeight
            startRow += 1
            NumberOfRowsToBeRedrawn -= 1
            If NumberOfRowsToBeRedrawn = 0 Then Exit While
        End While

        textBrush.Dispose()

        'make the control to redraw itself by calling the OnPaint event handler
        Invalidate()
        ' Setting Value raises ValueChanged when it differs, and ScrollChanged then redraws. Calls
        ' made from ScrollChanged already match, so they do not re-enter.
        vsb.Value = Me.itemTopIndex
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' do nothing to prevent flickering
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The full redraw is deferred from RefreshLines to here.
        If Me.needReDraw Then
            Me.needReDraw = False
            Call ReDrawLines(0, maxLineOnOneScreen, False)
        End If
        'Render the base bitmap on the visible display
        e.Graphics.DrawImage(Me.screenBufferImage, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)
    End Sub

    Private Sub ScrollChanged(ByVal sender As Object, ByVal e As EventArgs) Handles vsb.ValueChanged
        ' A one-row step down reuses the buffer by shifting the image up one row. The last two
        ' rows are redrawn because the previously partial row is now fully visible.
        If (Me.vsb.Value = Me.itemTopIndex + 1) Then
            Me.screenBufferGraphics.DrawImage(Me.screenBufferImage, _
                              New Rectangle(0, 0, Me.screenBufferImage.Width, Me.Height - Me.rowHeight), _
                              New Rectangle(0, Me.rowHeight, Me.screenBufferImage.Width, Me.Height - Me.rowHeight), GraphicsUnit.Pixel)
            Me.itemTopIndex = Me.vsb.Value
            Me.ReDrawLines(Me.maxLineOnOneScreen - 2, 1, False)
            Me.ReDrawLines(Me.maxLineOnOneScreen - 1, 1, False)
        ElseIf (Me.vsb.Value = Me.itemTopIndex + 1) Then
            Me.screenBufferGraphics.DrawImage(Me.screenBufferImage, _
                                              New Rectangle(0, Me.rowHeight, Me.screenBufferImage.Width, Me.Height - Me.rowHeight), _
                                              New Rectangle(0, 0, Me.screenBufferImage.Width, Me.Height - Me.rowHeight), GraphicsUnit.Pixel)
            Me.itemTopIndex = Me.vsb.Value
            Me.ReDrawLines(0, 1, False)
        Else
            ' Any other scroll change redraws the whole page.
            Me.itemTopIndex = Me.vsb.Value
            Me.ReDrawLines(0, Me.maxLineOnOneScreen, False)
        End If
    End Sub


    Private Sub clueView_MouseDown(ByVal sender As System.Object, ByVal e As _
            System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        Dim number_of_items As Integer = Me.Height \ Me.rowHeight
        If number_of_items + Me.itemTopIndex > Me.itemArray.Count Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Desktop Windows Forms moves the focus on the arrow keys unless the control takes them.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Only the selection moves here. Up and Down skip continuation lines.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        ' In this event, we can only change the value of itemSelectedIndex only
        Dim tmp_itemNo As Integer = Me.itemSelectedIndex
        Select Case e.KeyCode
            Case Keys.Q
                If e.Control Then
                    e.Handled = True
                    RaiseEvent Close()
                End If

            Case Keys.Enter, Keys.Return
                If Me.itemSelectedIndex >= 0 Then
                    RaiseEvent ClueClicked(CType(Me.itemArray(Me.itemSelectedIndex), ItemClues).ClueIndex)
                Else
                    MsgBox("Select a clue first.", MsgBoxStyle.Exclamation)
                End If

            Case Else
                Select Case e.KeyCode
                    Case Keys.Up
                        ' With nothing selected, the first Up or Down selects item 0, which is the
                        ' first clue's first line.
                        If Me.itemSelectedIndex = -1 Then
                            Me.itemSelectedIndex = 0
                            Me.EnsureVisible()
                            Me.RefreshLines()
                            MyBase.Invalidate()
                        Else
                            While (True)
                                tmp_itemNo -= 1
                                ' Stepping above the first item means no move.
                                If tmp_itemNo < 0 Then
                                    tmp_itemNo = -1
                                    Exit While
                                End If
                                If CType(itemArray(tmp_itemNo), ItemClues).ClueNo > 0 Then Exit While
                            End While
                        End If

                    Case Keys.Down
                        If Me.itemSelectedIndex = -1 Then
                            Me.itemSelectedIndex = 0
                            Me.EnsureVisible()
                            Me.RefreshLines()
                            MyBase.Invalidate()
                        Else
                            While (True)
                                tmp_itemNo += 1
                                ' Stepping past the last item or onto a trailing dummy line means
                                ' no move, so the dummy is never selected.
                                If tmp_itemNo = Me.itemArray.Count OrElse CType(Me.itemArray(tmp_itemNo), ItemClues).ClueNo = 0 Then
                                    tmp_itemNo = -1
                                    Exit While
                                End If
                                If CType(Me.itemArray(tmp_itemNo), ItemClues).ClueNo >= 0 Then Exit While
                            End While
                        End If
                End Select
                ' -1 leaves the selection and the view unchanged.
                If tmp_itemNo > -1 Then
                    Dim oldIndex As Integer = Me.itemSelectedIndex
                    Me.itemSelectedIndex = tmp_itemNo

                    ' must calculate the length of the just deselected clue
                    Dim clueItem As ItemClues = CType(Me.itemArray(oldIndex), ItemClues)
                    Dim oldClueNo As Integer = Math.Abs(clueItem.ClueNo)
                    Dim len As Integer = GetNumberOfLines(oldIndex, oldClueNo)
                    ReDrawLines(oldIndex - Me.itemTopIndex, len, False)


                    ' whether the just selected clue is off-screen or on-screen , we need to make the new clue visible on the screen

                    ' case 1: new clue is above the screen
                    If (Me.itemSelectedIndex < Me.itemTopIndex) Then
                        Dim cid As ItemClues = CType(Me.itemArray(Me.itemSelectedIndex), ItemClues)
                        Dim cno As Integer = Math.Abs(cid.ClueNo)
                        Dim new_clue_length As Integer = GetNumberOfLines(Me.itemSelectedIndex, cno)  ' nnumber of line comprise this clue, including the first

                        ' in this test , we need to make the new clue visible on the screen

                        Me.itemTopIndex = Me.itemSelectedIndex - Me.maxLineOnOneScreen + new_clue_length + 1
                        If Me.itemTopIndex < 0 Then Me.itemTopIndex = 0

                        ' need to redraw to the screen
                        ReDrawLines(0, maxLineOnOneScreen, False)
                    Else
                        ' case 2: the newly selected clue is below the screen
                        ' Two sub-case:

                        ' generic case: a) the newly clicked clue goes below the screen
                        If (Me.itemSelectedIndex + len > Me.itemTopIndex + maxLineOnOneScreen) Then
                            ' we need to scroll down the screen and show the clue on the bottom of the screen
                            ' then scroll down the screen

                            Me.itemTopIndex += Me.vsb.LargeChange ' scroll down one page
                            ' Clamped so the page does not run past the last item.
                            If Me.itemTopIndex + Me.maxLineOnOneScreen > Me.itemArray.Count Then
                                Me.itemTopIndex = Me.itemArray.Count - Me.maxLineOnOneScreen
                            End If

                            ' must redraw all the screen because we changing the itemTopIndex
                            ReDrawLines(0, maxLineOnOneScreen, False)

                        Else
                            Dim cid As ItemClues = CType(Me.itemArray(Me.itemSelectedIndex), ItemClues)
                            Dim cno As Integer = Math.Abs(cid.ClueNo)
                            len = GetNumberOfLines(Me.itemSelectedIndex, cno)  ' nnumber of line comprise this clue, including the first
                            '  b)  the clue already is on-screen but the clue will be overlapped with the bottom line
                            If (Me.itemSelectedIndex + len >= Me.itemTopIndex + maxLineOnOneScreen) Then
                                ' we need to scroll down , the same method as case (a)
                                Me.itemTopIndex = Me.itemSelectedIndex
                                If Me.itemTopIndex + maxLineOnOneScreen > Me.itemArray.Count Then Me.itemTopIndex = Me.itemArray.Count - maxLineOnOneScreen
                                ReDrawLines(0, maxLineOnOneScreen, False)
                            Else
                                ' c ) the clue is completely on the screen
                                ReDrawLines(Me.itemSelectedIndex - Me.itemTopIndex, len, False)
                            End If
                        End If

                    End If
                End If
                'Don't let the event get passed to the base 
                e.Handled = True
        End Select
    End Sub

    ' This function is used to find in the array from the specific index of the
    ' array to find in the array the number of line which title is belong to the 
    ' this on this case the clue number
    Private Function GetNumberOfLines(ByVal index As Integer, ByVal clueNumber As Integer) As Integer
        ' We ASSUME THE FIRST CLUE, i.e. ARRAY[index] IS OF CLUENO
        ' SO WE START AT NO OF LINE =1
        Dim len As Integer = 1
        ' Counts lines from index that share clueNumber's absolute value. index must be the clue's
        ' first line. For example, a clue wrapped into three lines gives 3.
        Dim tmp As Integer
        While True
            tmp = index + len
            If tmp >= Me.itemArray.Count Then Exit While
            If Math.Abs(CType(Me.itemArray(tmp), ItemClues).ClueNo) <> clueNumber Then
                Exit While
            End If
            len = len + 1
        End While
        Return len
    End Function

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' Determine which clue clicked
        Dim mY As Integer = e.Y \ Me.rowHeight
        If mY + Me.itemTopIndex >= Me.itemArray.Count Then Return
        If CType(Me.itemArray(mY + Me.itemTopIndex), ItemClues).ClueNo = 0 Then Exit Sub
        While CType(Me.itemArray(mY + Me.itemTopIndex), ItemClues).ClueNo < 0 : mY -= 1 : End While
        Me.itemSelectedIndex = mY + Me.itemTopIndex
        Dim tmp_itemIndex As Integer = Me.itemSelectedIndex

        ' Determine the number of line need to invert
        Dim cid As ItemClues = CType(Me.itemArray(tmp_itemIndex), ItemClues)
        Dim current_length As Integer = GetNumberOfLines(tmp_itemIndex, Math.Abs(cid.ClueNo))

        ' When the clue reaches the bottom row, scroll so it ends one row above it. For example,
        ' index 12, 2 lines and 8 rows give a top of 7.
        If mY + current_length >= Me.maxLineOnOneScreen Then
            ' If the clue is below the screen
            Me.itemTopIndex = tmp_itemIndex + current_length - Me.maxLineOnOneScreen + 1
            If Me.itemTopIndex + Me.maxLineOnOneScreen > Me.itemArray.Count Then Me.itemTopIndex = Me.itemArray.Count - Me.maxLineOnOneScreen
            ReDrawLines(0, Me.maxLineOnOneScreen, False)
        ElseIf tmp_itemIndex < Me.itemTopIndex Then
            ' If the clue is above the screen
            Me.itemTopIndex = tmp_itemIndex
            ReDrawLines(0, Me.maxLineOnOneScreen, False)
        Else
            ' If it's in the current page
            ReDrawLines(0, Me.maxLineOnOneScreen, True)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        ' The click fires only when the release lands on a line of the clue selected at MouseDown.
        Dim mY As Integer = e.Y \ Me.rowHeight
        If mY + Me.itemTopIndex >= Me.itemArray.Count Then Exit Sub
        If Me.itemSelectedIndex = -1 Then Exit Sub
        Dim clickedNo As Integer = Math.Abs(CType(Me.itemArray(mY + Me.itemTopIndex), ItemClues).ClueNo)
        Dim cid As ItemClues = CType(Me.itemArray(Me.itemSelectedIndex), ItemClues)
        If clickedNo = cid.ClueNo Then
            RaiseEvent ClueClicked(CType(Me.itemArray(Me.itemSelectedIndex), ItemClues).ClueIndex)
        End If
    End Sub
    ' ===================================================
    ' Interface functions
    ' ===================================================

    Public Property ClueNo() As Integer
        Get
            ' return the selected item for the caller
            If itemSelectedIndex = -1 Then Return 0
            ' 0 when nothing is selected. Otherwise this is always the positive number of a first
            ' line.
            Return CType(Me.itemArray(Me.itemSelectedIndex), ItemClues).ClueNo
        End Get
        Set(ByVal Value As Integer)
            ' implementing this for solving the puzzle
            If (Value = 0) Then
                Me.itemSelectedIndex = -1
                Me.RefreshLines()
            Else
                ' A nonzero value must be a clue number in clueNoPositions.
                Me.itemSelectedIndex = DirectCast(Me.clueNoPositions(Value), Integer)
                Me.EnsureVisible()
                RefreshLines()
            End If
        End Set
    End Property

    ' Make sure that item ItemIndex is visible

    Public Function EnsureVisible() As Boolean
        ' ideally the whole item should visible
        ' not so restricted, we can have partially visible
        If Me.itemSelectedIndex >= Me.itemTopIndex AndAlso Me.itemSelectedIndex < Me.itemTopIndex + Me.maxLineOnOneScreen Then
            ' Partial visibility is enough: only the first line is checked.
            Return True
        End If
        ' Moves the clue to the top, clamped so the page ends at the last item. False tells the
        ' caller a redraw is needed.
        Me.itemTopIndex = Me.itemSelectedIndex

        If Me.itemTopIndex + Me.maxLineOnOneScreen >= Me.itemArray.Count Then
            Me.itemTopIndex = Me.itemArray.Count - Me.maxLineOnOneScreen
        End If
        Return False
    End Function

    ''' <summary>
    ''' Only sets the flag, so the change appears at the next paint.
    ''' </summary>
    Public Sub RefreshLines()
        ' This function is just basically re-draw the entire page
        ' This function is called in case selectedClue=-1
        ' Since most case of calling this function is the reset of selectedClue to -1
        ' to extend this function to more general I want to reserve this function as public

        ' How to re-draw : simply call OnPaint function
        ' OnPaint() didn't able to draw , need to set a flag
        needReDraw = True
    End Sub

    ' Resize the font and the height of the line
    Private Sub clueView_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Nothing changes when the buffer already matches the control size.
        If Me.screenBufferImage IsNot Nothing AndAlso Me.screenBufferImage.Width + Me.vsb.Width = Me.Width AndAlso Me.screenBufferImage.Height = Me.Height Then
            Return
        End If
        ' Wrapping depends on width, so lines are rebuilt only on a width change. A height-only
        ' change just recomputes the rows.
        If Me.screenBufferImage Is Nothing OrElse Me.screenBufferImage.Width + Me.vsb.Width <> Me.Width Then
            If Me.screenBufferImage IsNot Nothing Then
                If Me.screenBufferImage.Width = Me.Width Then Return
                Me.screenBufferImage.Dispose()
                Me.screenBufferGraphics.Dispose()
            End If
            Me.screenBufferImage = New Bitmap(Bounds.Width - vsb.Width, Bounds.Height)
            Me.screenBufferGraphics = Graphics.FromImage(Me.screenBufferImage)

            ' measure number of line which the control has
            Dim splitLine As New SplitLines(screenBufferGraphics, (Bounds.Width - Me.TextLeftPosition - Me.vsb.Width) - Me.NumberLeftPosition * 2)
            splitLine.Font = New Font(Me.Font.Name, Me.Font.Size, Me.Font.Style)

            Dim selectedClueNo As Integer = Me.ClueNo
            Me.clueNoPositions.Clear()
            Me.itemArray.Clear()
            For index As Integer = 0 To m_Clues.Length - 1
                Dim lines As String() = splitLine.SplitIntoLines(m_Clues(index).Text)
                ' Hashtable.Add throws on a duplicate clue number.
                Me.clueNoPositions.Add(m_Clues(index).ClueNo, Me.itemArray.Count)
                For i As Integer = 0 To lines.Length - 1
                    If i = 0 Then
                        Me.itemArray.Add(New ItemClues(m_Clues(index).ClueNo, index, lines(0)))
                    Else
                        Me.itemArray.Add(New ItemClues(-m_Clues(index).ClueNo, index, lines(i)))
                    End If
                Next
            Next
            splitLine.Dispose()
            rowHeight = Me.screenBufferGraphics.MeasureString("M", Me.Font).ToSize.Height + textBottomPady
            ' The chosen clue's first line has moved with the new wrapping.
            If selectedClueNo <> 0 Then Me.itemSelectedIndex = DirectCast(Me.clueNoPositions(selectedClueNo), Integer)
        End If
        Dim needAddADum As Boolean = False
        ' When the height is not a whole number of rows, the partial row is counted and a blank
        ' dummy line is added so it gets cleared. For example, 200 / 16 = 12.5 gives 13 rows.
        If Me.Height \ rowHeight * rowHeight = Me.Height Then
            needAddADum = False
            maxLineOnOneScreen = Me.Height \ rowHeight
        Else
            maxLineOnOneScreen = Convert.ToInt32(Math.Ceiling(Me.Height / rowHeight))
            needAddADum = True
        End If
        Me.vsb.Bounds = New Rectangle(Me.Width - Me.vsb.Width, 0, Me.vsb.Width, Me.Height)

        Dim dum As ItemClues
        If Me.itemArray.Count > 0 Then

            If Not (Me.screenBufferImage Is Nothing) Then
                Me.screenBufferImage.Dispose()
                Me.screenBufferGraphics.Dispose()
            End If
            ' Create a Bitmap object
            ' Scroll Bar, the width is deductive because of the scrollbar
            Me.screenBufferImage = New Bitmap(Me.Bounds.Width - Me.vsb.Width, Me.Bounds.Height)
            Me.screenBufferGraphics = Graphics.FromImage(Me.screenBufferImage)
            ' the extra dummy line is a dummy line used to clear after 
            ' the last line
            If (needAddADum) Then
                ' only add when the dummy has not been added
                dum = CType(Me.itemArray(Me.itemArray.Count - 1), ItemClues)
                ' The check stops dummies piling up over repeated resizes.
                If dum.ClueNo <> 0 Then Me.itemArray.Add(New ItemClues(0, 0, ""))

            Else
                ' This is hard-code , we assume in the dummy line
                ' the clue number is zero
                dum = CType(Me.itemArray(Me.itemArray.Count - 1), ItemClues)
                ' An exact fit needs no dummy.
                If dum.ClueNo = 0 Then Me.itemArray.RemoveAt(Me.itemArray.Count - 1)
            End If
            If Me.itemTopIndex + maxLineOnOneScreen >= Me.itemArray.Count Then
                itemTopIndex = Me.itemArray.Count - maxLineOnOneScreen
                If itemTopIndex < 0 Then itemTopIndex = 0
            End If
            Me.vsb.Maximum = Me.itemArray.Count - 3
            ' A page step moves one row less than a full screen.
            Me.vsb.LargeChange = Me.Height \ Me.rowHeight - 1
        End If
        ReDrawLines(0, maxLineOnOneScreen, False)
    End Sub

    ''' <summary>
    ''' One display line. A positive ClueNo marks a first line, a negative one a continuation line,
    ''' and 0 the dummy.
    ''' </summary>
    Private Structure ItemClues
        Private _text As String
        Private _clueNo, _clueIndex As Integer
        Public Sub New(ByVal number As Integer, ByVal index As Integer, ByVal lineText As String)
            Me._clueNo = number
            Me._text = lineText
            Me._clueIndex = index
        End Sub
        Public ReadOnly Property ClueNo() As Integer
            Get
                Return Me._clueNo
            End Get
        End Property
        Public ReadOnly Property Text() As String
            Get
                Return Me._text
            End Get
        End Property
        ' position in Clues Array not the management array
        Public Property ClueIndex() As Integer
            Get
                Return Me._clueIndex
            End Get
            Set(ByVal value As Integer)
                Me._clueIndex = value
            End Set
        End Property
    End Structure

End Class
