Partial Public Class frmOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents inpMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents cbxDeleteAfterConversion As System.Windows.Forms.CheckBox
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.pnlLine = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.cbxDisplay = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbxDeleteAfterConversion = New System.Windows.Forms.CheckBox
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
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(8, 4)
        Me.lblTitle.Size = New System.Drawing.Size(132, 16)
        Me.lblTitle.Text = "Options"
        '
        'cbxDisplay
        '
        Me.cbxDisplay.Items.Add("Mobile Crossword only")
        Me.cbxDisplay.Items.Add("Mobile Crossword & Across Lite")
        Me.cbxDisplay.Items.Add("Known types")
        Me.cbxDisplay.Location = New System.Drawing.Point(8, 52)
        Me.cbxDisplay.Size = New System.Drawing.Size(224, 22)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Size = New System.Drawing.Size(136, 20)
        Me.Label1.Text = "Display in list view:"
        '
        'cbxDeleteAfterConversion
        '
        Me.cbxDeleteAfterConversion.Location = New System.Drawing.Point(8, 84)
        Me.cbxDeleteAfterConversion.Size = New System.Drawing.Size(216, 20)
        Me.cbxDeleteAfterConversion.Text = "Delete original file after conversion"
        '
        'frmOptions
        '
        Me.Controls.Add(Me.cbxDeleteAfterConversion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbxDisplay)
        Me.Controls.Add(Me.pnlLine)
        Me.Controls.Add(Me.lblTitle)
        Me.Menu = Me.mnuMain
        Me.Text = "Mobile Crossword"

    End Sub

End Class
