''' <summary>
''' Writes the small puzzle used by the tests in each format. The grid is
''' CAT / O#A / WEB: 1 across CAT, 3 across WEB, 1 down COW, 2 down TAB.
''' </summary>
Module Puzzles
    Public Const ACROSS1 As String = "Feline"

    Function Folder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "mcw-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>grid holds three characters per cell: letter, answer and check state.</summary>
    Function Xpf(ByVal file As String, Optional ByVal grid As String = " C0 A0 T0 O0#   A0 W0 E0 B0", Optional ByVal version As Integer = 100) As String
        IO.File.WriteAllText(file, "<crossword version=""" & version & """ type=""standard""><title>Pets</title><author>Ann</author>" &
            "<width>3</width><height>3</height><grid>" & grid & "</grid>" &
            "<across><clue s=""1"">" & ACROSS1 & "</clue><clue s=""1"">Spider's home</clue></across>" &
            "<down><clue s=""1"">Milk giver</clue><clue s=""1"">Bar bill</clue></down><notes>Easy</notes></crossword>")
        Return file
    End Function

    Function Txt(ByVal file As String, Optional ByVal grid As String = "CAT" & vbLf & "O#A" & vbLf & "WEB") As String
        IO.File.WriteAllText(file, "<puzzle><title>Pets</title><width>3</width><height>3</height><grid>" & grid & "</grid>" &
            "<across>" & ACROSS1 & vbLf & "Spider's home</across><down>Milk giver" & vbLf & "Bar bill</down></puzzle>")
        Return file
    End Function

    ''' <summary>An Across Lite file: 52-byte header, solution, player grid, strings, clues, notes.</summary>
    Function Puz(ByVal file As String, Optional ByVal cutTo As Integer = 0) As String
        Dim data As New List(Of Byte)(New Byte(51) {})
        data(44) = 3
        data(45) = 3
        data.AddRange(Text.Encoding.ASCII.GetBytes("CATO.AWEB---------"))
        For Each s As String In {"Pets", "(c) Ann", "", ACROSS1, "Milk giver", "Bar bill", "Spider's home", "Easy"}
            data.AddRange(Text.Encoding.ASCII.GetBytes(s))
            data.Add(0)
        Next
        IO.File.WriteAllBytes(file, data.Take(If(cutTo > 0, cutTo, data.Count)).ToArray())
        Return file
    End Function

    ''' <summary>Opens the puzzle, with the given grid if any, in a new puzzle window.</summary>
    Function OpenPets(Optional ByVal grid As String = Nothing, Optional ByRef file As String = Nothing) As frmPuzzle
        Dim form As New frmPuzzle(New frmMain)
        file = Path.Combine(Folder(), "pets.xpf")
        If grid Is Nothing Then Xpf(file) Else Xpf(file, grid)
        Assert.True(form.Open(file))
        Return form
    End Function

    Function PuzzleOf(ByVal form As Form) As Puzzle
        Return DirectCast(Member(form, "m_puzzle"), Puzzle)
    End Function

    Function Cells(ByVal form As Form) As Puzzle.Cell()
        Return DirectCast(Member(PuzzleOf(form), "Cells"), Puzzle.Cell())
    End Function
End Module
