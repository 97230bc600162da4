Imports System.Reflection

Public Class StartTests
    Private Shared ReadOnly Documents As String = [Const].DOCUMENT_FOLDER.Replace("\", "/")
    Private Shared ReadOnly Beside As String = [Const].STARTUP_PATH

    Shared Sub New()
        Directory.CreateDirectory(Documents)
    End Sub

    ''' <summary>Starts the program as a user does, with the state of a new process.</summary>
    Private Shared Sub Start(ByVal args() As String, ByVal ParamArray answers() As Action(Of Form))
        StartAfter("", args, answers)
    End Sub

    ''' <summary>Starts the program as a user does, with lastPuzzle remembered from an earlier run.</summary>
    Private Shared Sub StartAfter(ByVal lastPuzzle As String, ByVal args() As String, ByVal ParamArray answers() As Action(Of Form))
        GetType(frmMain).GetField("sLaunchFile", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        GameOptions.LastPuzzle = lastPuzzle
        Ui.Run(Sub() frmMain.Main(args), answers)
    End Sub

    Private Shared Function ListOf(ByVal main As Form) As InTheHand.Windows.Forms.DocumentList
        Return DirectCast(Member(main, "dltPuzzles"), InTheHand.Windows.Forms.DocumentList)
    End Function

    Private Shared Function Listed(ByVal main As Form) As String()
        Return ListOf(main).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Sub StartShowsTheEvaluationScreenThenThePuzzleList()
        Puzzles.Xpf(Path.Combine(Documents, "start.xpf"))
        Dim captions() As String = Nothing
        Dim tools() As String = Nothing
        Dim list() As String = Nothing
        Start({},
              Sub(app)
                  captions = {"Play", "Code…", "Help"}.Where(Function(c) Find(Of Button)(app, Function(b) b.Text = c) IsNot Nothing).ToArray()
                  Press("Play")(app)
              End Sub,
              Check(Sub(main)
                        tools = DirectCast(Member(main, "mnuTools"), MenuItem).MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray()
                        list = Listed(main)
                    End Sub))
        Assert.Equal({"Play", "Code…", "Help"}, captions)
        Assert.Contains("Register MobileCrossword…", tools)
        Assert.Contains("start", list)
    End Sub

    <Fact>
    Sub InstallCopiesTheBundledPuzzlesKeepingExistingOnesWhenTicked()
        Puzzles.Xpf(Path.Combine(Beside, "acid.xpf"))
        Puzzles.Xpf(Path.Combine(Beside, "kept.xpf"))
        IO.File.WriteAllText(Path.Combine(Documents, "kept.xpf"), "mine")
        Start({}, Press("Play"),
              Sub(install)
                  DirectCast(Member(install, "cbxDoNotOverWrite"), CheckBox).Checked = True
                  Press("Yes")(install)
              End Sub,
              Check(Sub(main) Assert.Contains("acid", Listed(main))))
        Assert.True(IO.File.Exists(Path.Combine(Documents, "acid.xpf")))
        Assert.Equal("mine", IO.File.ReadAllText(Path.Combine(Documents, "kept.xpf")))
        Assert.Empty(Directory.GetFiles(Beside, "*.xpf"))
    End Sub

    <Fact>
    Sub InstallNoDeletesTheBundledPuzzlesAndCancelQuits()
        IO.File.Delete(Path.Combine(Documents, "skipped.xpf"))
        Puzzles.Xpf(Path.Combine(Beside, "acid.xpf"))
        Puzzles.Xpf(Path.Combine(Beside, "skipped.xpf"))
        Start({}, Press("Play"), Press("Cancel"))
        Assert.Equal(2, Directory.GetFiles(Beside, "*.xpf").Length)
        Start({}, Press("Play"), Press("No"), Check(Sub(main) Return))
        Assert.Empty(Directory.GetFiles(Beside, "*.xpf"))
        Assert.False(IO.File.Exists(Path.Combine(Documents, "skipped.xpf")))
    End Sub

    <Fact>
    Sub ActivatingAListedPuzzleOpensIt()
        Puzzles.Xpf(Path.Combine(Documents, "listed.xpf"))
        Dim caption As String = Nothing
        Start({}, Press("Play"),
              Check(Sub(main)
                        Dim list As InTheHand.Windows.Forms.DocumentList = ListOf(main)
                        list.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "listed").Selected = True
                        CallMethod(list, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                    End Sub),
              Check(Sub(puzzle) caption = puzzle.Text))
        Assert.Equal("MC: listed", caption)
    End Sub

    <Fact>
    Sub TheListFilterComesFromTheOptionsAndIsKept()
        Puzzles.Txt(Path.Combine(Documents, "plain.txt"))
        Dim before() As String = Nothing
        Dim after() As String = Nothing
        Start({}, Press("Play"),
              Check(Sub(main)
                        before = Listed(main)
                        Click(main, "mnuToolsOptions")
                        after = Listed(main)
                    End Sub),
              Check(Sub(options) DirectCast(Member(options, "cbxDisplay"), ComboBox).SelectedIndex = 2))
        Assert.DoesNotContain("plain", before)
        Assert.Contains("plain", after)
        Assert.Equal(2, New Options().DisplayInListView)
        Dim filter As Integer
        Start({}, Press("Play"), Check(Sub(main) filter = ListOf(main).FilterIndex))
        Assert.Equal(3, filter)
        GameOptions.DisplayInListView = 1
    End Sub

    <Fact>
    Sub APuzzleGivenAtStartOpensAndOtherwiseTheLastOne()
        Dim file As String = Puzzles.Xpf(Path.Combine(Puzzles.Folder(), "given.xpf"))
        Dim caption As String = Nothing
        Start({file}, Press("Play"), Check(Sub(puzzle) caption = puzzle.Text), Check(Sub(main) Return))
        Assert.Equal("MC: given", caption)
        caption = Nothing
        StartAfter(Puzzles.Xpf(Path.Combine(Puzzles.Folder(), "last.xpf")), {}, Press("Play"), Check(Sub(puzzle) caption = puzzle.Text), Check(Sub(main) Return))
        Assert.Equal("MC: last", caption)
    End Sub

    <Fact>
    Sub CtrlQInTheGridClosesTheProgramAndRemembersThePuzzle()
        Dim file As String = Puzzles.Xpf(Path.Combine(Puzzles.Folder(), "quit.xpf"))
        Start({file}, Press("Play"),
              Sub(puzzle) CallMethod(Member(puzzle, "m_puzzle"), "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Q)))
        Assert.Equal(file, GameOptions.LastPuzzle)
        Assert.Equal(file, New Options().LastPuzzle)
    End Sub

    <Fact>
    Sub CtrlQInTheListClosesTheProgram()
        Start({}, Press("Play"), Sub(main) CallMethod(main, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.Q)))
    End Sub
End Class
