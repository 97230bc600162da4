' Hosts one open crossword and wires its grid, clue box and the across and down clue lists to the
' form's menus, toolbar and input panel. Open picks a Puzzle subclass from the file extension,
' sizes the clue box and grid together, and must succeed before the form is shown, because Load
' and the handlers use m_puzzle without checking it. Only one of two views shows at a time: the
' grid with its clue box, or one clue list, each switched by the toolbar. The m_mnuToolsRegister
' field doubles as the registration flag: when it is Nothing, puzzles are saved before sending,
' beaming and closing.
Imports Microsoft.WindowsCE.Forms
Imports InTheHand.Windows.Forms

Public Class frmPuzzle

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The context menu has no view check, because it is attached to the grid and can only open
    ''' while the grid is shown. A completed puzzle disables every check and reveal item. Otherwise
    ''' each item follows the grid's matching Can property, and both whole-grid reveals follow
    ''' CanCheckAllLetters.
    ''' </summary>
    Private Sub cmuPuzzle_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuPuzzle.Popup
        If Me.m_puzzle.Completed Then
            Me.cmuPuzzleCheckCurrentLetter.Enabled = False
            Me.cmuPuzzleCheckSelectionOnly.Enabled = False
            Me.cmuPuzzleCheckAllLetters.Enabled = False
            Me.cmuPuzzleRevealCurrentLetter.Enabled = False
            Me.cmuPuzzleRevealSelectionOnly.Enabled = False
            Me.cmuPuzzleRevealIncorrectLetters.Enabled = False
            Me.cmuPuzzleRevealCompleteSolution.Enabled = False
        Else
            Me.cmuPuzzleCheckCurrentLetter.Enabled = Me.m_puzzle.CanCheckLetter
            Me.cmuPuzzleCheckSelectionOnly.Enabled = Me.m_puzzle.CanCheckSelection
            Me.cmuPuzzleCheckAllLetters.Enabled = Me.m_puzzle.CanCheckAllLetters
            Me.cmuPuzzleRevealCurrentLetter.Enabled = Me.m_puzzle.CanRevealLetter
            Me.cmuPuzzleRevealSelectionOnly.Enabled = Me.m_puzzle.CanRevealSelection
            Me.cmuPuzzleRevealIncorrectLetters.Enabled = Me.m_puzzle.CanCheckAllLetters
            Me.cmuPuzzleRevealCompleteSolution.Enabled = Me.m_puzzle.CanCheckAllLetters
        End If
    End Sub

    ''' <summary>
    ''' Matches the context menu's rules, but also disables every check and reveal item while a clue
    ''' list is showing instead of the grid.
    ''' </summary>
    Private Sub mnuPuzzle_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzle.Popup
        If Me.m_puzzle.Visible Then
            If Me.m_puzzle.Completed Then
                Me.mnuPuzzleCheckCurrentLetter.Enabled = False
                Me.mnuPuzzleCheckSelectionOnly.Enabled = False
                Me.mnuPuzzleCheckAllLetters.Enabled = False
                Me.mnuPuzzleRevealCurrentLetter.Enabled = False
                Me.mnuPuzzleRevealSelectionOnly.Enabled = False
                Me.mnuPuzzleRevealIncorrectLetters.Enabled = False
                Me.mnuPuzzleRevealCompleteSolution.Enabled = False
            Else
                Me.mnuPuzzleCheckCurrentLetter.Enabled = Me.m_puzzle.CanCheckLetter
                Me.mnuPuzzleCheckSelectionOnly.Enabled = Me.m_puzzle.CanCheckSelection
                Me.mnuPuzzleCheckAllLetters.Enabled = Me.m_puzzle.CanCheckAllLetters
                Me.mnuPuzzleRevealCurrentLetter.Enabled = Me.m_puzzle.CanRevealLetter
                Me.mnuPuzzleRevealSelectionOnly.Enabled = Me.m_puzzle.CanRevealSelection
                Me.mnuPuzzleRevealIncorrectLetters.Enabled = Me.m_puzzle.CanCheckAllLetters
                Me.mnuPuzzleRevealCompleteSolution.Enabled = Me.m_puzzle.CanCheckAllLetters
            End If
        Else
            Me.mnuPuzzleCheckCurrentLetter.Enabled = False
            Me.mnuPuzzleCheckSelectionOnly.Enabled = False
            Me.mnuPuzzleCheckAllLetters.Enabled = False
            Me.mnuPuzzleRevealCurrentLetter.Enabled = False
            Me.mnuPuzzleRevealSelectionOnly.Enabled = False
            Me.mnuPuzzleRevealIncorrectLetters.Enabled = False
            Me.mnuPuzzleRevealCompleteSolution.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The caption moves to the dialog while it is open and is read back afterwards, so only one of
    ''' the two windows carries it at a time. The same steps wrap the options, notepad and about
    ''' dialogs.
    ''' </summary>
    Private Sub mnuToolsDownloads_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsDownloads.Click
        Dim downloadDialog As New frmDownload

        downloadDialog.Text = Me.Text
        Me.Text = ""
        downloadDialog.ShowDialog()
        Me.Text = downloadDialog.Text
        downloadDialog.Dispose()

        ' If the form cannot take the focus back, _mcInstance.Activate is called with the restored
        ' caption.
        If Not Me.Focus Then
            _mcInstance.Activate(Me.Text)
        End If
    End Sub

    Private Sub mnuPuzzleInformation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleInformation.Click
        Dim info As String

        If Me.m_puzzle.Title <> "" Then
            info = Me.m_puzzle.Title
        End If
        If Me.m_puzzle.Author <> "" Then
            If info <> "" Then
                info += vbNewLine
            End If
            info += Me.m_puzzle.Author
        End If
        If Me.m_puzzle.Date <> "" Then
            If info <> "" Then
                info += vbNewLine
            End If
            info += Me.m_puzzle.Date
        End If
        If Me.m_puzzle.Copyright <> "" Then
            If info <> "" Then
                info += vbNewLine
            End If
            info += Me.m_puzzle.Copyright
        End If
        If info = "" Then
            info = "No information available"
        End If

        MsgBox(info, MsgBoxStyle.Information)
    End Sub

    Private Sub mnuPuzzleStatistics_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleStatistics.Click
        Dim str As String

        ' Labels differ in length, so some take two tabs and some one, which keeps the counts
        ' roughly lined up. The "Total cells" figure comes from CellsBlankTotal.
        str = "Total cells: " & ControlChars.Tab & ControlChars.Tab & Me.m_puzzle.CellsBlankTotal & ControlChars.Lf & _
                "Empty cells: " & ControlChars.Tab & ControlChars.Tab & Me.m_puzzle.CellsEmptyTotal & ControlChars.Lf & _
                "Revealed cells: " & ControlChars.Tab & Me.m_puzzle.CellsRevealedTotal & ControlChars.Lf & _
                "Checked cells: " & ControlChars.Tab & Me.m_puzzle.CellsCheckedTotal

        MsgBox(str, MsgBoxStyle.OKOnly, "Statistics")
    End Sub

    ''' <summary>
    ''' The menu and context menu items share each handler through their Handles lists, so both
    ''' routes run the same grid call.
    ''' </summary>
    Private Sub mnuPuzzleCheckCurrentLetter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleCheckCurrentLetter.Click, cmuPuzzleCheckCurrentLetter.Click
        Me.m_puzzle.CheckLetter()
    End Sub

    Private Sub mnuPuzzleCheckAllLetters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleCheckAllLetters.Click, cmuPuzzleCheckAllLetters.Click
        Me.m_puzzle.CheckAll()
    End Sub

    Private Sub mnuPuzzleCheckSelectionOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleCheckSelectionOnly.Click, cmuPuzzleCheckSelectionOnly.Click
        Me.m_puzzle.CheckCurrentSelection()
    End Sub

    Private Sub mnuPuzzleRevealCurrentLetter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleRevealCurrentLetter.Click, cmuPuzzleRevealCurrentLetter.Click
        Me.m_puzzle.RevealLetter()
    End Sub

    Private Sub mnuPuzzleRevealSelectionOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleRevealSelectionOnly.Click, cmuPuzzleRevealSelectionOnly.Click
        Me.m_puzzle.RevealCurrentSelection()
    End Sub

    Private Sub mnuPuzzleRevealIncorrectLetters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleRevealIncorrectLetters.Click, cmuPuzzleRevealIncorrectLetters.Click
        Me.m_puzzle.RevealIncorrectLetters()
    End Sub

    Private Sub mnuPuzzleRevealCompleteSolution_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPuzzleRevealCompleteSolution.Click, cmuPuzzleRevealCompleteSolution.Click
        Me.m_puzzle.RevealCompleteSolution()
    End Sub

    ''' <summary>
    ''' Enables editing items from the grid's text form, the same string Cut and Copy put on the
    ''' clipboard. blankCell becomes True as soon as any character is not a space, so an all-space
    ''' or empty string disables Copy and Delete Selection. Cut also needs the puzzle not to be
    ''' completed. Paste depends only on clipboard contents.
    ''' </summary>
    Private Sub mnuEdit_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit.Popup
        Dim str As String
        Dim c As Char
        Dim blankCell As Boolean

        If Not Me.m_puzzle.Visible Then
            Me.mnuEditCut.Enabled = False
            Me.mnuEditCopy.Enabled = False
            Me.mnuEditPaste.Enabled = False
            Me.mnuEditDeleteSelection.Enabled = False
            Me.mnuEditClearGrid.Enabled = False
            Me.mnuEditUsePen.Enabled = False
        Else
            str = Me.m_puzzle.ToString
            blankCell = False
            For Each c In str
                If c <> " "c Then
                    blankCell = True
                    Exit For
                End If
            Next

            If Me.m_puzzle.Completed Then
                Me.mnuEditCut.Enabled = False
            Else
                Me.mnuEditCut.Enabled = blankCell
            End If
            Me.mnuEditCopy.Enabled = blankCell
            Me.mnuEditPaste.Enabled = Clipboard.IsDataAvailable
            Me.mnuEditDeleteSelection.Enabled = blankCell
            Me.mnuEditClearGrid.Enabled = True
            Me.mnuEditUsePen.Enabled = True
        End If
    End Sub

    Private Sub mnuEditCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditCut.Click
        ' Copies first, then clears, so the letters are on the clipboard before they are removed
        ' from the grid.
        Clipboard.SetData(Me.m_puzzle.ToString)
        Me.m_puzzle.ClearSelection()
    End Sub

    Private Sub mnuEditCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditCopy.Click
        Clipboard.SetData(Me.m_puzzle.ToString)
    End Sub

    Private Sub mnuEditPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditPaste.Click
        Me.m_puzzle.Paste(Clipboard.GetData)
    End Sub

    Private Sub mnuEditDeleteSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditDeleteSelection.Click
        Me.m_puzzle.ClearSelection()
    End Sub

    Private Sub mnuEditClearGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditClearGrid.Click
        If MsgBox("All letters will be deleted, are you sure?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Mobile Crossword") = MsgBoxResult.Yes Then
            Me.m_puzzle.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Every View item follows the horizontal scroll bar item's Enabled state, which is True only
    ''' while the grid is visible.
    ''' </summary>
    Private Sub mnuView_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView.Popup
        If Me.m_puzzle.Visible Then
            Me.mnuViewHorizontalScrollBar.Enabled = True
        Else
            Me.mnuViewHorizontalScrollBar.Enabled = False
        End If
        Me.mnuViewVerticalScrollBar.Enabled = Me.mnuViewHorizontalScrollBar.Enabled
        Me.mnuViewZoom100.Enabled = Me.mnuViewHorizontalScrollBar.Enabled
        Me.mnuViewZoom75.Enabled = Me.mnuViewHorizontalScrollBar.Enabled
        Me.mnuViewZoom50.Enabled = Me.mnuViewHorizontalScrollBar.Enabled
    End Sub

    Private Sub mnuViewHorizontalScrollBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewHorizontalScrollBar.Click
        ' The menu check mark is toggled first and then pushed to the grid, so the check mark and
        ' the grid setting stay equal.
        Me.mnuViewHorizontalScrollBar.Checked = Not Me.mnuViewHorizontalScrollBar.Checked
        Me.m_puzzle.HorizontalScrollBar = Me.mnuViewHorizontalScrollBar.Checked
    End Sub

    Private Sub mnuViewVerticalScrollBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewVerticalScrollBar.Click
        Me.mnuViewVerticalScrollBar.Checked = Not Me.mnuViewVerticalScrollBar.Checked
        Me.m_puzzle.VerticalScrollBar = Me.mnuViewVerticalScrollBar.Checked
    End Sub

    ''' <summary>
    ''' Dispatches on the menu text, so the captions must stay exactly "50%", "75%" and "100%".
    ''' Choosing the zoom that is already checked exits before Zoom is called. For example, picking
    ''' 75% while 100% is checked stores 75 in GameOptions.Zoom, moves the check mark to 75%, then
    ''' redraws the grid.
    ''' </summary>
    Private Sub mnuViewZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewZoom50.Click, mnuViewZoom75.Click, mnuViewZoom100.Click
        Dim zoomMenuItem As System.Windows.Forms.MenuItem = CType(sender, MenuItem)

        Select Case zoomMenuItem.Text
            Case "50%"
                If mnuViewZoom50.Checked = True Then Exit Sub
                _mcInstance.GameOptions.Zoom = 50
                mnuViewZoom100.Checked = False
                mnuViewZoom75.Checked = False
                mnuViewZoom50.Checked = True
            Case "75%"
                If mnuViewZoom75.Checked = True Then Exit Sub
                _mcInstance.GameOptions.Zoom = 75
                mnuViewZoom100.Checked = False
                mnuViewZoom75.Checked = True
                mnuViewZoom50.Checked = False
            Case "100%"
                If mnuViewZoom100.Checked = True Then Exit Sub
                _mcInstance.GameOptions.Zoom = 100
                mnuViewZoom100.Checked = True
                mnuViewZoom75.Checked = False
                mnuViewZoom50.Checked = False
        End Select

        ' Zoom takes no argument, so the grid must read the new value from GameOptions.Zoom, which
        ' is set above.
        Me.m_puzzle.Zoom()
    End Sub

    Private Sub mnuEditUsePen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditUsePen.Click, cmuPuzzleUsePen.Click
        ' The grid's Pen flag is the one source, and both menu check marks are copied from it.
        ' This keeps them in step whichever menu was used.
        Me.m_puzzle.Pen = Not Me.m_puzzle.Pen
        Me.mnuEditUsePen.Checked = Me.m_puzzle.Pen
        Me.cmuPuzzleUsePen.Checked = Me.m_puzzle.Pen
    End Sub

    ''' <summary>
    ''' After the dialog, the layout is rebuilt only when the stored alignment differs from the
    ''' current one. A clue box that is not at Y 0 means it was at the bottom, and a grid that is
    ''' not at Y 0 means the clue box was on top.
    ''' </summary>
    Private Sub mnuToolsPuzzleOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsPuzzleOptions.Click
        Dim optionsDialog As New frmPuzzleOptions

        optionsDialog.Text = Me.Text
        Me.Text = ""
        optionsDialog.ShowDialog()
        Me.Text = optionsDialog.Text

        ' Adjust clue box bounds based on cluebox align setting
        If _mcInstance.GameOptions.ClueboxAlignTop Then
            If Me.clueBox.Location.Y <> 0 Then
                Me.clueBox.Location = New Drawing.Point(0, 0)
                ' The grid starts one pixel above the clue box's bottom edge, which is the same
                ' one-pixel overlap Open uses.
                Me.m_puzzle.Location = New Point(0, Me.clueBox.Height - 1)
            End If
        Else
            If Me.m_puzzle.Location.Y <> 0 Then
                Me.clueBox.Location = New Point(0, Me.Height - Me.clueBox.Height)
                Me.m_puzzle.Location = New Drawing.Point(0, 0)
            End If
        End If

        ' The grid is redrawn only when the dialog reports that a change needs it.
        If optionsDialog.RefreshGrid Then
            Me.m_puzzle.RefreshGrid()
        End If

        optionsDialog.Dispose()

        If Not Me.Focus Then
            _mcInstance.Activate(Me.Text)
        End If
    End Sub

    ''' <summary>
    ''' The notepad form is created once and then kept. It is seeded from the puzzle's notes only at
    ''' creation, and its text is written back to the puzzle after every close. OnClosing disposes
    ''' it.
    ''' </summary>
    Private Sub mnuToolsNotepad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsNotepad.Click
        If Me.notepadForm Is Nothing Then
            Me.notepadForm = New frmNotepad
            Me.notepadForm.tbxNotepad.Text = Me.m_puzzle.Notes
        End If
        Me.notepadForm.Text = Me.Text
        Me.Text = ""

        Me.notepadForm.ShowDialog()

        Me.Text = Me.notepadForm.Text
        Me.m_puzzle.Notes = Me.notepadForm.tbxNotepad.Text

        If Not Me.Focus Then
            _mcInstance.Activate(Me.Text)
        End If
    End Sub

    Private Sub mnuToolsSendviaEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsSendviaEmail.Click
        ' Save the puzzle first when the program is registered
        If Me.m_mnuToolsRegister Is Nothing Then
            Me.m_puzzle.Save()
        End If
        ' The file name is passed on even when the save was skipped, so mainForm gets the file as
        ' it was last written to disk.
        Me.mainForm.SendEmail(Me.m_puzzle.Filename)
    End Sub

    Private Sub mnuToolsBeamCrossword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsBeamCrossword.Click
        ' Save the puzzle first when the program is registered
        If Me.m_mnuToolsRegister Is Nothing Then
            Me.m_puzzle.Save()
        End If
        Me.mainForm.Beam(Me.m_puzzle.Filename, Me)
    End Sub

    ''' <summary>
    ''' The dialog is created on first use and then kept, so a second Save As opens on the name and
    ''' folder chosen the time before. Only the first use seeds it from the current puzzle file.
    ''' </summary>
    Private Sub mnuToolsSavePuzzleAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsSavePuzzleAs.Click
        If Me.saveDialog Is Nothing Then
            Me.saveDialog = New SaveFileDialog
            Dim currentFile As New IO.FileInfo(Me.m_puzzle.Filename)
            Me.saveDialog.InitialDirectory = currentFile.DirectoryName
            Me.saveDialog.Filter = "Mobile Crossword (*.xpf)|*.xpf"
            Me.saveDialog.FileName = Me.m_puzzle.Filename
        End If
        If Me.saveDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.m_puzzle.Save(Me.saveDialog.FileName)

            Dim newFile As New System.IO.FileInfo(Me.m_puzzle.Filename)
            ' The caption uses the file name up to its first dot, so "my.puzzle.xpf" gives "MC:
            ' my".
            Me.Text = "MC: " & newFile.Name.Substring(0, newFile.Name.IndexOf("."c))
        End If

        If Not Me.Focus Then
            _mcInstance.Activate(Me.Text)
        End If
    End Sub

    Private Sub mnuToolsDeletePuzzle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsDeletePuzzle.Click
        Dim filename As New IO.FileInfo(Me.m_puzzle.Filename)

        If MsgBox("Puzzle will be permanently deleted. Continue?", _
                  MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Mobile Crossword") = MsgBoxResult.Yes Then
            ' m_puzzle is set to Nothing before Close, so OnClosing finds no puzzle and does not
            ' save the deleted file back to disk.
            IO.File.Delete(Me.m_puzzle.Filename)
            Me.m_puzzle.Dispose()
            Me.m_puzzle = Nothing
            Me.Close()
        End If
    End Sub

    Private Sub mnuToolsAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsAbout.Click
        Dim aboutDialog As New frmAbout
        aboutDialog.Text = Me.Text
        Me.Text = ""
        aboutDialog.ShowDialog()
        Me.Text = aboutDialog.Text
        aboutDialog.Dispose()

        If Not Me.Focus Then
            _mcInstance.Activate(Me.Text)
        End If
    End Sub

    Private Sub mnuToolsHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsHelp.Click
        ' Starts peghelp.exe and passes the help file path with the Main_Contents anchor as its
        ' argument.
        CreateProcess.Call("peghelp.exe", _mcInstance.Const.HELP_FILE & "#Main_Contents")
    End Sub

    ''' <summary>
    ''' When the dialog returns OK, BFR is set to the value frmPuzzle_Load tests for. The menu item
    ''' is removed and the field set to Nothing, which turns on saving before send, beam and close
    ''' and enables Save As. Any other result changes nothing.
    ''' </summary>
    Private Sub m_mnuToolsRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuToolsRegister.Click
        Dim regDialog As New frmRegister

        regDialog.Text = Me.Text
        Me.Text = ""
        regDialog.ShowDialog()
        If regDialog.DialogResult = Windows.Forms.DialogResult.OK Then
            _mcInstance.BFR = 888
            Me.mnuTools.MenuItems.Remove(Me.m_mnuToolsRegister)
            Me.m_mnuToolsRegister = Nothing
            Me.mnuToolsSavePuzzleAs.Enabled = True
        End If

        Me.Text = regDialog.Text
        regDialog.Dispose()
    End Sub

    ''' <summary>
    ''' Events from the grid drive the clue box (NewClue), the lists (RefreshClueListView), the
    ''' completion message and closing.
    ''' </summary>
    Private WithEvents m_puzzle As Puzzle
    ''' <summary>
    ''' The two lists are created only on the first press of their toolbar buttons, so every use
    ''' checks them for Nothing.
    ''' </summary>
    Private WithEvents m_across As CluesListView
    Private WithEvents m_down As CluesListView
    ''' <summary>
    ''' Non-Nothing only while the register item is on the Tools menu. Code across the form reads
    ''' its presence as the registration state.
    ''' </summary>
    Private WithEvents m_mnuToolsRegister As System.Windows.Forms.MenuItem
    Private saveDialog As SaveFileDialog
    Private clueBox As ClueBox
    Private positionLabel As System.Windows.Forms.TextBox
    Private mainForm As frmMain
    Private notepadForm As frmNotepad
    ''' <summary>
    ''' The grid's height with the input panel closed. inpMain_EnabledChanged compares the current
    ''' height with it to know whether the panel height has already been subtracted.
    ''' </summary>
    Private puzzleHeight As Integer
    Private imgList As ImageList

    ''' <summary>
    ''' On the Pocket PC the menu and the toolbar lie outside the form, so its Height is the room for
    ''' the clue box, the grid and the lists. Under Mono both take part of the form, and this gives
    ''' the room that is left.
    ''' </summary>
    Public Shadows ReadOnly Property Height() As Integer
        Get
            Return Me.ClientSize.Height - Me.tbrMain.Height
        End Get
    End Property

    ''' <summary>
    ''' Clears the stored last puzzle when the form is created. Puzzle_Close writes the file name
    ''' back, so the value is set only after a close through that event.
    ''' </summary>
    Public Sub New(ByVal parent As frmMain)
        Me.New()
        Me.mainForm = parent
        _mcInstance.GameOptions.LastPuzzle = ""
    End Sub

    ''' <summary>
    ''' Returns False, leaving m_puzzle Nothing, when the user declines or the file cannot be
    ''' loaded. On True, the grid and clue box have been created, sized and parented to this form.
    ''' </summary>
    Public Function Open(ByVal filename As String) As Boolean
        Dim puzzleInfo As New System.IO.FileInfo(filename)

        ' Handle puzzle with no .xpf extension
        If puzzleInfo.Extension.ToLower <> ".xpf" Then
            Dim newfilename As String
            ' Replaces the last three characters with "xpf", so "clue.puz" becomes "clue.xpf".
            ' That name is only checked for here, and the chosen subclass receives the original
            ' file name.
            newfilename = filename.Substring(0, filename.Length - 3) & "xpf"
            If System.IO.File.Exists(newfilename) Then
                If MsgBox("Mobile Crossword needs to convert the puzzle file to " & _
                          newfilename & ". But a file with this name already exists. " & _
                          ControlChars.NewLine & ControlChars.NewLine & "Do you want to replace it?", _
                          MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Mobile Crossword Conversion") <> MsgBoxResult.Yes Then
                    Return False
                End If
            End If
        End If

        ' Set form text
        Me.Text = "MC: " & puzzleInfo.Name.Substring(0, puzzleInfo.Name.IndexOf("."c))

        ' Determine the puzzle file type, parse and load the puzzle
        Dim loadFileReader As Xml.XmlTextReader

        ' Upper-case matching makes the extension check case-insensitive, so ".Puz" and ".PUZ"
        ' take the same branch.
        Select Case puzzleInfo.Extension.ToUpper
            Case ".XPF"
                ' Read file, get crossword type
                loadFileReader = New Xml.XmlTextReader(filename)
                ' The reader is only used to find the crossword type, then closed before the
                ' subclass opens the same file itself.
                loadFileReader.WhitespaceHandling = Xml.WhitespaceHandling.None
                loadFileReader.XmlResolver = Nothing
                Dim crosswordType As String
                Try
                    ' Stops at the first "crossword" element and takes its attribute at index 1 as
                    ' the type. A read error ends the scan through the empty Catch, which leaves
                    ' crosswordType empty and leads to the message below.
                    Do While loadFileReader.Read
                        If loadFileReader.NodeType = Xml.XmlNodeType.Element AndAlso _
                           loadFileReader.Name = "crossword" Then
                            crosswordType = loadFileReader.GetAttribute(1)
                            Exit Do
                        End If
                    Loop
                Catch ex As Exception
                End Try
                loadFileReader.Close()

                ' Check for valid crossword type
                If crosswordType = "" Then
                    MsgBox("Cannot load puzzle file." & ControlChars.NewLine & ControlChars.NewLine & _
                           "Possible reasons: Not a " & _mcInstance.Const.APP_NAME & _
                           " .XPF puzzle file; or file is corrupt.", MsgBoxStyle.Exclamation, _mcInstance.Const.APP_NAME)
                    Return False
                End If

                ' Create new puzzle based on crossword type
                If crosswordType = "standard" Then
                    Me.m_puzzle = New FormatXPFStandard(filename)
                ElseIf crosswordType = "cryptoword" Then
                End If
            Case ".PUZ"
                Me.m_puzzle = New FormatPUZ(filename)
            Case ".TXT"
                Me.m_puzzle = New FormatTXT(filename)
        End Select

        ' Another crossword type or extension leaves no puzzle to load.
        If Me.m_puzzle Is Nothing Then Return False

        ' Loaded is the subclass's own result, so a file that opens but does not parse falls into
        ' the Else branch and is disposed.
        If Me.m_puzzle.Loaded Then
            Me.m_puzzle.ContextMenu = Me.cmuPuzzle
            Me.mnuEditUsePen.Checked = Me.m_puzzle.Pen
            Me.cmuPuzzleUsePen.Checked = Me.m_puzzle.Pen

            Me.mnuViewHorizontalScrollBar.Checked = Me.m_puzzle.HorizontalScrollBar
            Me.mnuViewVerticalScrollBar.Checked = Me.m_puzzle.VerticalScrollBar

            ' Crossword loaded
            ' Set cluebox and puzzle locations
            Me.clueBox = New ClueBox

            ' Calculate cluebox height
            ' (height enough to accommodate 3 lines)
            Dim internalFont As New Drawing.Font("Tahoma", 8, Drawing.FontStyle.Regular)
            Dim clueBoxHeight As Integer

            Dim g As Graphics = Me.CreateGraphics
            ' The height fits three lines of Tahoma 8 plus two pixels. If "M" measures 13 pixels
            ' high, the box is 3 × 13 + 2 = 41.
            clueBoxHeight = (g.MeasureString("M", internalFont).ToSize.Height * 3) + 2
            g.Dispose()

            ' Set client bounds
            If _mcInstance.GameOptions.ClueboxAlignTop Then
                Me.clueBox.Bounds = New Rectangle(0, 0, Me.Width, clueBoxHeight)
            Else
                ' Height is the shadowed property, so the bottom position is measured from the
                ' room above the toolbar.
                Me.clueBox.Bounds = New Rectangle(0, Me.Height - clueBoxHeight, Me.Width, clueBoxHeight)
            End If

            internalFont.Dispose()

            ' Calculate puzzle height
            ' The height that leaves enough room for the clue box
            Me.puzzleHeight = Me.Height - Me.clueBox.Height + 1

            ' Select and highlight the first clue to show on the clue bar
            Dim firstClue As _mcInstance.Clue

            ' Takes the first across clue in list order and looks it up by its number. This
            ' expects the puzzle to have at least one across clue.
            firstClue = Me.m_puzzle.CluesAcross.GetClue(Me.m_puzzle.CluesAcross.GetAllClues()(0).ClueNo)

            With Me.m_puzzle
                .Parent = Me

                ' Adjust puzzle location based on clue box alignment option
                If _mcInstance.GameOptions.ClueboxAlignTop Then
                    .Bounds = New Drawing.Rectangle(0, Me.clueBox.Height - 1, Me.Width, Me.puzzleHeight)
                Else
                    .Bounds = New Rectangle(0, 0, Me.Width, Me.puzzleHeight)
                End If

                ' True selects the across direction, matching the "A" prefix shown in the clue box
                ' below.
                .HighLightClueCells(firstClue.ClueNo, True)

                ' set scrollbar visibility
                Me.mnuViewHorizontalScrollBar.Checked = .HorizontalScrollBar
                Me.mnuViewVerticalScrollBar.Checked = .VerticalScrollBar

            End With

            Me.clueBox.Display("A" & firstClue.ClueNo & ". ", firstClue.Text)
            Me.clueBox.Parent = Me

            ' Check puzzle completeion
            If Me.m_puzzle.IsCompleted Then
                ' Yes clears the grid and keeps the puzzle open, No keeps the filled grid, and
                ' Cancel discards the puzzle and reports failure to the caller.
                Select Case MsgBox("This puzzle is already completed, do you want to clear the grid?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, _mcInstance.Const.APP_NAME)
                    Case MsgBoxResult.Yes
                        Me.m_puzzle.Clear()
                    Case MsgBoxResult.No
                    Case MsgBoxResult.Cancel
                        Me.m_puzzle.Dispose()
                        Me.m_puzzle = Nothing
                        Return False
                End Select
            End If

            Return True
        Else
            ' Cancelled or puzzle could not be loaded

            Me.m_puzzle.Dispose()
            Me.m_puzzle = Nothing
            Return False
        End If
    End Function

    ''' <summary>
    ''' The icon order sets image indexes 0, 1 and 2, which tbrMain_ButtonClick uses to tell the
    ''' buttons apart, so the order must match.
    ''' </summary>
    Private Sub frmPuzzle_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        imgList = New ImageList
        With imgList.Images
            .Add(New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Mobile_Crossword.ToolbarGrid.ico")))
            .Add(New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Mobile_Crossword.ToolbarAcross.ico")))
            .Add(New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Mobile_Crossword.ToolbarDown.ico")))
        End With

        Me.tbrMain.ImageList = imgList
        Me.tbbCrossword.ImageIndex = 0
        Me.tbbAcross.ImageIndex = 1
        Me.tbbDown.ImageIndex = 2

        ' Needs Open to have returned True first, since m_puzzle is not checked here.
        Me.m_puzzle.Focus()

        ' Only 50, 75 and 100 get a check mark, so any other stored zoom leaves the three items
        ' unchecked.
        Select Case _mcInstance.GameOptions.Zoom
            Case 100
                Me.mnuViewZoom100.Checked = True
            Case 75
                Me.mnuViewZoom75.Checked = True
            Case 50
                Me.mnuViewZoom50.Checked = True
        End Select

        ' Any BFR other than the value set after registration adds the register item and disables
        ' Save As. The presence of that item then governs saving elsewhere in the form.
        If _mcInstance.BFR <> 888 Then
            Me.m_mnuToolsRegister = New System.Windows.Forms.MenuItem
            Me.m_mnuToolsRegister.Text = "Register " & _mcInstance.Const.APP_NAME & "…"
            Me.mnuTools.MenuItems.Add(Me.m_mnuToolsRegister)
            Me.mnuToolsSavePuzzleAs.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Uses the list's own ClueNo rather than the ClueNumber argument. It highlights that across
    ''' clue on the grid, shows it in the clue box, and switches the view back to the grid.
    ''' </summary>
    Private Sub m_across_ClueClicked(ByVal ClueNumber As Integer) Handles m_across.ClueClicked
        Me.clueBox.Visible = True
        Me.m_puzzle.Visible = True

        Me.m_puzzle.HighLightClueCells(Me.m_across.ClueNo, True)

        Dim selectedClue As _mcInstance.Clue
        selectedClue = Me.m_puzzle.CluesAcross.GetClue(Me.m_across.ClueNo)
        Me.clueBox.Display("A" & selectedClue.ClueNo & ". ", selectedClue.Text)

        Me.tbbCrossword.Pushed = True

        If Not Me.m_across Is Nothing Then
            Me.m_across.Visible = False
            Me.tbbAcross.Pushed = False
        End If
        If Not Me.m_down Is Nothing Then
            Me.m_down.Visible = False
            Me.tbbDown.Pushed = False
        End If

        Me.m_puzzle.Visible = True
        Me.m_puzzle.Focus()
    End Sub

    Private Sub m_down_ClueClicked(ByVal ClueNumber As Integer) Handles m_down.ClueClicked
        Me.clueBox.Visible = True
        Me.m_puzzle.Visible = True

        ' False selects the down direction, the counterpart of True in the across handler.
        Me.m_puzzle.HighLightClueCells(Me.m_down.ClueNo, False)

        Dim selectedClue As _mcInstance.Clue
        selectedClue = Me.m_puzzle.CluesDown.GetClue(Me.m_down.ClueNo)
        Me.clueBox.Display("D" & selectedClue.ClueNo & ". ", selectedClue.Text)

        Me.tbbCrossword.Pushed = True

        If Not Me.m_across Is Nothing Then
            Me.m_across.Visible = False
            Me.tbbAcross.Pushed = False
        End If
        If Not Me.m_down Is Nothing Then
            Me.m_down.Visible = False
            Me.tbbDown.Pushed = False
        End If

        Me.m_puzzle.Visible = True
        Me.m_puzzle.Focus()
    End Sub

    ''' <summary>
    ''' Also runs from frmPuzzle_GotFocus with Nothing arguments, so it depends only on the panel's
    ''' current state and not on the event data.
    ''' </summary>
    Private Sub inpMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inpMain.EnabledChanged
        If Not Me.m_puzzle Is Nothing Then

            ' The panel is treated as newly opened only while the grid is at its full height, so
            ' its height is subtracted once. With puzzleHeight 232 and a panel 80 tall, the grid
            ' becomes 152, and closing the panel restores 232.
            If Me.inpMain.Enabled AndAlso Me.m_puzzle.Height = Me.puzzleHeight Then
                ' Sip panel has been opened
                ' Make the puzzle smaller by the sip panel height
                Me.m_puzzle.Height -= Me.inpMain.Bounds.Height
                ' After shrinking, the grid is asked to keep its current area in view in the
                ' smaller space.
                Me.m_puzzle.EnsureViewable()
            ElseIf Not Me.inpMain.Enabled AndAlso Me.m_puzzle.Height <> Me.puzzleHeight Then
                ' Sip panel has been closed
                ' Restore puzzle to original height
                Me.m_puzzle.Height = Me.puzzleHeight
            End If

            ' Reset overlapped controls' coords and dimensions
            If Not _mcInstance.GameOptions.ClueboxAlignTop Then
                ' With the clue box at the bottom it follows the grid's bottom edge, overlapping
                ' by one pixel as in Open.
                Me.clueBox.Location = New Drawing.Point(0, Me.m_puzzle.Height - 1)
            End If

            If Not Me.m_across Is Nothing Then
                ' Convert.ToInt32 turns True into 1 and False into 0, so the list loses the
                ' panel's height only while the panel is open.
                Me.m_across.Bounds = New Rectangle(0, 0, Me.Width, _
                            Me.Height - (Convert.ToInt32(Me.inpMain.Enabled) * Me.inpMain.Bounds.Height))
            End If

            If Not Me.m_down Is Nothing Then
                Me.m_down.Bounds = New Rectangle(0, 0, Me.Width, _
                            Me.Height - (Convert.ToInt32(Me.inpMain.Enabled) * Me.inpMain.Bounds.Height))
            End If

            If Not Me.positionLabel Is Nothing Then
                Me.positionLabel.Height = (Me.m_puzzle.Height + Me.clueBox.Height) + 2
            End If
        End If
    End Sub

    ''' <summary>
    ''' Buttons are told apart by image index, following the order set in frmPuzzle_Load: 0 is the
    ''' grid, 1 is across and 2 is down. Pressing the button of the view already showing only sets
    ''' its pushed state.
    ''' </summary>
    Private Sub tbrMain_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tbrMain.ButtonClick
        Select Case e.Button.ImageIndex

            ' Main Grid button clicked
            Case 0
                Me.tbbCrossword.Pushed = True
                If Not Me.m_puzzle.Visible Then

                    ' show the puzzle
                    Me.m_puzzle.Visible = True
                    Me.clueBox.Visible = True

                    ' hide all other controls except the cluebox
                    ' and the puzzle
                    If Not Me.m_across Is Nothing Then
                        Me.m_across.Visible = False
                        Me.tbbAcross.Pushed = False
                    End If
                    If Not Me.m_down Is Nothing Then
                        Me.m_down.Visible = False
                        Me.tbbDown.Pushed = False
                    End If
                    Me.m_puzzle.Focus()
                End If

                ' Across Cluelist button clicked
            Case 1
                Me.tbbAcross.Pushed = True
                ' If the across list doesn't exist,
                ' create it
                If Me.m_across Is Nothing Then
                    ' A new list is sized to the full Height and hidden. Its size is adjusted for
                    ' the input panel when inpMain_EnabledChanged next runs.
                    Me.m_across = New CluesListView(Me.m_puzzle.CluesAcross.GetAllClues(), Nothing)
                    Me.m_across.Bounds = New Rectangle(0, 0, Me.Width, Me.Height)
                    Me.m_across.Visible = False
                    Me.m_across.Parent = Me
                End If

                If Not Me.m_across.Visible Then

                    ' hide the puzzle
                    Me.clueBox.Visible = False
                    Me.m_puzzle.Visible = False

                    Me.tbbCrossword.Pushed = False

                    ' hide all other controls
                    If Not Me.m_down Is Nothing Then
                        Me.m_down.Visible = False
                        Me.tbbDown.Pushed = False
                    End If

                    ' When the grid is moving across, the list selects the grid's current clue. If
                    ' that clue is already selected, the list is scrolled to it and redrawn when
                    ' it was already visible. When the grid is moving down, the across selection
                    ' is reset to 0.
                    If Me.m_puzzle.DirectionAcross Then
                        If Me.m_across.ClueNo <> Me.m_puzzle.ClueNo Then
                            Me.m_across.ClueNo = Me.m_puzzle.ClueNo
                        Else
                            If Not Me.m_across.EnsureVisible Then
                                Me.m_across.RefreshLines()
                            End If
                        End If
                    Else
                        If Me.m_across.ClueNo <> 0 Then
                            Me.m_across.ClueNo = 0
                        End If
                    End If

                    ' show the across list
                    Me.m_across.Visible = True
                    Me.m_across.Focus()
                End If

                ' Down Cluelist button clicked
            Case 2
                Me.tbbDown.Pushed = True

                ' If the down list doesn't exist,
                ' create it
                If Me.m_down Is Nothing Then
                    Me.m_down = New CluesListView(Me.m_puzzle.CluesDown.GetAllClues(), Nothing)
                    Me.m_down.Bounds = New Rectangle(0, 0, Me.Width, Me.Height)
                    Me.m_down.Visible = False
                    Me.m_down.Parent = Me
                End If

                If Not Me.m_down.Visible Then

                    ' hide the puzzle
                    Me.clueBox.Visible = False
                    Me.m_puzzle.Visible = False

                    Me.tbbCrossword.Pushed = False

                    ' hide all other controls
                    If Not Me.m_across Is Nothing Then
                        Me.m_across.Visible = False
                        Me.tbbAcross.Pushed = False
                    End If

                    ' Mirrors the across case: the down list follows the grid's clue only when the
                    ' grid is moving down.
                    If Not Me.m_puzzle.DirectionAcross Then
                        If Me.m_down.ClueNo <> Me.m_puzzle.ClueNo Then
                            Me.m_down.ClueNo = Me.m_puzzle.ClueNo
                        Else
                            If Not Me.m_down.EnsureVisible Then
                                Me.m_down.RefreshLines()
                            End If
                        End If
                    Else
                        If Me.m_down.ClueNo <> 0 Then
                            Me.m_down.ClueNo = 0
                        End If
                    End If

                    ' show the down list
                    Me.m_down.Visible = True
                    Me.m_down.Focus()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Raised by the grid when the current clue changes. The direction picks the clue list and the
    ''' prefix, so across clue 12 shows as "A12. " followed by its text.
    ''' </summary>
    Private Sub m_puzzle_NewClue(ByVal _ClueNumber As Integer, ByVal _Across As Boolean) Handles m_puzzle.NewClue
        Dim selectedClue As _mcInstance.Clue

        If _Across Then
            selectedClue = Me.m_puzzle.CluesAcross.GetClue(_ClueNumber)
            Me.clueBox.Display("A" & selectedClue.ClueNo & ". ", selectedClue.Text)
        Else
            selectedClue = Me.m_puzzle.CluesDown.GetClue(_ClueNumber)
            Me.clueBox.Display("D" & selectedClue.ClueNo & ". ", selectedClue.Text)
        End If
    End Sub

    ''' <summary>
    ''' Focus goes back to whichever view is showing. The panel layout is then re-applied, so the
    ''' sizes match the panel's current state.
    ''' </summary>
    Private Sub frmPuzzle_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Check if GotFocus has been fired before puzzle object
        ' has been loaded
        If Not Me.m_puzzle Is Nothing Then
            If Me.m_puzzle.Visible Then
                Me.m_puzzle.Focus()
                inpMain_EnabledChanged(Nothing, Nothing)
            ElseIf Not Me.m_across Is Nothing AndAlso Me.m_across.Visible Then
                Me.m_across.Focus()
                inpMain_EnabledChanged(Nothing, Nothing)
            ElseIf Not Me.m_down Is Nothing AndAlso Me.m_down.Visible Then
                Me.m_down.Focus()
                inpMain_EnabledChanged(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub Puzzle_Close() Handles m_puzzle.Close, m_across.Close, m_down.Close
        ' Records the file being closed before asking the owner to close, so the owner can read it
        ' back from GameOptions.
        _mcInstance.GameOptions.LastPuzzle = Me.m_puzzle.Filename
        ' If the app is to be closed
        ' save the current puzzle
        ' and close the active form
        RaiseEvent ShortCutClose()
    End Sub

    Public Event ShortCutClose()

    ''' <summary>
    ''' A list that has not been created yet needs no refresh, because it will be built from the
    ''' current clues when first shown.
    ''' </summary>
    Private Sub m_puzzle_RefreshClueListView(ByVal _Across As Boolean) Handles m_puzzle.RefreshClueListView
        If _Across Then
            If Not Me.m_across Is Nothing Then
                Me.m_across.RefreshLines()
            End If
        Else
            If Not Me.m_down Is Nothing Then
                Me.m_down.RefreshLines()
            End If
        End If
    End Sub

    Private Sub m_puzzle_OnCompleted() Handles m_puzzle.OnCompleted
        MsgBox("Congratulations, you have completed the puzzle.", _
               MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' The save runs only when registered and only if a puzzle is still open; Delete Puzzle sets it
    ''' to Nothing first. The input panel is disabled on the way out.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not Me.m_puzzle Is Nothing AndAlso Me.m_mnuToolsRegister Is Nothing Then
            Me.m_puzzle.Save()
            Me.m_puzzle.Dispose()
            Me.m_puzzle = Nothing
        End If
        If Not Me.notepadForm Is Nothing Then
            Me.notepadForm.Dispose()
            Me.notepadForm = Nothing
        End If
        ' Under Mono a form whose grid has the focus cannot take it itself, yet it still holds it.
        If Not Me.Focus AndAlso Not Me.ContainsFocus Then
            RaiseEvent ShortCutClose()
        End If
        If Me.inpMain.Enabled Then
            Me.inpMain.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs only once a puzzle exists. It rebuilds the layout only when the form width is 240 or
    ''' 320 and the grid's width does not yet match it.
    ''' </summary>
    Private Sub frmPuzzle_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '  Verify a Puzzle exists, if not then bail out!
        If Not Me.m_puzzle Is Nothing Then

            Dim boundsHaveChanged As Boolean = False

            ' Determine whether the form resized to accommodate the
            ' magnification of the Pocket PC 
            ' So we only need to determine whether the form's Width changed from
            ' 240 to 320.
            If (Me.Width = 240) Then
                If Me.m_puzzle.Width <> 240 Then
                    boundsHaveChanged = True
                End If
            Else    ' Me.Width = 320
                If Me.m_puzzle.Width <> 320 Then
                    boundsHaveChanged = True
                End If
            End If

            ' If the dimensions have changed,
            ' resize the Controls
            If boundsHaveChanged = True Then

                ' Uses the same formula as Open, keeping the one-pixel overlap with the clue box.
                Me.puzzleHeight = Me.Height - Me.clueBox.Height + 1

                Me.m_puzzle.Size = New Size(Me.Width, Me.puzzleHeight)
                Me.m_puzzle.EnsureViewable()

                Me.clueBox.Size = New Size(Me.Width, Me.clueBox.Height)

                If Not (Me.m_across Is Nothing) Then
                    ' The lists lose the input panel height only while the panel is open, the same
                    ' rule inpMain_EnabledChanged uses.
                    Me.m_across.Size = New Size(Me.Width, _
                                Me.Height - (Convert.ToInt32(Me.inpMain.Enabled) * Me.inpMain.Bounds.Height))
                End If

                If Not (Me.m_down Is Nothing) Then
                    Me.m_down.Size = New Size(Me.Width, _
                                Me.Height - (Convert.ToInt32(Me.inpMain.Enabled) * Me.inpMain.Bounds.Height))
                End If

            End If
        End If
    End Sub

End Class
