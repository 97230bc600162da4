''' <summary>Solving in the puzzle window, through the grid's key and mouse handlers and the menus.</summary>
Public Class SolvingTests
    ''' <summary>
    ''' One character per cell in grid order: the cell's letter, a space when it is empty, and # for
    ''' a block; typing ca into an empty grid gives "CA  #    ".
    ''' </summary>
    Private Shared Function Letters(ByVal form As Form) As String
        Return New String(Cells(form).Select(Function(c) If(c.CellType = CellType.Blank, c.Letter, "#"c)).ToArray())
    End Function

    ''' <summary>
    ''' The selected cell as row * 3 + column, so 6 is the bottom-left cell.
    ''' </summary>
    Private Shared Function Selected(ByVal form As Form) As Integer
        Return CInt(Member(PuzzleOf(form), "SelectedCell"))
    End Function

    ''' <summary>
    ''' The clue box's number text, such as "A1. ", followed by its wrapped lines joined with
    ''' spaces, giving "A1. Feline".
    ''' </summary>
    Private Shared Function ClueShown(ByVal form As Form) As String
        Return CStr(Member(Member(form, "clueBox"), "clueNumber")) & String.Join(" ", DirectCast(Member(Member(form, "clueBox"), "lines"), String()))
    End Function

    ''' <summary>The longest run of text pixels along a row of a clue list's first clue, right of its number: a strike-out line spans the word.</summary>
    Private Shared Function LongestTextRun(ByVal list As Control) As Integer
        ' Scans each row of the first clue from the text's left edge, taking the pixel two to the
        ' left of that edge as background; a run resets on any background pixel. Letters give
        ' short runs, while a strike-out line is as long as the word.
        Dim image As Bitmap = DirectCast(Member(list, "screenBufferImage"), Bitmap)
        Dim left As Integer = CInt(Member(list, "TextLeftPosition"))
        Dim longest As Integer = 0
        For y As Integer = 0 To CInt(Member(list, "rowHeight")) - 1
            Dim run As Integer = 0
            For x As Integer = left To image.Width - 1
                run = If(image.GetPixel(x, y) = image.GetPixel(left - 2, y), 0, run + 1)
                longest = Math.Max(longest, run)
            Next
        Next
        Return longest
    End Function

    Private Shared Sub Key(ByVal form As Form, ByVal keyData As Keys)
        ' Calls the grid's OnKeyDown directly, so keys reach the puzzle control without going
        ' through the form.
        CallMethod(PuzzleOf(form), "OnKeyDown", New KeyEventArgs(keyData))
    End Sub

    ''' <summary>
    ''' One OnKeyPress per character; the tests type lowercase and find uppercase letters in the
    ''' grid.
    ''' </summary>
    Private Shared Sub Type(ByVal form As Form, ByVal text As String)
        For Each c As Char In text
            CallMethod(PuzzleOf(form), "OnKeyPress", New KeyPressEventArgs(c))
        Next
    End Sub

    ''' <summary>Presses and releases the mouse on a cell, given by its index in the 3 by 3 grid.</summary>
    Private Shared Sub ClickCell(ByVal form As Form, ByVal index As Integer)
        ' The click lands on the cell's centre: for index 7 with CellSize 24 that is the offset
        ' plus 1 * 24 + 12 across and 2 * 24 + 12 down.
        Dim puzzle As Puzzle = PuzzleOf(form)
        Dim size As Integer = CInt(Member(puzzle, "CellSize"))
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, CInt(Member(puzzle, "offsetPixelX")) + (index Mod 3) * size + size \ 2, CInt(Member(puzzle, "offsetPixelY")) + (index \ 3) * size + size \ 2, 0)
        CallMethod(puzzle, "OnMouseDown", args)
        CallMethod(puzzle, "OnMouseUp", args)
    End Sub

    Private Shared Function Popup(ByVal form As Form, ByVal menu As String, ByVal ParamArray items() As String) As Boolean()
        ' Raising OnPopup lets the menu set its items' Enabled state before they are read.
        CallMethod(Member(form, menu), "OnPopup", EventArgs.Empty)
        Return items.Select(Function(i) DirectCast(Member(form, i), MenuItem).Enabled).ToArray()
    End Function

    <Fact>
    Sub AClickSelectsAWordAndASecondClickTurnsIt()
        Dim form As frmPuzzle = OpenPets()
        ' Cell 6 starts both 3 across and 1 down: the first click picks across, a second click on
        ' the same cell turns to down without moving the cursor.
        ClickCell(form, 6)
        Assert.Equal("A3. Spider's home", ClueShown(form))
        ClickCell(form, 6)
        Assert.Equal("D1. Milk giver", ClueShown(form))
        Assert.Equal(6, Selected(form))
        form.Dispose()
    End Sub

    <Fact>
    Sub TypedLettersFillTheWordAndMoveOn()
        Dim form As frmPuzzle = OpenPets()
        ' Typing from cell 0 fills C and A along 1 across, leaves the cursor on cell 2 and drops
        ' the empty count from 8 to 6.
        Type(form, "ca")
        Assert.Equal("CA  #    ", Letters(form))
        Assert.Equal(2, Selected(form))
        Assert.Equal(6, PuzzleOf(form).CellsEmptyTotal)
        form.Dispose()
    End Sub

    <Fact>
    Sub JumpToNextBlankSkipsFilledCellsOnlyWhenOn()
        ' Cell 1 already holds A, so with skipping on the cursor jumps from cell 0 past it to cell
        ' 2.
        Dim form As frmPuzzle = OpenPets(" C0AA0 T0 O0#   A0 W0 E0 B0")
        Type(form, "c")
        Assert.Equal(2, Selected(form))
        form.Dispose()
        ' GameOptions is shared by every test, so the option is put back on in Finally even if an
        ' assert fails.
        GameOptions.SkipToNextBlank = False
        Try
            form = OpenPets(" C0AA0 T0 O0#   A0 W0 E0 B0")
            Type(form, "c")
            Assert.Equal(1, Selected(form))
            Type(form, "at")
            Assert.Equal(ClueState.Completed, PuzzleOf(form).CluesAcross.GetClue(1).ClueState)
            ClickCell(form, 0)
            Type(form, "cow")
            Assert.Equal(ClueState.Completed, PuzzleOf(form).CluesDown.GetClue(1).ClueState)
            form.Dispose()
        Finally
            GameOptions.SkipToNextBlank = True
        End Try
    End Sub

    <Fact>
    Sub BackspaceDeleteArrowsAndEnterMoveAndClear()
        Dim form As frmPuzzle = OpenPets()
        Type(form, "ca")
        ' Two Backspaces from cell 2 leave the cursor on cell 0 with only A erased; Delete then
        ' clears cell 0 without moving.
        Key(form, Keys.Back)
        Key(form, Keys.Back)
        Assert.Equal(0, Selected(form))
        Assert.Equal("C   #    ", Letters(form))
        Key(form, Keys.Delete)
        Assert.Equal(0, Selected(form))
        Assert.Equal("    #    ", Letters(form))
        Key(form, Keys.Right)
        Key(form, Keys.Enter)
        Assert.Equal("A1. Feline", ClueShown(form))
        ' Down from cell 1 passes the block at cell 4 and lands on cell 7 in 3 across; Left and
        ' Enter then turn to 1 down at cell 6, and Up goes to cell 3.
        Key(form, Keys.Down)
        Assert.Equal(7, Selected(form))
        Assert.Equal("A3. Spider's home", ClueShown(form))
        Key(form, Keys.Left)
        Key(form, Keys.Enter)
        Assert.Equal(6, Selected(form))
        Assert.Equal("D1. Milk giver", ClueShown(form))
        Key(form, Keys.Up)
        Assert.Equal(3, Selected(form))
        form.Dispose()
    End Sub

    <Fact>
    Sub BracketKeysGoToTheNextAndPreviousClueAndWrap()
        Dim form As frmPuzzle = OpenPets()
        ' The closing bracket moves to 3 across and then wraps back to 1; the opening bracket
        ' wraps back to 3 and puts the cursor on its first cell, 6.
        Key(form, Keys.OemCloseBrackets)
        Assert.Equal("A3. Spider's home", ClueShown(form))
        Key(form, Keys.OemCloseBrackets)
        Assert.Equal(1, PuzzleOf(form).ClueNo)
        Key(form, Keys.OemOpenBrackets)
        Assert.Equal(3, PuzzleOf(form).ClueNo)
        Assert.Equal(6, Selected(form))
        form.Dispose()
    End Sub

    <Fact>
    Sub ShiftSpaceTurnsALetterBetweenPenAndPencil()
        Dim form As frmPuzzle = OpenPets()
        Type(form, "c")
        Key(form, Keys.Left)
        ' Shift+Space turns cell 0's letter to pencil and also moves the cursor on to cell 1.
        Key(form, Keys.Shift Or Keys.Space)
        Assert.False(Cells(form)(0).Pen)
        Assert.Equal(1, Selected(form))
        form.Dispose()
    End Sub

    <Fact>
    Sub TheCongratulationsComeOnceWhenTheLastLetterIsRight()
        ' Every cell but 8 already holds its right letter, so typing b completes the grid and
        ' shows the one message; the later x leaves B in place and no second message comes.
        Dim form As frmPuzzle = OpenPets("CC0AA0TT0OO0#  AA0WW0EE0 B0")
        Shown(form, Sub(f)
                        ClickCell(f, 8)
                        Type(f, "b")
                        ClickCell(f, 8)
                        Type(f, "x")
                        Assert.Equal("CATO#AWEB", Letters(f))
                    End Sub, Press("OK"))
        Assert.Contains("Congratulations", Ui.Messages.Single())
    End Sub

    <Fact>
    Sub TheClueListsTakeTheChosenClueBackToTheGrid()
        Dim form As frmPuzzle = OpenPets()
        Shown(form, Sub(f)
                        Type(f, "cat")
                        Dim toolbar As ToolBar = DirectCast(Member(f, "tbrMain"), ToolBar)
                        ' Toolbar button 1 swaps the grid for the across clue list.
                        CallMethod(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons(1)))
                        Dim across As Control = DirectCast(Member(f, "m_across"), Control)
                        Assert.True(across.Visible)
                        Assert.False(PuzzleOf(f).Visible)
                        ' Typing cat completed 1 across, so its row is drawn struck out: a run of
                        ' 20 to 200 pixels, longer than any letter.
                        Assert.InRange(LongestTextRun(across), 20, 200)
                        Assert.Equal(ClueState.Completed, DirectCast(Member(across, "m_Clues"), Clue())(0).ClueState)
                        CallMethod(across, "OnKeyDown", New KeyEventArgs(Keys.Down))
                        CallMethod(across, "OnKeyDown", New KeyEventArgs(Keys.Down))
                        CallMethod(across, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                        Assert.True(PuzzleOf(f).Visible)
                        Assert.Equal("A3. Spider's home", ClueShown(f))
                        Assert.Equal(6, Selected(f))

                        CallMethod(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons(2)))
                        Dim down As Control = DirectCast(Member(f, "m_down"), Control)
                        Assert.True(down.Visible)
                        ' A point just below rowHeight is in the second row of the down list, 2
                        ' down, whose first cell is 2.
                        Dim row As New MouseEventArgs(MouseButtons.Left, 1, 40, CInt(Member(down, "rowHeight")) + 2, 0)
                        CallMethod(down, "OnMouseDown", row)
                        CallMethod(down, "OnMouseUp", row)
                        Assert.False(down.Visible)
                        Assert.Equal("D2. Bar bill", ClueShown(f))
                        Assert.Equal(2, Selected(f))

                        ' A narrower list wraps "Milk giver" and keeps D2 chosen; the grid's D1 then moves the highlight.
                        down.Width = 90
                        Assert.Equal(2, DirectCast(down, CluesListView).ClueNo)
                        ' Clicking cell 0 while the grid reads down chooses 1 down; once the list
                        ' is shown again and redrawn, its ClueNo follows and the top row carries
                        ' the ActiveCaption highlight.
                        ClickCell(f, 0)
                        CallMethod(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons(2)))
                        down.Refresh()
                        Assert.Equal(1, DirectCast(down, CluesListView).ClueNo)
                        Assert.Equal(SystemColors.ActiveCaption.ToArgb(), DirectCast(Member(down, "screenBufferImage"), Bitmap).GetPixel(1, 2).ToArgb())
                    End Sub)
    End Sub

    <Fact>
    Sub AClueListThatFitsItsHeightExactlyShowsAndSelectsItsLastClue()
        ' Five clues in a list exactly three rows high; each click lands inside the bottom visible
        ' row.
        Dim list As New CluesListView({New Clue(1, "One"), New Clue(2, "Two"), New Clue(3, "Three"), New Clue(4, "Four"), New Clue(5, "Five")})
        list.Bounds = New Rectangle(0, 0, 200, 100)
        Dim row As Integer = CInt(Member(list, "rowHeight"))
        list.Height = 3 * row
        For i As Integer = 1 To 3
            CallMethod(list, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 40, 2 * row + 1, 0))
        Next
        ' Three clicks on the bottom row end on clue 5, so the last clue is reached when the
        ' height is an exact number of rows.
        Assert.Equal(5, list.ClueNo)
        ' With five rows showing, the fifth row's pixel at y = 4 * row + 2 carries the highlight.
        list.Height = 5 * row
        Assert.Equal(SystemColors.ActiveCaption.ToArgb(), DirectCast(Member(list, "screenBufferImage"), Bitmap).GetPixel(1, 4 * row + 2).ToArgb())
        list.Dispose()
    End Sub

    <Fact>
    Sub CtrlQInAClueListRemembersThePuzzle()
        Dim form As frmPuzzle = OpenPets()
        Shown(form, Sub(f)
                        Dim toolbar As ToolBar = DirectCast(Member(f, "tbrMain"), ToolBar)
                        CallMethod(toolbar, "OnButtonClick", New ToolBarButtonClickEventArgs(toolbar.Buttons(2)))
                        ' Blanked first, so only Ctrl+Q in the down list can have stored the
                        ' puzzle's file name.
                        GameOptions.LastPuzzle = ""
                        CallMethod(Member(f, "m_down"), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Q))
                        Assert.Equal(PuzzleOf(f).Filename, GameOptions.LastPuzzle)
                    End Sub)
    End Sub

    <Fact>
    Sub ThePuzzleMenuChecksRevealsAndTellsAndFollowsTheCanRules()
        Dim form As frmPuzzle = OpenPets()
        Dim items() As String = {"mnuPuzzleCheckCurrentLetter", "mnuPuzzleCheckSelectionOnly", "mnuPuzzleCheckAllLetters", "mnuPuzzleRevealCurrentLetter", "mnuPuzzleRevealSelectionOnly"}
        Shown(form, Sub(f)
                        ' On an empty cell 0 only Check All Letters and the two reveals are on.
                        Assert.Equal({False, False, True, True, True}, Popup(f, "mnuPuzzle", items))
                        Type(f, "x")
                        Key(f, Keys.Left)
                        ' A wrong X under the cursor turns every item on, in the menu and the
                        ' context menu alike.
                        Assert.Equal({True, True, True, True, True}, Popup(f, "mnuPuzzle", items))
                        Assert.Equal({True, True, True, True, True}, Popup(f, "cmuPuzzle", items.Select(Function(i) i.Replace("mnu", "cmu")).ToArray()))
                        Click(f, "mnuPuzzleCheckCurrentLetter")
                        Assert.Equal(CellState.Wrong, Cells(f)(0).CellState)
                        ' With the only letter already checked, both the current-letter and the
                        ' selection checks go off.
                        Assert.Equal({False, False, True, True, True}, Popup(f, "mnuPuzzle", items))
                        Click(f, "mnuPuzzleRevealCurrentLetter")
                        Assert.Equal("C", Cells(f)(0).Letter.ToString())
                        Assert.Equal({False, False, True, False, True}, Popup(f, "mnuPuzzle", items))
                        Click(f, "mnuPuzzleInformation")
                        Click(f, "mnuPuzzleStatistics")
                    End Sub, Press("OK"), Press("OK"))
        ' The two OK answers close Information (title, vbCrLf, author) and Statistics: 8 cells, 7
        ' empty, and cell 0 counted as both revealed and checked.
        Assert.Equal({"Pets" & vbCrLf & "Ann", "Total cells: " & vbTab & vbTab & "8" & vbLf & "Empty cells: " & vbTab & vbTab & "7" & vbLf & "Revealed cells: " & vbTab & "1" & vbLf & "Checked cells: " & vbTab & "1"}, Ui.Messages)
    End Sub

    <Fact>
    Sub ChecksCountEachWrongCellOnce()
        Dim form As frmPuzzle = OpenPets()
        Shown(form, Sub(f)
                        ' xyz puts three wrong letters in 1 across; checking all, the selection
                        ' and cell 0 again still counts each wrong cell once, 3 in total.
                        Type(f, "xyz")
                        Click(f, "mnuPuzzleCheckAllLetters")
                        Click(f, "mnuPuzzleCheckSelectionOnly")
                        ClickCell(f, 0)
                        Click(f, "mnuPuzzleCheckCurrentLetter")
                        Assert.Equal(3, PuzzleOf(f).CellsCheckedTotal)
                        Assert.True(Cells(f).Take(3).All(Function(c) c.CellState = CellState.Wrong))
                        ClickCell(f, 0)
                        ' A right letter over a wrong one leaves the cell Checked rather than
                        ' Wrong, and a further Check All keeps the total at 3.
                        Type(f, "c")
                        Assert.Equal(CellState.Checked, Cells(f)(0).CellState)
                        Click(f, "mnuPuzzleCheckAllLetters")
                        Assert.Equal(3, PuzzleOf(f).CellsCheckedTotal)
                        ClickCell(f, 6)
                        Type(f, "w")
                        ' W in cell 6 is right and the rest of 3 across is empty, so checking the
                        ' selection gives the only message, that it is correct.
                        Click(f, "mnuPuzzleCheckSelectionOnly")
                    End Sub, Press("OK"))
        Assert.Equal({"Current selection is correct."}, Ui.Messages)
    End Sub

    <Fact>
    Sub RevealsFillTheAnswersAndCompleteThePuzzle()
        Dim form As frmPuzzle = OpenPets()
        Shown(form, Sub(f)
                        Dim puzzle As Puzzle = PuzzleOf(f)
                        Click(f, "mnuPuzzleRevealSelectionOnly")
                        Assert.Equal("CAT #    ", Letters(f))
                        Assert.Equal(ClueState.Completed, puzzle.CluesAcross.GetClue(1).ClueState)
                        ClickCell(f, 6)
                        Type(f, "x")
                        Click(f, "mnuPuzzleRevealIncorrectLetters")
                        Assert.Equal("W"c, Cells(f)(6).Letter)
                        ' The three revealed letters of 1 across plus W give 4.
                        Assert.Equal(4, puzzle.CellsRevealedTotal)
                        Click(f, "mnuPuzzleRevealCompleteSolution")
                        Assert.Equal("CATO#AWEB", Letters(f))
                        Assert.True(puzzle.Completed)
                        ' Revealing the whole solution counts every blank cell once, 8, and
                        ' completes the puzzle; both reveals are then off.
                        Assert.Equal(8, puzzle.CellsRevealedTotal)
                        Assert.True(puzzle.CluesDown.GetAllClues().All(Function(c) c.ClueState = ClueState.Completed))
                        Assert.Equal({False, False}, Popup(f, "mnuPuzzle", "mnuPuzzleRevealCurrentLetter", "mnuPuzzleRevealCompleteSolution"))
                    End Sub, Press("OK"))
        Assert.Contains("Congratulations", Ui.Messages.Single())
    End Sub

    <Fact>
    Sub TypingKeepsTheCorrectAndEmptyTotals()
        Dim form As frmPuzzle = OpenPets()
        Dim puzzle As Puzzle = PuzzleOf(form)
        Type(form, "x")
        ' A wrong letter fills a cell without making it correct; overwriting it with C keeps 7
        ' empty and adds 1 correct, and Delete undoes both.
        Assert.Equal({0, 7}, {puzzle.CellsCorrectTotal, puzzle.CellsEmptyTotal})
        Key(form, Keys.Left)
        Type(form, "c")
        Assert.Equal({1, 7}, {puzzle.CellsCorrectTotal, puzzle.CellsEmptyTotal})
        Key(form, Keys.Left)
        Key(form, Keys.Delete)
        Assert.Equal({0, 8}, {puzzle.CellsCorrectTotal, puzzle.CellsEmptyTotal})
        form.Dispose()
        ' Every cell here has a space as its answer, and q typed into one counts as correct.
        form = OpenPets("   " & "   " & "   " & "   " & "#  " & "   " & "   " & "   " & "   ")
        Type(form, "q")
        Assert.Equal({1, 7}, {PuzzleOf(form).CellsCorrectTotal, PuzzleOf(form).CellsEmptyTotal})
        form.Dispose()
    End Sub

    <Fact>
    Sub FilledWordsMarkTheirCluesCompletedAcrossAndDown()
        Dim form As frmPuzzle = OpenPets()
        Dim puzzle As Puzzle = PuzzleOf(form)
        Type(form, "cat")
        ' Cell 3 is only in a down word, so clicking it shows 1 down; o then moves the cursor to
        ' cell 6.
        ClickCell(form, 3)
        Assert.Equal("D1. Milk giver", ClueShown(form))
        Type(form, "o")
        Assert.Equal(6, Selected(form))
        Type(form, "w")
        Assert.Equal({ClueState.Completed, ClueState.Uncompleted}, puzzle.CluesAcross.GetAllClues().Select(Function(c) c.ClueState).ToArray())
        Assert.Equal({ClueState.Completed, ClueState.Uncompleted}, puzzle.CluesDown.GetAllClues().Select(Function(c) c.ClueState).ToArray())
        ClickCell(form, 3)
        ' Clearing O uncompletes 1 down but leaves 1 across, which does not pass through cell 3,
        ' completed.
        Key(form, Keys.Delete)
        Assert.Equal(ClueState.Uncompleted, puzzle.CluesDown.GetClue(1).ClueState)
        Assert.Equal(ClueState.Completed, puzzle.CluesAcross.GetClue(1).ClueState)
        form.Dispose()
    End Sub

    <Fact>
    Sub ClueNumbersWrapAtBothEnds()
        Dim list As New Clues({New Clue(1, "a"), New Clue(4, "b"), New Clue(9, "c")})
        ' Numbers 1, 4 and 9 are not consecutive; the clue after 9 wraps to 1 and the one before 1
        ' wraps to 9.
        Assert.Equal({4, 9, 1}, {list.NextClueNo(1), list.NextClueNo(4), list.NextClueNo(9)})
        Assert.Equal({9, 1, 4}, {list.PreviousClueNo(1), list.PreviousClueNo(4), list.PreviousClueNo(9)})
    End Sub

    <Fact>
    Sub SplitLinesBreaksAfterHyphensAndAtSpaces()
        Using image As New Bitmap(10, 10), g As Graphics = Graphics.FromImage(image)
            Dim font As New Font("Tahoma", 8)
            ' The width fits Twenty-fi but not Twenty-five, so the line must break after the
            ' hyphen.
            Dim width As Integer = CInt(g.MeasureString("Twenty-fi", font).Width)
            Dim split As New SplitLines(g, width)
            split.Font = font
            Dim lines() As String = split.SplitIntoLines("Twenty-five wild horses ran")
            Assert.Equal("Twenty-", lines(0))
            ' Joining with spaces and dropping the space after each hyphen rebuilds the text, so
            ' nothing is lost or added at the breaks.
            Assert.Equal("Twenty-five wild horses ran", String.Join(" ", lines).Replace("- ", "-"))
            Assert.True(lines.All(Function(l) Not l.StartsWith(" ") AndAlso g.MeasureString(l, font).Width <= width))
            Assert.Equal({"x"}, split.SplitIntoLines("x"))
            split.Dispose()
        End Using
    End Sub

    <Fact>
    Sub TheEditMenuCutsCopiesAndPastesTheWord()
        Dim form As frmPuzzle = OpenPets()
        Shown(form, Sub(f)
                        Type(f, "cat")
                        ' With a filled word under the cursor, Cut, Copy and Delete Selection are
                        ' all on.
                        Assert.Equal({True, True, True}, Popup(f, "mnuEdit", "mnuEditCut", "mnuEditCopy", "mnuEditDeleteSelection"))
                        Click(f, "mnuEditCopy")
                        Assert.Equal("CAT", Clipboard.GetData())
                        ClickCell(f, 6)
                        Assert.True(Popup(f, "mnuEdit", "mnuEditPaste").Single())
                        ' Pasting at cell 6 writes CAT along 3 across.
                        Click(f, "mnuEditPaste")
                        Assert.Equal("CAT # CAT", Letters(f))
                        ClickCell(f, 0)
                        Click(f, "mnuEditCut")
                        Assert.Equal("    # CAT", Letters(f))
                        Assert.Equal("CAT", Clipboard.GetData())
                        ClickCell(f, 6)
                        Click(f, "mnuEditDeleteSelection")
                        Assert.Equal("    #    ", Letters(f))
                        Type(f, "web")
                        ' Clear Grid asks first; the Yes answer lets it erase WEB, and its warning
                        ' is the only message.
                        Click(f, "mnuEditClearGrid")
                        Assert.Equal("    #    ", Letters(f))
                        ' The pen starts on, so one click of Use Pen turns it and its check mark
                        ' off.
                        Click(f, "mnuEditUsePen")
                        Assert.False(PuzzleOf(f).Pen)
                        Assert.False(DirectCast(Member(f, "mnuEditUsePen"), MenuItem).Checked)
                    End Sub, Press("Yes"))
        Assert.Contains("All letters will be deleted", Ui.Messages.Single())
    End Sub

    <Fact>
    Sub TheViewMenuTogglesScrollBarsAndZooms()
        Dim form As frmPuzzle = OpenPets()
        Try
            Shown(form, Sub(f)
                            Click(f, "mnuViewHorizontalScrollBar")
                            Click(f, "mnuViewVerticalScrollBar")
                            Assert.False(PuzzleOf(f).HorizontalScrollBar)
                            Assert.False(PuzzleOf(f).VerticalScrollBar)
                            Click(f, "mnuViewZoom50")
                            Assert.Equal(15, CInt(Member(PuzzleOf(f), "CellSize")))
                            Click(f, "mnuViewZoom100")
                            Assert.Equal(24, CInt(Member(PuzzleOf(f), "CellSize")))
                            Assert.True(DirectCast(Member(f, "mnuViewZoom100"), MenuItem).Checked)
                        End Sub)
            ' Write stores the options, so a new Options reads back Zoom 100; Finally sets the
            ' shared Zoom back to 75 for the other tests.
            GameOptions.Write()
            Assert.Equal(100, New Options().Zoom)
        Finally
            GameOptions.Zoom = 75
        End Try
    End Sub
End Class
