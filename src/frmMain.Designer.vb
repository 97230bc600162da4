Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Private WithEvents dltPuzzles As InTheHand.Windows.Forms.DocumentList
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsReceiveViaInfrared As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsGetViaEmail As System.Windows.Forms.MenuItem
    Friend WithEvents inpMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuToolsOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuToolsOptions = New System.Windows.Forms.MenuItem
        Me.mnuToolsReceiveViaInfrared = New System.Windows.Forms.MenuItem
        Me.mnuToolsGetViaEmail = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuToolsAbout = New System.Windows.Forms.MenuItem
        Me.mnuToolsHelp = New System.Windows.Forms.MenuItem
        Me.dltPuzzles = New InTheHand.Windows.Forms.DocumentList
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.mnuMain.MenuItems.Add(Me.mnuTools)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsOptions)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsGetViaEmail)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsReceiveViaInfrared)
        Me.mnuTools.MenuItems.Add(Me.MenuItem3)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsAbout)
        Me.mnuTools.MenuItems.Add(Me.mnuToolsHelp)
        '
        'mnuTools
        '
        Me.mnuTools.Text = "Tools"
        '
        'mnuToolsOptions
        '
        Me.mnuToolsOptions.Text = "Options…"
        '
        'mnuToolsGetViaEmail
        '
        Me.mnuToolsGetViaEmail.Text = "Download Puzzles…"
        '
        'mnuToolsReceiveViaInfrared
        '
        Me.mnuToolsReceiveViaInfrared.Text = "Receive via Infrared…"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "-"
        '
        'mnuToolsAbout
        '
        Me.mnuToolsAbout.Text = "About Mobile Crossword"
        '
        'mnuToolsHelp
        '
        Me.mnuToolsHelp.Text = "Help…"
        '
        'dltPuzzles
        '
        Me.dltPuzzles.Filter = "Mobile Crossword (*.xpf)|*.xpf|Mobile Crossword & AcrossLite (*.xpf;*.puz)|*.xpf;*" & _
            ".puz|Known types (*.xpf;*.puz;*.txt)|*.xpf;*.puz;*.txt"
        Me.dltPuzzles.FilterIndex = 2
        Me.dltPuzzles.Size = New System.Drawing.Size(240, 268)
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(234, 272)
        Me.Controls.Add(Me.dltPuzzles)
        Me.KeyPreview = True
        Me.Menu = Me.mnuMain
        Me.Text = "Mobile Crossword"

    End Sub

#End Region

End Class
