' Shows two game options, loaded from GameOptions when the form loads and written back when it
' closes, and stretches a divider panel to the form's width.
Imports System.ComponentModel

Public Class frmOptions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cbxDeleteAfterConversion.Checked = GameOptions.DeleteAfterConversion
        ' The stored value is used directly as an index, so it must be a valid item position in
        ' cbxDisplay.
        cbxDisplay.SelectedIndex = GameOptions.DisplayInListView
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        ' Settings are written back to GameOptions when the form closes.
        GameOptions.DeleteAfterConversion = cbxDeleteAfterConversion.Checked
        GameOptions.DisplayInListView = cbxDisplay.SelectedIndex
    End Sub

    Private Sub frmOptions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' The divider follows the form's width, using the same 240 and 320 checks as the notepad
        ' form.
        If Me.Width = 240 Then
            If pnlLine.Width <> 240 Then pnlLine.Width = Me.Width
        Else
            If pnlLine.Width <> 320 Then pnlLine.Width = Me.Width
        End If
    End Sub
End Class
