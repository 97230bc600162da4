''' <summary>
''' Shows the evaluation notice, with the icon loaded from the embedded PNG resource and text built
''' from [Const].APP_NAME, and offers three ways out. Play just closes. Help starts peghelp.exe on
''' the help file's purchase anchor and leaves the dialog open. Code opens frmRegister modally,
''' handing it the window title and taking the title back afterwards; only an OK result sets the
''' shared BFR to 888 and closes, and the caller checks BFR after this dialog returns. Resize picks
''' one of two fixed layouts: a width of exactly 240 gives a narrow, tall label with buttons at y
''' 240, and any other width gives a wide, short label with buttons at y 160. The label width check
''' stops repeated relayout on every resize. Closing disables inpMain and disposes the bitmap loaded
''' in Load.
''' </summary>
Public Class frmApp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Procedures and Functions "

    Private Sub frmApp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        pbxIcon.Image = New Bitmap(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Mobile_Crossword.MobileCrossword.png"))

        lblNag.Text = "This is an evaluation version of " & [Const].APP_NAME & ". It contains nag screens " _
            & "and it will not save your progress. Please purchase " & [Const].APP_NAME & " to remove these restrictions. " & vbCrLf & vbCrLf _
            & "For purchasing instructions tap Help button." & vbCrLf & vbCrLf _
            & "To enter your registration code tap Code button." & vbCrLf & vbCrLf _
            & "To play the unregistered version tap Play."

    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        inpMain.Enabled = False
        pbxIcon.Image.Dispose()

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        CreateProcess.Call("peghelp.exe", [Const].HELP_FILE & "#buy_mobile_crossword")

    End Sub

    Private Sub btnPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPlay.Click

        Me.Close()

    End Sub

    Private Sub btnCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCode.Click

        Dim rc As DialogResult
        Dim frm As frmRegister = New frmRegister
        frm.Text = Me.Text
        Me.Text = ""
        rc = frm.ShowDialog
        Me.Text = frm.Text
        frm.Dispose()
        If rc = DialogResult.OK Then
            BFR = 888
            Me.Close()
        End If

    End Sub

    Private Sub frmApp_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        If Me.Width = 240 Then
            If lblNag.Width <> 184 Then
                lblNag.Width = 184
                lblNag.Height = 220
                btnPlay.Location = New Point(btnPlay.Location.X, 240)
                btnCode.Location = New Point(btnCode.Location.X, 240)
                btnHelp.Location = New Point(btnHelp.Location.X, 240)
            End If
        Else
            If lblNag.Width <> 264 Then
                lblNag.Width = 264
                lblNag.Height = 140
                btnPlay.Location = New Point(btnPlay.Location.X, 160)
                btnCode.Location = New Point(btnCode.Location.X, 160)
                btnHelp.Location = New Point(btnHelp.Location.X, 160)
            End If
        End If

    End Sub

#End Region

End Class
