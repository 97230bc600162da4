Public Class SolvingTests
    Private Shared Function OpenPets(Optional ByVal grid As String = Nothing) As frmPuzzle
        Dim form As New frmPuzzle(New frmMain)
        Dim file As String = Path.Combine(Puzzles.Folder(), "pets.xpf")
        If grid Is Nothing Then Puzzles.Xpf(file) Else Puzzles.Xpf(file, grid)
        Assert.True(form.Open(file))
        Return form
    End Function

    Private Shared Function PuzzleOf(ByVal form As frmPuzzle) As Puzzle
        Return DirectCast(Member(form, "m_puzzle"), Puzzle)
    End Function

    Private Shared Sub Key(ByVal puzzle As Puzzle, ByVal keyData As Keys)
        CallMethod(puzzle, "OnKeyDown", New KeyEventArgs(keyData))
    End Sub

    <Fact>
    Sub BracketKeysMoveToTheNextClue()
        Dim form As frmPuzzle = OpenPets()
        Dim puzzle As Puzzle = PuzzleOf(form)
        Key(puzzle, Keys.OemCloseBrackets)
        Assert.Equal(3, puzzle.ClueNo)
        Assert.Equal("A3. ", Member(Member(form, "clueBox"), "clueNumber"))
        form.Dispose()
    End Sub

    <Fact>
    Sub CtrlQRemembersThePuzzle()
        Dim form As frmPuzzle = OpenPets()
        Key(PuzzleOf(form), Keys.Control Or Keys.Q)
        Assert.Equal(PuzzleOf(form).Filename, GameOptions.LastPuzzle)
        form.Dispose()
    End Sub
End Class
