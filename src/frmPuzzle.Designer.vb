Partial Class frmPuzzle
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The panel and the notepad are released once, and not from the finalizer.
        If disposing AndAlso Not (Me.inpMain Is Nothing) Then
            Me.inpMain.Enabled = False
            Me.inpMain.Dispose()
            Me.inpMain = Nothing
            If Not (Me.notepadForm Is Nothing) Then
                Me.notepadForm.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents inpMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents tbrMain As System.Windows.Forms.ToolBar
    Friend WithEvents mnuEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditClearGrid As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewHorizontalScrollBar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewVerticalScrollBar As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewZoom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewZoom50 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewZoom75 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewZoom100 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleInformation As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleReveal As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleRevealCurrentLetter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleRevealSelectionOnly As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleRevealIncorrectLetters As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleCheck As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleCheckCurrentLetter As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsSendviaEmail As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsBeamCrossword As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsDownloads As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleCheckAllLetters As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDeleteSelection As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsSavePuzzleAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsDeletePuzzle As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditUsePen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzle As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleRevealCompleteSolution As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsNotepad As System.Windows.Forms.MenuItem
    Friend WithEvents tbbCrossword As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbAcross As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDown As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzle As System.Windows.Forms.ContextMenu
    Friend WithEvents cmuPuzzleCheck As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleCheckCurrentLetter As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleCheckSelectionOnly As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleCheckAllLetters As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleReveal As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleRevealCurrentLetter As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleRevealSelectionOnly As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleRevealIncorrectLetters As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleUsePen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleStatistics As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents cmuPuzzleRevealCompleteSolution As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPuzzleCheckSelectionOnly As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsPuzzleOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuPuzzle = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleInformation = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleStatistics = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleCheck = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleCheckCurrentLetter = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleCheckSelectionOnly = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleCheckAllLetters = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleReveal = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleRevealCurrentLetter = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleRevealSelectionOnly = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleRevealIncorrectLetters = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuPuzzleRevealCompleteSolution = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuEditCut = New System.Windows.Forms.MenuItem
        Me.mnuEditCopy = New System.Windows.Forms.MenuItem
        Me.mnuEditPaste = New System.Windows.Forms.MenuItem
        Me.mnuEditDeleteSelection = New System.Windows.Forms.MenuItem
        Me.mnuEditClearGrid = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.mnuEditUsePen = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuViewHorizontalScrollBar = New System.Windows.Forms.MenuItem
        Me.mnuViewVerticalScrollBar = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.mnuViewZoom = New System.Windows.Forms.MenuItem
        Me.mnuViewZoom50 = New System.Windows.Forms.MenuItem
        Me.mnuViewZoom75 = New System.Windows.Forms.MenuItem
        Me.mnuViewZoom100 = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuToolsNotepad = New System.Windows.Forms.MenuItem
        Me.mnuToolsPuzzleOptions = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuToolsSendviaEmail = New System.Windows.Forms.MenuItem
        Me.mnuToolsBeamCrossword = New System.Windows.Forms.MenuItem
        Me.mnuToolsDownloads = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.mnuToolsSavePuzzleAs = New System.Windows.Forms.MenuItem
        Me.mnuToolsDeletePuzzle = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuToolsAbout = New System.Windows.Forms.MenuItem
        Me.mnuToolsHelp = New System.Windows.Forms.MenuItem
        Me.tbrMain = New System.Windows.Forms.ToolBar
        Me.tbbCrossword = New System.Windows.Forms.ToolBarButton
        Me.tbbAcross = New System.Windows.Forms.ToolBarButton
        Me.tbbDown = New System.Windows.Forms.ToolBarButton
        Me.cmuPuzzle = New System.Windows.Forms.ContextMenu
        Me.cmuPuzzleUsePen = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleCheck = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleCheckCurrentLetter = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleCheckSelectionOnly = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleCheckAllLetters = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleReveal = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleRevealCurrentLetter = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleRevealSelectionOnly = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleRevealIncorrectLetters = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.cmuPuzzleRevealCompleteSolution = New System.Windows.Forms.MenuItem
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.mnuPuzzle)
        Me.mnuMain.MenuItems.Add(Me.mnuEdit)
        Me.mnuMain.MenuItems.Add(Me.mnuView)
        Me.mnuMain.MenuItems.Add(Me.mnuTools)
        '
        'mnuPuzzle
        '
        Me.mnuPuzzle.MenuItems.Add(Me.mnuPuzzleInformation)
        Me.mnuPuzzle.MenuItems.Add(Me.mnuPuzzleStatistics)
        Me.mnuPuzzle.MenuItems.Add(Me.MenuItem4)
        Me.mnuPuzzle.MenuItems.Add(Me.mnuPuzzleCheck)
        Me.mnuPuzzle.MenuItems.Add(Me.mnuPuzzleReveal)
        Me.mnuPuzzle.Text = "Puzzle"
        '
        'mnuPuzzleInformation
        '
        Me.mnuPuzzleInformation.Text = "Information"
        '
        'mnuPuzzleStatistics
        '
        Me.mnuPuzzleStatistics.Text = "Statistics"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "-"
        '
        'mnuPuzzleCheck
        '
        Me.mnuPuzzleCheck.MenuItems.Add(Me.mnuPuzzleCheckCurrentLetter)
        Me.mnuPuzzleCheck.MenuItems.Add(Me.mnuPuzzleCheckSelectionOnly)
        Me.mnuPuzzleCheck.MenuItems.Add(Me.mnuPuzzleCheckAllLetters)
        Me.mnuPuzzleCheck.Text = "Check"
        '
        'mnuPuzzleCheckCurrentLetter
        '
        Me.mnuPuzzleCheckCurrentLetter.Text = "Current Letter"
        '
        'mnuPuzzleCheckSelectionOnly
        '
        Me.mnuPuzzleCheckSelectionOnly.Text = "Selection Only"
        '
        'mnuPuzzleCheckAllLetters
        '
        Me.mnuPuzzleCheckAllLetters.Text = "All Letters"
        '
        'mnuPuzzleReveal
        '
        Me.mnuPuzzleReveal.MenuItems.Add(Me.mnuPuzzleRevealCurrentLetter)
        Me.mnuPuzzleReveal.MenuItems.Add(Me.mnuPuzzleRevealSelectionOnly)
        Me.mnuPuzzleReveal.MenuItems.Add(Me.mnuPuzzleRevealIncorrectLetters)
        Me.mnuPuzzleReveal.MenuItems.Add(Me.MenuItem2)
        Me.mnuPuzzleReveal.MenuItems.Add(Me.mnuPuzzleRevealCompleteSolution)
        Me.mnuPuzzleReveal.Text = "Reveal"
        '
        'mnuPuzzleRevealCurrentLetter
        '
        Me.mnuPuzzleRevealCurrentLetter.Text = "Current Letter"
        '
        'mnuPuzzleRevealSelectionOnly
        '
        Me.mnuPuzzleRevealSelectionOnly.Text = "Selection Only"
        '
        'mnuPuzzleRevealIncorrectLetters
        '
        Me.mnuPuzzleRevealIncorrectLetters.Text = "Incorrect Letters"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'mnuPuzzleRevealCompleteSolution
        '
        Me.mnuPuzzleRevealCompleteSolution.Text = "Complete Solution"
        '
        'mnuEdit
        '
        Me.mnuEdit.MenuItems.Add(Me.mnuEditCut)
        Me.mnuEdit.MenuItems.Add(Me.mnuEditCopy)
        Me.mnuEdit.MenuItems.Add(Me.mnuEditPaste)
        Me.mnuEdit.MenuItems.Add(Me.mnuEditDeleteSelection)
        Me.mnuEdit.MenuItems.Add(Me.mnuEditClearGrid)
        Me.mnuEdit.MenuItems.Add(Me.MenuItem17)
        Me.mnuEdit.MenuItems.Add(Me.mnuEditUsePen)
        Me.mnuEdit.Text = "Edit"
        '
        'mnuEditCut
        '
        Me.mnuEditCut.Text = "Cut"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Text = "Copy"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Text = "Paste"
        '
        'mnuEditDeleteSelection
        '
        Me.mnuEditDeleteSelection.Text = "Delete Selection"
        '
        'mnuEditClearGrid
        '
        Me.mnuEditClearGrid.Text = "Clear Grid"
        '
        'MenuItem17
        '
        Me.MenuItem17.Text = "-"
        '
        'mnuEditUsePen
        '
        Me.mnuEditUsePen.Text = "Use Pen"
        '
        'mnuView
        '
        Me.mnuView.MenuItems.Add(Me.mnuViewHorizontalScrollBar)
        Me.mnuView.MenuItems.Add(Me.mnuViewVerticalScrollBar)
        Me.mnuView.MenuItems.Add(Me.MenuItem28)
        Me.mnuView.MenuItems.Add(Me.mnuViewZoom)
        Me.mnuView.Text = "View"
        '
        'mnuViewHorizontalScrollBar
        '
        Me.mnuViewHorizontalScrollBar.Text = "Horizontal Scroll Bar"
        '
        'mnuViewVerticalScrollBar
        '
        Me.mnuViewVerticalScrollBar.Text = "Vertical Scroll Bar"
        '
        'MenuItem28
        '
        Me.MenuItem28.Text = "-"
        '
        'mnuViewZoom
        '
        Me.mnuViewZoom.MenuItems.Add(Me.mnuViewZoom50)
        Me.mnuViewZoom.MenuItems.Add(Me.mnuViewZoom75)
        Me.mnuViewZoom.MenuItems.Add(Me.mnuViewZoom100)
        Me.mnuViewZoom.Text = "Zoom"
        '
        'mnuViewZoom50
        '
        Me.mnuViewZoom50.Text = "50%"
        '
        'mnuViewZoom75
        '
        Me.mnuViewZoom75.Text = "75%"
        '
        'mnuViewZoom100
        '
        Me.mnuViewZoom100.Text = "100%"
        '
        'mnuTools
        '
        Me.mnuTools.MenuItems.Add(Me.mnuToolsNotepad)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsPuzzleOptions)
        Me.mnuTools.MenuItems.Add(Me.MenuItem9)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsSendviaEmail)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsBeamCrossword)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsDownloads)
        Me.mnuTools.MenuItems.Add(Me.MenuItem13)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsSavePuzzleAs)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsDeletePuzzle)
        Me.mnuTools.MenuItems.Add(Me.MenuItem5)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsAbout)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsHelp)
        Me.mnuTools.Text = "Tools"
        '
        'mnuToolsNotepad
        '
        Me.mnuToolsNotepad.Text = "Notepad…"
        '
        'mnuToolsPuzzleOptions
        '
        Me.mnuToolsPuzzleOptions.Text = "Puzzle Options…"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "-"
        '
        'mnuToolsSendviaEmail
        '
        Me.mnuToolsSendviaEmail.Text = "Send via E-mail…"
        '
        'mnuToolsBeamCrossword
        '
        Me.mnuToolsBeamCrossword.Text = "Beam Crossword…"
        '
        'mnuToolsDownloads
        '
        Me.mnuToolsDownloads.Text = "Download Puzzles…"
        '
        'MenuItem13
        '
        Me.MenuItem13.Text = "-"
        '
        'mnuToolsSavePuzzleAs
        '
        Me.mnuToolsSavePuzzleAs.Text = "Save Puzzle As…"
        '
        'mnuToolsDeletePuzzle
        '
        Me.mnuToolsDeletePuzzle.Text = "Delete Puzzle"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "-"
        '
        'mnuToolsAbout
        '
        Me.mnuToolsAbout.Text = "About Mobile Crossword"
        '
        'mnuToolsHelp
        '
        Me.mnuToolsHelp.Text = "Help…"
        '
        'tbrMain
        '
        Me.tbrMain.Buttons.Add(Me.tbbCrossword)
        Me.tbrMain.Buttons.Add(Me.tbbAcross)
        Me.tbrMain.Buttons.Add(Me.tbbDown)
        Me.tbrMain.Dock = System.Windows.Forms.DockStyle.Bottom
        '
        'tbbCrossword
        '
        Me.tbbCrossword.ImageIndex = 0
        Me.tbbCrossword.Pushed = True
        Me.tbbCrossword.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'tbbAcross
        '
        Me.tbbAcross.ImageIndex = 1
        Me.tbbAcross.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'tbbDown
        '
        Me.tbbDown.ImageIndex = 2
        Me.tbbDown.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'cmuPuzzle
        '
        Me.cmuPuzzle.MenuItems.Add(Me.cmuPuzzleUsePen)
        Me.cmuPuzzle.MenuItems.Add(Me.MenuItem3)
        Me.cmuPuzzle.MenuItems.Add(Me.cmuPuzzleCheck)
        Me.cmuPuzzle.MenuItems.Add(Me.cmuPuzzleReveal)
        '
        'cmuPuzzleUsePen
        '
        Me.cmuPuzzleUsePen.Text = "Use Pen"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'cmuPuzzleCheck
        '
        Me.cmuPuzzleCheck.MenuItems.Add(Me.cmuPuzzleCheckCurrentLetter)
        Me.cmuPuzzleCheck.MenuItems.Add(Me.cmuPuzzleCheckSelectionOnly)
        Me.cmuPuzzleCheck.MenuItems.Add(Me.cmuPuzzleCheckAllLetters)
        Me.cmuPuzzleCheck.Text = "Check"
        '
        'cmuPuzzleCheckCurrentLetter
        '
        Me.cmuPuzzleCheckCurrentLetter.Text = "Current Letter"
        '
        'cmuPuzzleCheckSelectionOnly
        '
        Me.cmuPuzzleCheckSelectionOnly.Text = "Selection Only"
        '
        'cmuPuzzleCheckAllLetters
        '
        Me.cmuPuzzleCheckAllLetters.Text = "All Letters"
        '
        'cmuPuzzleReveal
        '
        Me.cmuPuzzleReveal.MenuItems.Add(Me.cmuPuzzleRevealCurrentLetter)
        Me.cmuPuzzleReveal.MenuItems.Add(Me.cmuPuzzleRevealSelectionOnly)
        Me.cmuPuzzleReveal.MenuItems.Add(Me.cmuPuzzleRevealIncorrectLetters)
        Me.cmuPuzzleReveal.MenuItems.Add(Me.MenuItem1)
        Me.cmuPuzzleReveal.MenuItems.Add(Me.cmuPuzzleRevealCompleteSolution)
        Me.cmuPuzzleReveal.Text = "Reveal"
        '
        'cmuPuzzleRevealCurrentLetter
        '
        Me.cmuPuzzleRevealCurrentLetter.Text = "Current Letter"
        '
        'cmuPuzzleRevealSelectionOnly
        '
        Me.cmuPuzzleRevealSelectionOnly.Text = "Selection Only"
        '
        'cmuPuzzleRevealIncorrectLetters
        '
        Me.cmuPuzzleRevealIncorrectLetters.Text = "Incorrect Letters"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'cmuPuzzleRevealCompleteSolution
        '
        Me.cmuPuzzleRevealCompleteSolution.Text = "Complete Solution"
        '
        'frmPuzzle
        '
        Me.ClientSize = New System.Drawing.Size(234, 272)
        Me.Controls.Add(Me.tbrMain)
        Me.Menu = Me.mnuMain
        Me.Text = "frmPuzzle"

    End Sub

End Class
