Partial Class frmPuzzleOptions
#Region " Windows Form Designer generated code "

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents inpMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents ckbJumpToNextBlank As System.Windows.Forms.CheckBox
    Friend WithEvents ckbShowIncorrect As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTab As System.Windows.Forms.Panel
    Friend WithEvents tctrlMain As System.Windows.Forms.TabControl
    Friend WithEvents tpgGeneral As System.Windows.Forms.TabPage
    Friend WithEvents tpgColor As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    Friend WithEvents lblJump As System.Windows.Forms.Label
    Friend WithEvents rbTop As System.Windows.Forms.RadioButton
    Friend WithEvents rbBottom As System.Windows.Forms.RadioButton
    Friend WithEvents lblClueBoxPosition As System.Windows.Forms.Label
    Friend WithEvents pnlClueBoxPositionDiv As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ckbJumpToNextBlank = New System.Windows.Forms.CheckBox
        Me.pnlLine = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblJump = New System.Windows.Forms.Label
        Me.ckbShowIncorrect = New System.Windows.Forms.CheckBox
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.pnlTab = New System.Windows.Forms.Panel
        Me.tctrlMain = New System.Windows.Forms.TabControl
        Me.tpgGeneral = New System.Windows.Forms.TabPage
        Me.pnlClueBoxPositionDiv = New System.Windows.Forms.Panel
        Me.lblClueBoxPosition = New System.Windows.Forms.Label
        Me.rbBottom = New System.Windows.Forms.RadioButton
        Me.rbTop = New System.Windows.Forms.RadioButton
        Me.tpgColor = New System.Windows.Forms.TabPage
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        '
        'ckbJumpToNextBlank
        '
        Me.ckbJumpToNextBlank.Location = New System.Drawing.Point(8, 32)
        Me.ckbJumpToNextBlank.Size = New System.Drawing.Size(24, 20)
        '
        'pnlLine
        '
        Me.pnlLine.BackColor = System.Drawing.Color.Black
        Me.pnlLine.Location = New System.Drawing.Point(0, 24)
        Me.pnlLine.Size = New System.Drawing.Size(240, 1)
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(156, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(4, 4)
        Me.lblTitle.Size = New System.Drawing.Size(132, 16)
        Me.lblTitle.Text = "Puzzle Options"
        '
        'lblJump
        '
        Me.lblJump.Location = New System.Drawing.Point(26, 36)
        Me.lblJump.Size = New System.Drawing.Size(200, 32)
        Me.lblJump.Text = "Jump to next blank after entering a letter"
        '
        'ckbShowIncorrect
        '
        Me.ckbShowIncorrect.Location = New System.Drawing.Point(8, 12)
        Me.ckbShowIncorrect.Size = New System.Drawing.Size(220, 20)
        Me.ckbShowIncorrect.Text = "Indicate incorrect letter immediately"
        '
        'pnlTab
        '
        Me.pnlTab.Controls.Add(Me.tctrlMain)
        Me.pnlTab.Location = New System.Drawing.Point(0, 28)
        Me.pnlTab.Size = New System.Drawing.Size(244, 240)
        '
        'tctrlMain
        '
        Me.tctrlMain.Controls.Add(Me.tpgGeneral)
        Me.tctrlMain.Controls.Add(Me.tpgColor)
        Me.tctrlMain.SelectedIndex = 0
        Me.tctrlMain.Size = New System.Drawing.Size(240, 240)
        '
        'tpgGeneral
        '
        Me.tpgGeneral.Controls.Add(Me.pnlClueBoxPositionDiv)
        Me.tpgGeneral.Controls.Add(Me.lblClueBoxPosition)
        Me.tpgGeneral.Controls.Add(Me.rbBottom)
        Me.tpgGeneral.Controls.Add(Me.rbTop)
        Me.tpgGeneral.Controls.Add(Me.lblJump)
        Me.tpgGeneral.Controls.Add(Me.ckbJumpToNextBlank)
        Me.tpgGeneral.Controls.Add(Me.ckbShowIncorrect)
        Me.tpgGeneral.Location = New System.Drawing.Point(4, 4)
        Me.tpgGeneral.Size = New System.Drawing.Size(232, 214)
        Me.tpgGeneral.Text = "General"
        '
        'pnlClueBoxPositionDiv
        '
        Me.pnlClueBoxPositionDiv.BackColor = System.Drawing.Color.DarkGray
        Me.pnlClueBoxPositionDiv.Location = New System.Drawing.Point(8, 92)
        Me.pnlClueBoxPositionDiv.Size = New System.Drawing.Size(232, 1)
        '
        'lblClueBoxPosition
        '
        Me.lblClueBoxPosition.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblClueBoxPosition.Location = New System.Drawing.Point(8, 76)
        Me.lblClueBoxPosition.Size = New System.Drawing.Size(136, 16)
        Me.lblClueBoxPosition.Text = "Clue box position"
        '
        'rbBottom
        '
        Me.rbBottom.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.rbBottom.Location = New System.Drawing.Point(8, 120)
        Me.rbBottom.Text = "Bottom"
        '
        'rbTop
        '
        Me.rbTop.Location = New System.Drawing.Point(8, 100)
        Me.rbTop.Text = "Top"
        '
        'tpgColor
        '
        Me.tpgColor.Controls.Add(Me.Label7)
        Me.tpgColor.Controls.Add(Me.Label3)
        Me.tpgColor.Controls.Add(Me.Label4)
        Me.tpgColor.Controls.Add(Me.Label5)
        Me.tpgColor.Controls.Add(Me.Label6)
        Me.tpgColor.Location = New System.Drawing.Point(4, 4)
        Me.tpgColor.Size = New System.Drawing.Size(232, 214)
        Me.tpgColor.Text = "Color"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(56, 104)
        Me.Label7.Size = New System.Drawing.Size(136, 16)
        Me.Label7.Text = "Numbers color"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(56, 8)
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.Text = "Current letter highlight color"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(56, 32)
        Me.Label4.Size = New System.Drawing.Size(168, 16)
        Me.Label4.Text = "Current word highlight color"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(56, 56)
        Me.Label5.Size = New System.Drawing.Size(136, 16)
        Me.Label5.Text = "Pen color"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(56, 80)
        Me.Label6.Size = New System.Drawing.Size(136, 16)
        Me.Label6.Text = "Pencil color"
        '
        'frmPuzzleOptions
        '
        Me.Controls.Add(Me.pnlTab)
        Me.Controls.Add(Me.pnlLine)
        Me.Controls.Add(Me.lblTitle)
        Me.Menu = Me.mnuMain
        Me.Text = "frmOptions"

    End Sub

#End Region

End Class
