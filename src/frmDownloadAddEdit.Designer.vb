<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDownloadAddEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnAddOK As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents tbxName As System.Windows.Forms.TextBox
    Friend WithEvents tbxURL As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents inpMain As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnAddOK = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.tbxName = New System.Windows.Forms.TextBox
        Me.tbxURL = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.mnuMain = New System.Windows.Forms.MainMenu
        Me.inpMain = New Microsoft.WindowsCE.Forms.InputPanel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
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
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(160, 164)
        Me.btnCancel.Text = "Cancel"
        '
        'btnAddOK
        '
        Me.btnAddOK.Location = New System.Drawing.Point(80, 164)
        Me.btnAddOK.Text = "OK"
        Me.btnAddOK.Enabled = False
        '
        'tbxName
        '
        Me.tbxName.Location = New System.Drawing.Point(8, 48)
        Me.tbxName.Size = New System.Drawing.Size(224, 22)
        Me.tbxName.Text = ""
        '
        'tbxURL
        '
        Me.tbxURL.Location = New System.Drawing.Point(8, 92)
        Me.tbxURL.Size = New System.Drawing.Size(224, 22)
        Me.tbxURL.Text = ""
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label3.Location = New System.Drawing.Point(8, 120)
        Me.Label3.Size = New System.Drawing.Size(224, 44)
        Me.Label3.Text = "Example: http://www.puzzles.example/today.puz"
        '
        'inpMain
        '
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 76)
        Me.Label2.Size = New System.Drawing.Size(100, 16)
        Me.Label2.Text = "Address (URL):"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.Text = "Name:"
        '
        'frmDownloadAddEdit
        '
        Me.ControlBox = False
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tbxURL)
        Me.Controls.Add(Me.tbxName)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAddOK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblTitle)
        Me.Menu = Me.mnuMain
        Me.Text = "frmDownloadAddEdit"

    End Sub
End Class
