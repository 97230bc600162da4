' Hosts the puzzle list and runs the startup sequence. Main stores the first command-line argument
' and starts the form. Load then creates the document folder, checks the registration file, and
' shows the nag dialog while BFR is not 888; it then offers to install bundled .xpf files and
' finally opens a puzzle or applies the saved list filter. Menu handlers open modal dialogs,
' passing the window title to each and restoring it afterwards. OpenPuzzle shows frmPuzzle
' modally; the puzzle's ShortCutClose event clears m_puzzleDialog, and OpenPuzzle reads that as a
' request to close the whole application.
Imports System.IO
Imports InTheHand.Windows.Forms

Public Class frmMain

    ''' <summary>
    ''' When this marker file is in the startup folder, Load offers to install every .xpf file found
    ''' there, the marker included.
    ''' </summary>
    Const SPECIAL_FILE As String = "acid.xpf"
    ''' <summary>
    ''' Shared so Main can set it before the form exists; it stays empty when no argument is given,
    ''' and Load then falls back to the last puzzle.
    ''' </summary>
    Private Shared sLaunchFile As String
    ''' <summary>
    ''' Full list height, captured in Load before the input panel can shrink the list;
    ''' inpMain_EnabledChanged compares against it to undo the shrink.
    ''' </summary>
    Private iOriginalHeight As Integer
    ''' <summary>
    ''' Holds a dialog only while OpenPuzzle is running; a Nothing value after ShowDialog means the
    ''' shortcut close fired.
    ''' </summary>
    Private WithEvents m_puzzleDialog As frmPuzzle

    ''' <summary>
    ''' Created in Load only for unregistered runs, so it stays Nothing when already registered, and
    ''' it is removed once registration succeeds.
    ''' </summary>
    Private WithEvents m_mnuToolsRegister As MenuItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub mnuToolsOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsOptions.Click

        Dim dlgOptions As frmOptions

        dlgOptions = New frmOptions
        ' FilterIndex is one-based and the combo index is zero-based, so FilterIndex 2 selects
        ' combo item 1, and the reverse mapping follows below.
        dlgOptions.cbxDisplay.SelectedIndex = dltPuzzles.FilterIndex - 1

        Me.Text = ""
        dlgOptions.ShowDialog()
        dltPuzzles.FilterIndex = dlgOptions.cbxDisplay.SelectedIndex + 1

        dlgOptions.Dispose()

        dltPuzzles.Refresh()
        Me.Text = "Mobile Crossword"

    End Sub

    Private Sub mnuToolsGetViaEmail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuToolsGetViaEmail.Click
        Dim dlg As frmDownload
        dlg = New frmDownload
        dlg.Text = Me.Text
        Me.Text = ""
        If dlg.ShowDialog() = DialogResult.OK Then
            'do something if download was successful
            dltPuzzles.Refresh()
        End If
        Me.Text = dlg.Text
        dlg.Dispose()
        ' If Focus fails after the modal dialog closes, Activate brings the form forward instead.
        If Not Focus() Then
            Activate()
        End If
    End Sub

    Private Sub mnuToolsReceiveViaInfrared_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsReceiveViaInfrared.Click
        dltPuzzles.ReceiveIR()
        dltPuzzles.Refresh()
    End Sub

    Private Sub mnuToolsAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsAbout.Click
        Dim fAbout As frmAbout
        fAbout = New frmAbout
        fAbout.Text = Me.Text
        Me.Text = ""
        fAbout.ShowDialog()
        Me.Text = fAbout.Text
        fAbout.Dispose()
        If Not Focus() Then
            Activate()
        End If
    End Sub

    Private Sub mnuToolsHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsHelp.Click
        CreateProcess.Call("peghelp.exe", [Const].HELP_FILE & "#Main_Contents")
    End Sub

    Private Sub mnuToolsRegisterXpress_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_mnuToolsRegister.Click
        Dim fReg As frmRegister
        fReg = New frmRegister
        fReg.Text = Me.Text
        Me.Text = ""
        fReg.ShowDialog()
        ' Only an OK result counts; the Register item is then removed so it cannot be offered
        ' again.
        If fReg.DialogResult = DialogResult.OK Then
            BFR = 888
            mnuTools.MenuItems.Remove(m_mnuToolsRegister)
        End If
        Me.Text = fReg.Text
        fReg.Dispose()
        If Not Focus() Then
            Activate()
        End If
    End Sub

    Public Shared Sub Main(ByVal cmdArgs() As String)
        ' Only the first argument is used, as a puzzle file that Load opens.
        If cmdArgs.Length > 0 Then
            sLaunchFile = cmdArgs(0)
        End If
        Application.Run(New frmMain)
    End Sub

    Private Sub dlt_ItemActivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dltPuzzles.ItemActivate
        OpenPuzzle(dltPuzzles.FileName)
    End Sub

    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        iOriginalHeight = dltPuzzles.Height

        If Not Directory.Exists([Const].DOCUMENT_FOLDER) Then
            Directory.CreateDirectory([Const].DOCUMENT_FOLDER)
        End If

        dltPuzzles.Folder = [Const].APP_NAME

        ' The file is accepted only at exactly 100 bytes: the block is decrypted, and bytes 80 to
        ' 99 are read as ASCII and passed to isSerialValid. Any other length or a failing check
        ' leaves BFR unchanged, and the file is then deleted, with delete errors ignored.
        If File.Exists([Const].REG_FILE) Then
            Dim iFile As FileStream
            iFile = New FileStream([Const].REG_FILE, FileMode.Open)
            If iFile.Length = 100 Then
                Dim data(99) As Byte
                iFile.Read(data, 0, Convert.ToInt32(iFile.Length))
                data = RC4Crypto.Decrypt(data)
                Dim cr As Cryptography
                cr = New Cryptography
                If cr.isSerialValid(System.Text.Encoding.ASCII.GetString(data, 80, 20)) Then
                    BFR = 888
                End If
            End If
            iFile.Close()
            iFile = Nothing
            If BFR <> 888 Then
                Try
                    File.Delete([Const].REG_FILE)
                Catch ex As Exception
                End Try
            End If
        End If

        ' BFR is checked again after the dialog because its Code button can register; the menu
        ' item is added only if that did not happen.
        If BFR <> 888 Then
            Dim fRegister As frmApp = New frmApp
            fRegister.Text = Me.Text
            Me.Text = ""
            fRegister.ShowDialog()
            Me.Text = fRegister.Text
            If Not Focus() Then
                Activate()
            End If
            fRegister.Dispose()
            fRegister = Nothing
            If BFR <> 888 Then
                m_mnuToolsRegister = New MenuItem
                m_mnuToolsRegister.Text = "Register " & [Const].APP_NAME & "…"
                mnuTools.MenuItems.Add(m_mnuToolsRegister)
            End If
        End If

        If File.Exists([Const].STARTUP_PATH & "\" & SPECIAL_FILE) Then
            Dim dir As DirectoryInfo
            Dim rc As DialogResult
            Dim files() As FileInfo

            dir = New DirectoryInfo([Const].STARTUP_PATH)
            files = dir.GetFiles("*.xpf")

            Dim dlgNewPuzzle As frmInstallPuzzles

            dlgNewPuzzle = New frmInstallPuzzles

            dlgNewPuzzle.Text = Me.Text
            rc = dlgNewPuzzle.ShowDialog

            ' Yes copies each file into the document folder, skipping files that already exist
            ' there when the checkbox is ticked, and then deletes every source file. No deletes
            ' them all without copying. Any other result closes the application.
            If rc = DialogResult.Yes Then
                For Each fi As FileInfo In files
                    If File.Exists([Const].DOCUMENT_FOLDER & "\" & fi.Name) _
                        AndAlso dlgNewPuzzle.cbxDoNotOverWrite.Checked Then
                    Else
                        File.Copy(fi.FullName, [Const].DOCUMENT_FOLDER & "\" & fi.Name, True)
                    End If
                    File.Delete(fi.FullName)
                Next
            ElseIf rc = DialogResult.No Then
                For Each fi As FileInfo In files
                    File.Delete(fi.FullName)
                Next
            Else
                Me.Text = dlgNewPuzzle.Text
                dlgNewPuzzle.Dispose()
                ' Closed from the message loop, as Mono cannot show a form closed during Load.
                Me.BeginInvoke(New MethodInvoker(AddressOf Close))
                Return
            End If

            Me.Text = dlgNewPuzzle.Text
            dlgNewPuzzle.Dispose()
            If Not Focus() Then
                Activate()
            End If
        End If

        ' Order: the command-line file first, then the last puzzle if it still exists; otherwise
        ' only the list filter is synced with the saved zero-based option, shifted by one.
        If sLaunchFile <> "" Then
            OpenPuzzle(sLaunchFile)
        ElseIf GameOptions.LastPuzzle <> "" AndAlso File.Exists(GameOptions.LastPuzzle) Then
            OpenPuzzle(GameOptions.LastPuzzle)
        ElseIf dltPuzzles.FilterIndex - 1 <> GameOptions.DisplayInListView Then
            dltPuzzles.FilterIndex = GameOptions.DisplayInListView + 1
            dltPuzzles.Refresh()
        End If

    End Sub

    'do proper shutdown here
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Options are written on every close, before the input panel is turned off.
        GameOptions.Write()
        If inpMain.Enabled Then
            inpMain.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The caller's title moves to this form during the beam, then is cleared, and focus goes back
    ''' to the caller.
    ''' </summary>
    Public Sub Beam(ByVal filename As String, ByVal caller As Form)
        Me.Text = caller.Text
        dltPuzzles.Beam(filename)
        Me.Text = ""
        caller.Focus()
    End Sub

    Public Sub SendEmail(ByVal filename As String)
        dltPuzzles.SendEmail(filename)
    End Sub

    ''' <summary>
    ''' Clearing the field tells OpenPuzzle, once ShowDialog returns, to close the application
    ''' instead of returning to the list.
    ''' </summary>
    Private Sub frmPuzzle_ShortCutClose() Handles m_puzzleDialog.ShortCutClose
        m_puzzleDialog.Close()
        m_puzzleDialog = Nothing
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        Select Case e.KeyCode
            Case Keys.Q
                ' Only Ctrl+Q closes the form; a plain Q passes through unhandled.
                If e.Control Then
                    e.Handled = True
                    Me.Close()
                End If
        End Select

    End Sub


    Private Sub OpenPuzzle(ByVal vFilename As String)

        ' Turning the input panel off first restores the list to full height through
        ' inpMain_EnabledChanged.
        inpMain.Enabled = False
        m_puzzleDialog = New frmPuzzle(Me)
        ' A False result means the file was not loaded, so the dialog is disposed without being
        ' shown.
        If m_puzzleDialog.Open(vFilename) Then
            Me.Text = ""
            m_puzzleDialog.ShowDialog()

            ' Close is posted through BeginInvoke so it runs from the message loop, after this
            ' handler finishes.
            If m_puzzleDialog Is Nothing Then
                Me.BeginInvoke(New MethodInvoker(AddressOf Close))
                Return
            Else
                dltPuzzles.Refresh()
                m_puzzleDialog.Dispose()
                m_puzzleDialog = Nothing
                Me.Text = [Const].APP_NAME
                If Not Focus() Then
                    Activate()
                End If

                ' Registration can happen inside the puzzle window, so a leftover Register item is
                ' removed here once BFR is set.
                If BFR = 888 AndAlso Not m_mnuToolsRegister Is Nothing Then
                    mnuTools.MenuItems.Remove(m_mnuToolsRegister)
                End If

            End If
        Else
            m_puzzleDialog.Dispose()
            m_puzzleDialog = Nothing
        End If

    End Sub

    Private Sub inpMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inpMain.EnabledChanged

        ' Shrinks the list by the panel height only when the list is at full height, and restores
        ' it only when shrunk, so repeated events cannot shrink it twice.
        If inpMain.Enabled _
            AndAlso dltPuzzles.Height = iOriginalHeight Then

            dltPuzzles.Height = dltPuzzles.Height - inpMain.Bounds.Height

        ElseIf Not inpMain.Enabled _
            AndAlso dltPuzzles.Height <> iOriginalHeight Then

            dltPuzzles.Height = iOriginalHeight

        End If

    End Sub

    Private Sub Resized(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize

        If dltPuzzles Is Nothing Then Return
        ' Keeps the list exactly as tall as the form; a later panel change shrinks it again from
        ' this new height.
        If dltPuzzles.Height <> Me.Height Then
            dltPuzzles.Height = Me.Height
        End If

    End Sub

End Class
