''' <summary>
''' Collects a name and a URL. OK stays disabled until both boxes have text, and OK or Cancel sets
''' DialogResult before closing so the caller knows which was chosen. inpMain is enabled on load and
''' disabled on closing.
''' </summary>
Public Class frmDownloadAddEdit

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

    Private Sub btnAddOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddOK.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    ''' <summary>
    ''' Handles both boxes, so clearing either one disables OK again.
    ''' </summary>
    Private Sub tbxName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbxName.TextChanged, tbxURL.TextChanged

        If Me.tbxName.TextLength = 0 OrElse Me.tbxURL.TextLength = 0 Then

            Me.btnAddOK.Enabled = False

        Else

            If Me.btnAddOK.Enabled = False Then

                Me.btnAddOK.Enabled = True

            End If

        End If

    End Sub

    Private Sub frmDownloadAddEdit_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.tbxName.Focus()

        Me.inpMain.Enabled = True
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        Me.inpMain.Enabled = False

    End Sub

End Class
