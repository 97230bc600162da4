' Asks whether to install the bundled crossword puzzles and returns Yes, No or Cancel through
' DialogResult when a button closes the form. Loading sets an icon from an embedded resource and
' builds the prompt from [Const] values. Closing disables inpMain and disposes that icon bitmap.
' Resizing switches between two fixed control layouts, depending on whether the form is 240 pixels
' wide.
Imports System.Resources
Imports System.Reflection

Public Class frmInstallPuzzles

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmInstallPuzzles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        ' The bitmap is built from the assembly's embedded PNG stream, and OnClosing disposes it,
        ' so the image lives only while the dialog is open.
        Me.pbxIcon.Image = New System.Drawing.Bitmap(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Mobile_Crossword.MobileCrossword.png"))

        Me.lblInfo.Text = [Const].APP_NAME & " is bundled with 20 crossword puzzles, do you want to install the puzzles to the location '" & _
                    [Const].DOCUMENT_FOLDER & "'?" & ControlChars.NewLine & ControlChars.NewLine & _
                    "If you tap Yes or No you will not see this dialog again. If you tap No, you can install the puzzles in future by re-installing " & [Const].APP_NAME & "."

          
    End Sub

    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNo.Click

        Me.DialogResult = Windows.Forms.DialogResult.No

        Me.Close()

    End Sub

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click

        Me.DialogResult = Windows.Forms.DialogResult.Yes

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        Me.inpMain.Enabled = False

        Me.pbxIcon.Image.Dispose()


    End Sub

    ''' <summary>
    ''' At width 240 the label becomes 184x160, and the checkbox row and buttons move down to y 180
    ''' and 232. Any other width gives a 264x100 label with rows at 120 and 152.
    ''' </summary>
    Private Sub frmInstallPuzzles_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        If Me.Width = 240 Then

            ' The label width shows which layout is already applied, so repeated resizes at the
            ' same width skip setting the bounds again.
            If Me.lblInfo.Width <> 184 Then

                Me.lblInfo.Size = New Drawing.Size(184, 160)

                Me.cbxDoNotOverWrite.Location = New Drawing.Point(48, 180)
                Me.lblCheckbox.Bounds = New Drawing.Rectangle(68, 180, 164, 32)

                Me.btnCancel.Location = New Drawing.Point(Me.btnCancel.Location.X, 232)
                Me.btnNo.Location = New Drawing.Point(Me.btnNo.Location.X, 232)
                Me.btnYes.Location = New Drawing.Point(Me.btnYes.Location.X, 232)

            End If

        Else

            If Me.lblInfo.Width <> 264 Then

                Me.lblInfo.Size = New Drawing.Size(264, 100)

                Me.cbxDoNotOverWrite.Location = New Drawing.Point(48, 120)
                Me.lblCheckbox.Bounds = New Drawing.Rectangle(68, 120, 244, 20)

                Me.btnCancel.Location = New Drawing.Point(Me.btnCancel.Location.X, 152)
                Me.btnNo.Location = New Drawing.Point(Me.btnNo.Location.X, 152)
                Me.btnYes.Location = New Drawing.Point(Me.btnYes.Location.X, 152)

            End If

        End If

    End Sub

End Class
