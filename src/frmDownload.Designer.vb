Partial Public Class frmDownload
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Friend WithEvents btnDownload As System.Windows.Forms.Button
    Friend WithEvents inpMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbxURL As System.Windows.Forms.TextBox
    Friend WithEvents lbxPuzzleLinks As System.Windows.Forms.ListBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents cmuPuzzleLinks As System.Windows.Forms.ContextMenu
    Friend WithEvents cmuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents cmuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblURL As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnDownload = New System.Windows.Forms.Button
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.lbxPuzzleLinks = New System.Windows.Forms.ListBox
        Me.cmuPuzzleLinks = New System.Windows.Forms.ContextMenu
        Me.cmuEdit = New System.Windows.Forms.MenuItem
        Me.cmuDelete = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbxURL = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnAdd = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblURL = New System.Windows.Forms.Label
        '
        'btnDownload
        '
        Me.btnDownload.Enabled = False
        Me.btnDownload.Location = New System.Drawing.Point(160, 168)
        Me.btnDownload.Text = "Download"
        '
        'lbxPuzzleLinks
        '
        Me.lbxPuzzleLinks.ContextMenu = Me.cmuPuzzleLinks
        Me.lbxPuzzleLinks.Location = New System.Drawing.Point(8, 48)
        Me.lbxPuzzleLinks.Size = New System.Drawing.Size(224, 72)
        '
        'cmuPuzzleLinks
        '
        Me.cmuPuzzleLinks.MenuItems.Add(Me.cmuEdit)
        Me.cmuPuzzleLinks.MenuItems.Add(Me.cmuDelete)
        '
        'cmuEdit
        '
        Me.cmuEdit.Text = "Edit…"
        '
        'cmuDelete
        '
        Me.cmuDelete.Text = "Delete"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Size = New System.Drawing.Size(240, 1)
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(8, 4)
        Me.lblTitle.Size = New System.Drawing.Size(132, 16)
        Me.lblTitle.Text = "Download"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Size = New System.Drawing.Size(76, 16)
        Me.Label1.Text = "Puzzle links:"
        '
        'tbxURL
        '
        Me.tbxURL.Location = New System.Drawing.Point(8, 140)
        Me.tbxURL.ReadOnly = True
        Me.tbxURL.Size = New System.Drawing.Size(224, 22)
        Me.tbxURL.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 124)
        Me.Label2.Size = New System.Drawing.Size(76, 16)
        Me.Label2.Text = "URL:"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(84, 168)
        Me.btnAdd.Text = "Add…"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(8, 232)
        Me.Label3.Size = New System.Drawing.Size(224, 32)
        Me.Label3.Text = "Visit http://www.puzzlelinks.example    for a list of puzzle Web sites."
        '
        'lblURL
        '
        Me.lblURL.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline)
        Me.lblURL.ForeColor = System.Drawing.Color.Blue
        Me.lblURL.Location = New System.Drawing.Point(32, 232)
        Me.lblURL.Size = New System.Drawing.Size(176, 16)
        Me.lblURL.Text = "http://www.puzzlelinks.example"
        '
        'frmDownload
        '
        Me.Controls.Add(Me.lblURL)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbxURL)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lbxPuzzleLinks)
        Me.Controls.Add(Me.btnDownload)
        Me.Menu = Me.mnuMain
        Me.Text = "frmDownload"

    End Sub

End Class
