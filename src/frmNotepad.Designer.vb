Partial Public Class frmNotepad
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        ' A second Dispose finds the panel already released.
        If inpMain IsNot Nothing Then inpMain.Dispose()
        inpMain = Nothing
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents inpMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents tbxNotepad As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cmuNotepad As System.Windows.Forms.ContextMenu
    Friend WithEvents cmuNotepadUndo As System.Windows.Forms.MenuItem
    Friend WithEvents cmuNotepadCut As System.Windows.Forms.MenuItem
    Friend WithEvents cmuNotepadCopy As System.Windows.Forms.MenuItem
    Friend WithEvents cmuNotepadPaste As System.Windows.Forms.MenuItem
    Friend WithEvents cmuNotepadClear As System.Windows.Forms.MenuItem
    Friend WithEvents cmuNotepadSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.tbxNotepad = New System.Windows.Forms.TextBox
        Me.cmuNotepad = New System.Windows.Forms.ContextMenu
        Me.cmuNotepadUndo = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.cmuNotepadCut = New System.Windows.Forms.MenuItem
        Me.cmuNotepadCopy = New System.Windows.Forms.MenuItem
        Me.cmuNotepadPaste = New System.Windows.Forms.MenuItem
        Me.cmuNotepadClear = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.cmuNotepadSelectAll = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.Add(Me.MenuItem3)
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = ""
        '
        'tbxNotepad
        '
        Me.tbxNotepad.AcceptsReturn = True
        Me.tbxNotepad.AcceptsTab = True
        Me.tbxNotepad.ContextMenu = Me.cmuNotepad
        Me.tbxNotepad.Location = New System.Drawing.Point(0, 24)
        Me.tbxNotepad.Multiline = True
        Me.tbxNotepad.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbxNotepad.Size = New System.Drawing.Size(240, 244)
        Me.tbxNotepad.Text = ""
        '
        'cmuNotepadUndo
        '
        Me.cmuNotepadUndo.Text = "Undo"
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "-"
        '
        'cmuNotepadCut
        '
        Me.cmuNotepadCut.Text = "Cut"
        '
        'cmuNotepadCopy
        '
        Me.cmuNotepadCopy.Text = "Copy"
        '
        'cmuNotepadPaste
        '
        Me.cmuNotepadPaste.Text = "Paste"
        '
        'cmuNotepadClear
        '
        Me.cmuNotepadClear.Text = "Clear"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "-"
        '
        'cmuNotepadSelectAll
        '
        Me.cmuNotepadSelectAll.Text = "Select All"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(-4, 24)
        Me.Panel1.Size = New System.Drawing.Size(240, 1)
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(4, 4)
        Me.lblTitle.Size = New System.Drawing.Size(132, 16)
        Me.lblTitle.Text = "Notepad"
        '
        'frmNotepad
        '
        Me.ClientSize = New System.Drawing.Size(234, 272)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.tbxNotepad)
        Me.Menu = Me.mnuMain
        Me.Text = "frmNotepad"

    End Sub

End Class
