Public Class PuzzleFileTests
    <Fact>
    Sub OpensAnXpfPuzzleWithItsGridAndFirstClue()
        Dim form As New frmPuzzle(New frmMain)
        Assert.True(form.Open(Puzzles.Xpf(Path.Combine(Puzzles.Folder(), "pets.xpf"))))
        Dim puzzle As Puzzle = DirectCast(Member(form, "m_puzzle"), Puzzle)
        Assert.Equal(8, puzzle.CellsBlankTotal)
        Assert.Equal("MC: pets", form.Text)
        Assert.Equal({1, 3}, puzzle.CluesAcross.GetAllClues().Select(Function(c) c.ClueNo))
        Assert.Equal({1, 2}, puzzle.CluesDown.GetAllClues().Select(Function(c) c.ClueNo))
        Assert.Equal("A1. ", Member(Member(form, "clueBox"), "clueNumber"))
        Assert.Equal({Puzzles.ACROSS1}, Member(Member(form, "clueBox"), "lines"))
        form.Dispose()
    End Sub
End Class
