''' <summary>
''' Hosts a note text box with a right-click edit menu and keeps the box's height fitted to the form
''' and to the on-screen input panel. The constructor builds the menu once. Popup then sets which
''' items are enabled from the current selection, the text and Clipboard, just before the menu
''' shows. The click handlers pass the work to Clipboard or to the text box. Load and Resize record
''' the box's full height in notepadHeight, and the input panel handler subtracts the panel's height
''' from it when the panel is enabled and restores it when the panel is disabled.
''' </summary>
Public Class frmNotepad

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitMenu()
    End Sub

    ''' <summary>
    ''' Enabled states are worked out again on every popup, so they always match the text as it is
    ''' now. Copy mirrors Cut because both need a selection that isn't empty.
    ''' </summary>
    Private Sub cmuNotepad_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuNotepad.Popup
        cmuNotepadUndo.Enabled = Clipboard.TextBoxCanUndo
        cmuNotepadCut.Enabled = (tbxNotepad.SelectionLength > 0)
        cmuNotepadCopy.Enabled = cmuNotepadCut.Enabled
        cmuNotepadPaste.Enabled = Clipboard.IsDataAvailable
        cmuNotepadClear.Enabled = (tbxNotepad.SelectionLength > 0)
        cmuNotepadSelectAll.Enabled = (tbxNotepad.Text.Length > 0)
    End Sub

    Private Sub cmuNotepadUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuNotepadUndo.Click
        Clipboard.TextBoxUndo()
    End Sub

    Private Sub cmuNotepadCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuNotepadCut.Click
        Clipboard.TextBoxCut()
    End Sub

    Private Sub cmuNotepadCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuNotepadCopy.Click
        Clipboard.TextBoxCopy()
    End Sub

    Private Sub cmuNotepadPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuNotepadPaste.Click
        Clipboard.TextBoxPaste()
    End Sub

    Private Sub cmuNotepadClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuNotepadClear.Click
        Clipboard.TextBoxClear()
    End Sub

    Private Sub cmuNotepadSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuNotepadSelectAll.Click
        tbxNotepad.SelectAll()
    End Sub

    Private Sub InitMenu()
        ' The order of these Add calls is the order shown in the menu, with MenuItem1 and
        ' MenuItem2 placed between the groups of commands.
        cmuNotepad.MenuItems.Add(cmuNotepadUndo)
        cmuNotepad.MenuItems.Add(MenuItem1)
        cmuNotepad.MenuItems.Add(cmuNotepadCut)
        cmuNotepad.MenuItems.Add(cmuNotepadCopy)
        cmuNotepad.MenuItems.Add(cmuNotepadPaste)
        cmuNotepad.MenuItems.Add(cmuNotepadClear)
        cmuNotepad.MenuItems.Add(MenuItem2)
        cmuNotepad.MenuItems.Add(cmuNotepadSelectAll)
    End Sub

    ''' <summary>
    ''' Passes focus to the text box so that typing goes straight into it.
    ''' </summary>
    Private Sub frmNotepad_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        tbxNotepad.Focus()
    End Sub

    ''' <summary>
    ''' Full height of the text box with no input panel showing, as set by Load and Resize.
    ''' </summary>
    Private notepadHeight As Integer
    Private Sub inputPanel_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inpMain.EnabledChanged
        If inpMain.Enabled Then
            ' The equality test stops the box from shrinking twice. For example, with
            ' notepadHeight 244 and a panel 80 high, the first enable gives 164, and a repeated
            ' enable sees that 164 differs from 244 and leaves it alone.
            If tbxNotepad.Height = notepadHeight Then
                tbxNotepad.Height -= (inpMain.Bounds.Height)
            End If
        Else
            If tbxNotepad.Height <> notepadHeight Then
                tbxNotepad.Height = notepadHeight
            End If
        End If
    End Sub

    Private Sub frmNotepad_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        notepadHeight = tbxNotepad.Height
        tbxNotepad.MaxLength = Puzzle.NOTEPAD_MAX_LENGTH
        tbxNotepad.Focus()
        ' Turning the panel on here raises EnabledChanged, which shrinks the box, so notepadHeight
        ' must already hold the full height.
        If inpMain.Enabled = False Then inpMain.Enabled = True
    End Sub

    Private Sub frmNotepad_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Portrait width 240 gives a 244-high text area, and any other width gives 164. That height is
        ' also the one the keyboard handler restores.
        If Me.Width = 240 Then
            If tbxNotepad.Width <> 240 Then tbxNotepad.Size = New Size(Me.Width, 244) : notepadHeight = 244
        Else
            ' The guard compares against 320, so at any width other than 240 or 320 the size is
            ' set again on every Resize.
            If tbxNotepad.Width <> 320 Then tbxNotepad.Size = New Size(Me.Width, 164) : notepadHeight = 164
        End If
    End Sub

End Class
