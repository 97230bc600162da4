Imports System.Text.RegularExpressions

''' <summary>The Tools menus, their dialogs and the options file.</summary>
Public Class ToolsTests
    <Fact>
    Sub TheNotepadEditsThePuzzlesNotes()
        Dim file As String = Nothing
        Dim enabled() As Boolean = Nothing
        Dim notes As String = Nothing
        Dim form As frmPuzzle = OpenPets(file:=file)
        Dim notepadForm As Form = Nothing
        Shown(form,
              Sub(f)
                  Click(f, "mnuToolsNotepad")
                  notes = PuzzleOf(f).Notes
              End Sub,
              Check(Sub(notepad)
                        notepadForm = notepad
                        Dim box As TextBox = DirectCast(Member(notepad, "tbxNotepad"), TextBox)
                        Assert.Equal("Easy", box.Text)
                        Assert.Equal(1024, box.MaxLength)
                        ' Turning the screen and then the keyboard keeps the text area's new height.
                        notepad.Width = If(notepad.Width = 240, 320, 240)
                        Dim height As Integer = box.Height
                        DirectCast(Member(notepad, "inpMain"), Microsoft.WindowsCE.Forms.InputPanel).Enabled = False
                        Assert.Equal(height, box.Height)
                        box.Text = "Bring a pencil"
                        Click(notepad, "cmuNotepadSelectAll")
                        CallMethod(Member(notepad, "cmuNotepad"), "OnPopup", EventArgs.Empty)
                        enabled = {"cmuNotepadUndo", "cmuNotepadCut", "cmuNotepadCopy", "cmuNotepadClear", "cmuNotepadSelectAll"}.Select(Function(i) DirectCast(Member(notepad, i), MenuItem).Enabled).ToArray()
                        Click(notepad, "cmuNotepadCopy")
                    End Sub))
        Assert.Equal({False, True, True, True, True}, enabled)
        Assert.Equal("Bring a pencil", notes)
        notepadForm.Dispose()
        form.Dispose()
    End Sub

    <Fact>
    Sub PuzzleOptionsChangeTheOptionsAndRedrawTheGrid()
        Dim file As String = Nothing
        Dim penBox As Control = Nothing
        Try
            Shown(OpenPets(file:=file),
                  Sub(f)
                      Click(f, "mnuToolsPuzzleOptions")
                      Dim box As Control = DirectCast(Member(f, "clueBox"), Control)
                      Assert.Equal(f.ClientSize.Height - DirectCast(Member(f, "tbrMain"), ToolBar).Height, box.Bottom)
                      Assert.Equal(0, PuzzleOf(f).Top)
                      Assert.Equal(Color.Red.ToArgb(), DirectCast(Member(PuzzleOf(f), "letterBrush"), SolidBrush).Color.ToArgb())
                  End Sub,
                  Check(Sub(options)
                            Assert.True(DirectCast(Member(options, "ckbJumpToNextBlank"), CheckBox).Checked)
                            Assert.True(DirectCast(Member(options, "rbTop"), RadioButton).Checked)
                            DirectCast(Member(options, "ckbJumpToNextBlank"), CheckBox).Checked = False
                            DirectCast(Member(options, "rbBottom"), RadioButton).Checked = True
                            penBox = DirectCast(Member(options, "clbPenColor"), Control)
                            CallMethod(penBox, "OnClick", EventArgs.Empty)
                        End Sub),
                  Sub(colours)
                      DirectCast(Member(Member(colours, "owner"), "selectedColorPanel"), Panel).BackColor = Color.Red
                      Press("OK")(colours)
                  End Sub)
            Assert.False(GameOptions.SkipToNextBlank)
            Assert.Equal(Color.Red.ToArgb(), GameOptions.PenColor.ToArgb())
            Assert.True(penBox.IsDisposed)
        Finally
            GameOptions.SkipToNextBlank = True
            GameOptions.ClueboxAlignTop = True
            GameOptions.PenColor = Color.Black
        End Try
    End Sub

    <Fact>
    Sub TheOptionsFileKeepsTheOptions()
        Dim options As New Options()
        options.Zoom = 50
        options.DisplayInListView = 2
        options.PencilColor = Color.Red
        options.ClueboxAlignTop = False
        options.LastPuzzle = "Q&A ""1"" <2>.xpf"
        options.Write()
        Dim read As New Options()
        Assert.Equal({"50", "2", Color.Red.ToArgb().ToString(), "False", "Q&A ""1"" <2>.xpf"}, {CStr(read.Zoom), CStr(read.DisplayInListView), CStr(read.PencilColor.ToArgb()), CStr(read.ClueboxAlignTop), read.LastPuzzle})
        GameOptions.Write()
    End Sub

    <Fact>
    Sub ADamagedOrOutOfRangeOptionsFileIsDeletedAndTheDefaultsUsed()
        Dim file As String = Path.Combine([Const].STARTUP_PATH, "MobileCrossword.config")
        GameOptions.Write()
        Dim good As String = IO.File.ReadAllText(file)
        For Each bad As String In {"<configuration><appSettings", Regex.Replace(good, "zoom=""\d+""", "zoom=""60"""), Regex.Replace(good, "displayInListView=""\d""", "displayInListView=""3"""),
                                   good.Replace("version=""1""", "version=""2"""), Regex.Replace(good, " penColor=""[-\d]+""", "")}
            IO.File.WriteAllText(file, bad.Replace("lastPuzzle=""""", "lastPuzzle=""kept.xpf"""))
            Dim options As New Options()
            Assert.Equal({"75", "", "True"}, {CStr(options.Zoom), options.LastPuzzle, CStr(options.ClueboxAlignTop)})
            Assert.False(IO.File.Exists(file), bad)
        Next
        IO.File.WriteAllText(file, good.Replace("lastPuzzle=""""", "lastPuzzle=""kept.xpf"""))
        Assert.Equal("kept.xpf", New Options().LastPuzzle)
    End Sub

    <Fact>
    Sub AWrongOrEmptyRegistrationCodeIsRefused()
        Dim tools() As String = Nothing
        GameOptions.LastPuzzle = ""
        Ui.Messages.Clear()
        Ui.Run(Sub() frmMain.Main({}),
               Sub(app)
                   Press("Code…")(app)
                   Press("Play")(app)
               End Sub,
               Sub(register)
                   Press("Register")(register)
                   DirectCast(Member(register, "tbxRegCode"), TextBox).Text = "ABCDE-FGHIJ-KLMNO-PQRST"
                   Press("Register")(register)
                   Press("Cancel")(register)
               End Sub, Press("OK"), Press("OK"),
               Check(Sub(main) DirectCast(Member(main, "m_mnuToolsRegister"), MenuItem).PerformClick()),
               Press("Cancel"))
        Assert.Equal(2, Ui.Messages.Where(Function(m) m.StartsWith("Invalid registration code!")).Count())
        Assert.Equal(0, BFR)
        Assert.False(IO.File.Exists([Const].REG_FILE))
    End Sub

    <Fact>
    Sub TheEvaluationVersionNeitherSavesNorOffersSaveAsAndDeleteAsksFirst()
        Dim file As String = Nothing
        Dim form As frmPuzzle = OpenPets(file:=file)
        Dim original As String = IO.File.ReadAllText(file)
        Ui.Messages.Clear()
        Ui.Run(Sub() form.ShowDialog(),
               Sub(f)
                   Assert.False(DirectCast(Member(f, "mnuToolsSavePuzzleAs"), MenuItem).Enabled)
                   Assert.Contains("Register MobileCrossword…", DirectCast(Member(f, "mnuTools"), MenuItem).MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
                   CallMethod(PuzzleOf(f), "OnKeyPress", New KeyPressEventArgs("c"c))
                   Click(f, "mnuToolsDeletePuzzle")
                   Assert.True(IO.File.Exists(file))
                   Click(f, "m_mnuToolsRegister")
                   f.Close()
               End Sub, Press("No"), Press("Cancel"))
        Assert.Equal(original, IO.File.ReadAllText(file))
        form = OpenPets(file:=file)
        Ui.Run(Sub() form.ShowDialog(), Sub(f) Click(f, "mnuToolsDeletePuzzle"), Press("Yes"))
        Assert.False(IO.File.Exists(file))
        Assert.Contains("Puzzle will be permanently deleted", Ui.Messages.Last())
    End Sub

    <Fact>
    Sub EmailBeamAndInfraredReachTheDeviceStandIns()
        Dim file As String = Nothing
        Dim errors As String = Ui.StdErr(Sub()
                                             Shown(OpenPets(file:=file), Sub(f)
                                                                       Click(f, "mnuToolsSendviaEmail")
                                                                       Click(f, "mnuToolsBeamCrossword")
                                                                   End Sub)
                                             Click(New frmMain, "mnuToolsReceiveViaInfrared")
                                         End Sub)
        Assert.Contains("DocumentList.SendEmail: " & file, errors)
        Assert.Contains("DocumentList.Beam: " & file, errors)
        Assert.Contains("DocumentList.ReceiveIR", errors)
    End Sub

    <Fact>
    Sub AboutShowsTheVersionAndItsLinksAndHelpReachTheDevicesPrograms()
        Dim file As String = Nothing
        Dim title As String = Nothing
        Dim status As String = Nothing
        Dim errors As String = Ui.StdErr(Sub()
                                             Shown(OpenPets(file:=file), Sub(f)
                                                                       Click(f, "mnuToolsAbout")
                                                                       Click(f, "mnuToolsHelp")
                                                                   End Sub,
                                                   Check(Sub(about)
                                                             title = DirectCast(Member(about, "lblTitle"), Label).Text
                                                             status = DirectCast(Member(about, "lblStatus"), Label).Text
                                                             CallMethod(Member(about, "lblWebsitelink"), "OnClick", EventArgs.Empty)
                                                             CallMethod(Member(about, "lblEmailLink"), "OnClick", EventArgs.Empty)
                                                         End Sub))
                                             Shown(New frmApp, Sub(app) Press("Help")(app))
                                             Shown(New frmRegister, Sub(register) Press("Help")(register))
                                             Click(New frmMain, "mnuToolsHelp")
                                         End Sub)
        Assert.Equal("MobileCrossword v1.0.0", title)
        Assert.Equal("Evaluation version", status)
        Assert.Contains("CreateProcess: iexplore.exe http://www.puzzlehouse.example/", errors)
        Assert.Contains("CreateProcess: tmail.exe mailto:support@puzzlehouse.example?subject=MobileCrossword", errors)
        Assert.Equal(2, errors.Split({vbLf}, StringSplitOptions.None).Count(Function(l) l = "CreateProcess: peghelp.exe \Windows\MobileCrossword.htm#Main_Contents"))
        Assert.Equal(2, errors.Split({vbLf}, StringSplitOptions.None).Count(Function(l) l = "CreateProcess: peghelp.exe \Windows\MobileCrossword.htm#buy_mobile_crossword"))
    End Sub
End Class
