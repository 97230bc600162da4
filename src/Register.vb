Imports System.IO
Imports System.Security.Cryptography

Public Class frmRegister

    Private mFile As String

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub Register_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.tbxRegCode.Focus()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Register_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Turn inpMain off as the form closes, so it is not left enabled once the text box is
        ' gone.
        Me.inpMain.Enabled = False
    End Sub

    Private Sub tbxRegCode_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegCode.GotFocus
        ' inpMain is enabled only while tbxRegCode has focus; the LostFocus handler below turns it
        ' off again.
        Me.inpMain.Enabled = True
    End Sub

    Private Sub tbxRegCode_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxRegCode.LostFocus
        Me.inpMain.Enabled = False
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        CreateProcess.Call("peghelp.exe", [Const].HELP_FILE + "#buy_mobile_crossword")
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim _regkey As New Cryptography
        If _regkey.isSerialValid(Me.tbxRegCode.Text) Then
            ' FileMode.Create replaces any existing registration file.
            Dim regFile As New FileStream([Const].REG_FILE, FileMode.Create)
            Dim writer As New BinaryWriter(regFile)
            ' A 100-byte buffer made of five 20-byte slots.
            Dim content(99) As Byte
            content.Initialize()
            Dim strTemp As String = (Me.tbxRegCode.Text)
            strTemp = strTemp.Replace("-", "")
            For i As Integer = 0 To 4
                ' Each slot gets the first 20 ASCII bytes of the code with dashes removed; fewer
                ' than 20 characters makes Array.Copy throw. For example, ABCDE-FGHIJ-KLMNO-PQRST
                ' becomes ABCDEFGHIJKLMNOPQRST at offsets 0, 20, 40, 60 and 80.
                Array.Copy(System.Text.Encoding.ASCII.GetBytes(strTemp), 0, content, i * 20, 20)
            Next i
            Dim curTickes As Long = Date.Now.Ticks()
            ' The current tick count overwrites bytes 0–7, so the first slot keeps only characters
            ' 9–20 of the code, IJKLMNOPQRST in the example.
            Array.Copy(System.BitConverter.GetBytes(curTickes), 0, content, 0, 8)
            ' Only the buffer returned by RC4Crypto.Encrypt is written to the file, never the
            ' plain buffer.
            writer.Write(RC4Crypto.Encrypt(content))
            writer.Close()
            regFile.Close()
            ' DialogResult OK tells the caller that registration succeeded; Cancel and a rejected
            ' code do not set it.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            Dim strError As String = "Invalid registration code!" + ChrW(10) + ChrW(10) + _
                "Possible reasons: The code is invalid; " + _
                "Entered 0 (zero) instead of letter o; Entered o instead of 0 (zero)." + ChrW(10) + ChrW(10) + _
                "Please contact support@jalledex.com if your require assistance."
            MsgBox(strError, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
            Exit Sub
        End If
    End Sub

    Public ReadOnly Property File() As String
        Get
            Return mFile
        End Get
    End Property

    Private Sub Register_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Only a form width of exactly 240 takes the first branch; any other width makes the panel
        ' match the form unless it is already 320.
        If Me.Width = 240 Then
            If Me.pnlLine.Width <> 240 Then
                Me.pnlLine.Width = Me.Width
            End If
        Else
            If Me.pnlLine.Width <> 320 Then
                Me.pnlLine.Width = Me.Width
            End If
        End If

    End Sub


End Class
