<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstallPuzzles
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents btnNo As System.Windows.Forms.Button
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cbxDoNotOverWrite As System.Windows.Forms.CheckBox
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents inpMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblCheckbox As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnNo = New System.Windows.Forms.Button
        Me.btnYes = New System.Windows.Forms.Button
        Me.cbxDoNotOverWrite = New System.Windows.Forms.CheckBox
        Me.lblInfo = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.lblCheckbox = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pbxIcon = New System.Windows.Forms.PictureBox
        '
        'btnNo
        '
        Me.btnNo.Location = New System.Drawing.Point(112, 232)
        Me.btnNo.Size = New System.Drawing.Size(56, 20)
        Me.btnNo.Text = "No"
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(176, 232)
        Me.btnYes.Size = New System.Drawing.Size(56, 20)
        Me.btnYes.Text = "Yes"
        '
        'cbxDoNotOverWrite
        '
        Me.cbxDoNotOverWrite.Checked = True
        Me.cbxDoNotOverWrite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxDoNotOverWrite.Location = New System.Drawing.Point(48, 180)
        Me.cbxDoNotOverWrite.Size = New System.Drawing.Size(24, 16)
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(48, 12)
        Me.lblInfo.Size = New System.Drawing.Size(184, 160)
        '
        'inpMain
        '
        '
        'lblCheckbox
        '
        Me.lblCheckbox.Location = New System.Drawing.Point(68, 180)
        Me.lblCheckbox.Size = New System.Drawing.Size(164, 32)
        Me.lblCheckbox.Text = "Do not replace existing puzzles"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(48, 232)
        Me.btnCancel.Size = New System.Drawing.Size(56, 20)
        Me.btnCancel.Text = "Cancel"
        '
        'pbxIcon
        '
        Me.pbxIcon.Location = New System.Drawing.Point(8, 12)
        Me.pbxIcon.Size = New System.Drawing.Size(32, 32)
        '
        'frmInstallPuzzles
        '
        Me.ControlBox = False
        Me.Controls.Add(Me.pbxIcon)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblCheckbox)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.cbxDoNotOverWrite)
        Me.Controls.Add(Me.btnYes)
        Me.Controls.Add(Me.btnNo)
        Me.Menu = Me.mnuMain

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pbxIcon As System.Windows.Forms.PictureBox
End Class
