''' <summary>
''' Writes the shared pets puzzle into a fresh temporary folder in each of its three formats, opens
''' it in a new frmPuzzle and checks what the window loaded: grid, numbering, clues, title, notes,
''' saved progress and clue states. Open runs frmPuzzle.Open inside Ui.Run, so the given actions
''' answer any message box it raises, and it hands back both the result and the window. Puzzles read
''' from .puz or .txt are expected to take the .xpf name of their source. Tests that count messages
''' clear the shared Ui.Messages first.
''' </summary>
Public Class PuzzleFileTests
    ''' <summary>Opens file in a new puzzle window, answering any message box with OK.</summary>
    Private Shared Function Open(ByVal file As String, ByRef form As frmPuzzle, ByVal ParamArray answers() As Action(Of Form)) As Boolean
        ' Open runs inside the lambda, so its result is captured in a local; the window is handed
        ' back even when Open fails.
        Dim result As Boolean
        Dim opened As New frmPuzzle(New frmMain)
        Ui.Run(Sub() result = opened.Open(file), answers)
        form = opened
        Return result
    End Function

    Private Shared Sub AssertPetsLoaded(ByVal form As frmPuzzle)
        Dim puzzle As Puzzle = PuzzleOf(form)
        ' Nine cells less the one block give 8 blank cells.
        Assert.Equal(8, puzzle.CellsBlankTotal)
        Assert.Equal("MC: pets", form.Text)
        Assert.Equal({1, 3}, puzzle.CluesAcross.GetAllClues().Select(Function(c) c.ClueNo))
        Assert.Equal({1, 2}, puzzle.CluesDown.GetAllClues().Select(Function(c) c.ClueNo))
        Assert.Equal({"Milk giver", "Bar bill"}, puzzle.CluesDown.GetAllClues().Select(Function(c) c.Text))
        ' Cell 0 starts 1 across and 1 down, cell 2 starts 2 down and cell 6 starts 3 across;
        ' every other cell gets 0.
        Assert.Equal({1, 0, 2, 0, 0, 0, 3, 0, 0}, Cells(form).Select(Function(c) c.Number))
        ' The block at cell 4 has no answer, so it shows as ? here.
        Assert.Equal("CATO?AWEB", New String(Cells(form).Select(Function(c) If(c.CellType = CellType.Blank, c.Answer, "?"c)).ToArray()))
        Assert.Equal("A1. ", Member(Member(form, "clueBox"), "clueNumber"))
        Assert.Equal({Puzzles.ACROSS1}, Member(Member(form, "clueBox"), "lines"))
    End Sub

    <Fact>
    Sub OpensAnXpfPuzzleWithItsGridAndFirstClue()
        Dim form As frmPuzzle = Nothing
        Assert.True(Open(Puzzles.Xpf(Path.Combine(Puzzles.Folder(), "pets.xpf")), form))
        AssertPetsLoaded(form)
        Assert.Equal("Easy", PuzzleOf(form).Notes)
        form.Dispose()
    End Sub

    <Fact>
    Sub OpensAnAcrossLitePuzzleUnderTheXpfName()
        Dim form As frmPuzzle = Nothing
        Dim file As String = Puzzles.Puz(Path.Combine(Puzzles.Folder(), "pets.puz"))
        Assert.True(Open(file, form))
        AssertPetsLoaded(form)
        Assert.Equal("Pets", PuzzleOf(form).Title)
        Assert.Equal("Easy", PuzzleOf(form).Notes)
        Assert.Equal(Path.ChangeExtension(file, "xpf"), PuzzleOf(form).Filename)
        ' The evaluation version converts nothing on disk.
        Assert.False(IO.File.Exists(Path.ChangeExtension(file, "xpf")))
        form.Dispose()
    End Sub

    <Fact>
    Sub OpensATextPuzzleUnderTheXpfName()
        Dim form As frmPuzzle = Nothing
        Dim file As String = Puzzles.Txt(Path.Combine(Puzzles.Folder(), "pets.txt"))
        Assert.True(Open(file, form))
        AssertPetsLoaded(form)
        Assert.Equal(Path.ChangeExtension(file, "xpf"), PuzzleOf(form).Filename)
        form.Dispose()
    End Sub

    <Fact>
    Sub LoadsTheSavedProgressOfAnXpf()
        Dim form As frmPuzzle = Nothing
        Dim file As String = Path.Combine(Puzzles.Folder(), "pets.xpf")
        ' Three characters per cell: cC0 is a lowercase, so pencil, C; XA1 a wrong pen X; TT3 a
        ' revealed T; B2 a checked empty cell. Read back: 2 correct (C and T), 5 empty (cells 3,
        ' 5, 6, 7, 8), 2 checked and 1 revealed.
        Puzzles.Xpf(file, "cC0XA1TT3 O0#   A0 W0 E0 B2")
        Assert.True(Open(file, form))
        Dim cells() As Puzzle.Cell = Puzzles.Cells(form)
        Assert.Equal("CXT", cells(0).Letter & cells(1).Letter & cells(2).Letter)
        Assert.False(cells(0).Pen)
        Assert.True(cells(1).Pen)
        Assert.Equal({"None", "Wrong", "Revealed"}, cells.Take(3).Select(Function(c) c.CellState.ToString()))
        Assert.Equal(CellState.Checked, cells(8).CellState)
        Dim puzzle As Puzzle = PuzzleOf(form)
        Assert.Equal({2, 5, 2, 1}, {puzzle.CellsCorrectTotal, puzzle.CellsEmptyTotal, puzzle.CellsCheckedTotal, puzzle.CellsRevealedTotal})
        form.Dispose()
    End Sub

    <Fact>
    Sub ReadsTheClueStatesOfAnXpf()
        Dim folder As String = Puzzles.Folder()
        Dim file As String = Path.Combine(folder, "pets.xpf")
        ' The s attribute holds a clue's state: 0 reads as Completed, 2 as Wrong, and the
        ' untouched 1 of 1 across as Uncompleted.
        IO.File.WriteAllText(file, IO.File.ReadAllText(Puzzles.Xpf(file)).Replace("<clue s=""1"">Milk", "<clue s=""0"">Milk").Replace("<clue s=""1"">Bar", "<clue s=""2"">Bar"))
        Dim form As frmPuzzle = Nothing
        Assert.True(Open(file, form))
        Assert.Equal({"Completed", "Wrong"}, PuzzleOf(form).CluesDown.GetAllClues().Select(Function(c) c.ClueState.ToString()))
        Assert.Equal(ClueState.Uncompleted, PuzzleOf(form).CluesAcross.GetClue(1).ClueState)
        form.Dispose()
    End Sub

    <Fact>
    Sub BrokenFilesShowTheirFormatsMessageAndOpenNothing()
        Dim folder As String = Puzzles.Folder()
        Dim form As frmPuzzle = Nothing
        Ui.Messages.Clear()
        ' Two rows against a stated 3 by 3 size give 6 cells instead of 9.
        Assert.False(Open(Puzzles.Txt(Path.Combine(folder, "short.txt"), "CAT" & vbLf & "O#A"), form, Press("OK")))
        Assert.Contains("The total cells does not match the stated grid size.", Ui.Messages.Last())
        ' Version 101 is one more than the default 100 that every other test opens.
        Assert.False(Open(Puzzles.Xpf(Path.Combine(folder, "newer.xpf"), version:=101), form, Press("OK")))
        Assert.Contains("does not support the newer puzzle format", Ui.Messages.Last())
        ' 90 bytes keep the 52-byte header, the two 9-byte grids and 20 bytes of strings: Pets,
        ' (c) Ann and the empty string with their zero bytes take 14, so Feline is cut before its
        ' zero byte.
        Assert.False(Open(Puzzles.Puz(Path.Combine(folder, "cut.puz"), 52 + 18 + 20), form, Press("OK")))
        Assert.Contains("Not a Across Lite .PUZ puzzle file", Ui.Messages.Last())
        ' One character is far short of three for each of nine cells.
        Assert.False(Open(Puzzles.Xpf(Path.Combine(folder, "bad.xpf"), "C"), form, Press("OK")))
        Assert.Contains("Not a MobileCrossword .XPF puzzle file", Ui.Messages.Last())
        Assert.Equal(4, Ui.Messages.Count)
        Dim other As String = Path.Combine(folder, "other.xpf")
        IO.File.WriteAllText(other, IO.File.ReadAllText(Puzzles.Xpf(other)).Replace("standard", "cryptoword"))
        ' A puzzle whose type is not standard is refused with no answers supplied.
        Assert.False(Open(other, form))
    End Sub

    <Fact>
    Sub AskesBeforeConvertingOverAnExistingXpf()
        Dim folder As String = Puzzles.Folder()
        Puzzles.Xpf(Path.Combine(folder, "pets.xpf"))
        Dim form As frmPuzzle = Nothing
        Ui.Messages.Clear()
        ' Converting pets.txt would overwrite the pets.xpf written above; answering No cancels the
        ' open, Yes goes ahead.
        Assert.False(Open(Puzzles.Txt(Path.Combine(folder, "pets.txt")), form, Press("No")))
        Assert.Contains("a file with this name already exists", Ui.Messages.Single())
        Assert.True(Open(Path.Combine(folder, "pets.txt"), form, Press("Yes")))
        form.Dispose()
    End Sub
End Class
