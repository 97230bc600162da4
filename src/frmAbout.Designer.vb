Imports Microsoft.WindowsCE.Forms
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents inpMain As InputPanel
    Friend WithEvents lblEdition As System.Windows.Forms.Label
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents pbxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblAd As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblWebsite As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.lblTitle = New System.Windows.Forms.Label
        Me.pbxIcon = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblEdition = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.lblWebsite = New System.Windows.Forms.Label
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblAd = New System.Windows.Forms.Label
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.Location = New System.Drawing.Point(48, 8)
        Me.lblTitle.Size = New System.Drawing.Size(184, 16)
        '
        'pbxIcon
        '
        Me.pbxIcon.Location = New System.Drawing.Point(8, 8)
        Me.pbxIcon.Size = New System.Drawing.Size(32, 32)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(48, 60)
        Me.Label1.Size = New System.Drawing.Size(184, 20)
        Me.Label1.Text = "Copyright © 2004 JalleDex"
        '
        'lblEdition
        '
        Me.lblEdition.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lblEdition.Location = New System.Drawing.Point(48, 20)
        Me.lblEdition.Size = New System.Drawing.Size(184, 28)
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(48, 40)
        Me.lblStatus.Size = New System.Drawing.Size(184, 16)
        '
        'lblWebsite
        '
        Me.lblWebsite.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblWebsite.Location = New System.Drawing.Point(48, 120)
        Me.lblWebsite.Size = New System.Drawing.Size(100, 16)
        Me.lblWebsite.Text = "Web site:"
        '
        'lblEmail
        '
        Me.lblEmail.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblEmail.Location = New System.Drawing.Point(48, 156)
        Me.lblEmail.Size = New System.Drawing.Size(100, 16)
        Me.lblEmail.Text = "E-mail:"
        '
        'lblAd
        '
        Me.lblAd.Location = New System.Drawing.Point(48, 84)
        Me.lblAd.Size = New System.Drawing.Size(184, 32)
        Me.lblAd.Text = "Visit our Web site to download more free puzzles."
        '
        'frmAbout
        '
        Me.ClientSize = New System.Drawing.Size(234, 295)
        Me.Controls.Add(Me.lblAd)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.lblWebsite)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblEdition)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pbxIcon)
        Me.Controls.Add(Me.lblTitle)
        Me.Menu = Me.mnuMain
        Me.Text = "frmAbout"

    End Sub

#End Region

End Class
