' Edits the game options: on load it copies App.GameOptions into check boxes, radio buttons and
' five ColorBox swatches placed on the color tab page, and closing writes every control's value
' back. Clicking a swatch opens a color dialog, and RefreshGrid reports whether any swatch's color
' really changed. The resize handler lays the controls out again for 240-pixel-wide forms versus
' other widths. nTabHeight holds the tab control's full height, which the input panel handler
' shrinks from and restores to.
Imports InTheHand.Windows.Forms


Public Class frmPuzzleOptions
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#Region " Declarations "
    ''' <summary>
    ''' Set only by clbColorChange and never cleared, so it stays True for the form's lifetime once
    ''' any color differs.
    ''' </summary>
    Dim bColorChanged As Boolean = False

    Private clrPicker As InTheHand.Windows.Forms.ColorDialog

    ''' <summary>
    ''' Baseline tab control height with the input panel hidden; captured on load and after each
    ''' relayout.
    ''' </summary>
    Dim nTabHeight As Integer

    Private WithEvents clbCurrentLetterHighlight As New ColorBox
    Private WithEvents clbCurrentWordHighlight As New ColorBox

    Private WithEvents clbPenColor As New ColorBox
    Private WithEvents clbPencilColor As New ColorBox
    Private WithEvents clbNumbersColor As New ColorBox

#End Region

#Region " Properties "
    ''' <summary>
    ''' Check box and radio button changes don't affect this; only swatch color changes do.
    ''' </summary>
    Public ReadOnly Property RefreshGrid As Boolean
        Get
            Return bColorChanged
        End Get
    End Property
#End Region

#Region " Events "
    Private Sub frmPuzzleOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        nTabHeight = Me.tctrlMain.Height

        Me.ckbJumpToNextBlank.Checked = App.GameOptions.SkipToNextBlank
        Me.ckbShowIncorrect.Checked = App.GameOptions.ShowIncorrect

        If App.GameOptions.ClueboxAlignTop Then
            Me.rbTop.Checked = True
        Else
            Me.rbBottom.Checked = True
        End If

        'Current letter highlight.
        With clbCurrentLetterHighlight
            .BackColor = App.GameOptions.CurrentLetterHighlight
            .Parent = Me.tpgColor
            ' Swatches stack at 24-pixel steps: y = 4, 28, 52, 76, 100, each 32 by 20.
            .Bounds = New Rectangle(8, 4, 32, 20)
            .BackColor = App.GameOptions.CurrentLetterHighlight
        End With

        'Current word highlight.
        With clbCurrentWordHighlight
            .BackColor = App.GameOptions.CurrentWordHighlight
            .Parent = Me.tpgColor
            .Bounds = New Rectangle(8, 28, 32, 20)
            .BackColor = App.GameOptions.CurrentWordHighlight
        End With

        'Pen color.
        With clbPenColor
            .BackColor = App.GameOptions.PenColor
            .Parent = Me.tpgColor
            .Bounds = New Rectangle(8, 52, 32, 20)
            .BackColor = App.GameOptions.PenColor
        End With

        'Pencil color.
        With clbPencilColor
            .BackColor = App.GameOptions.PencilColor
            .Parent = Me.tpgColor
            .Bounds = New Rectangle(8, 76, 32, 20)
            .BackColor = App.GameOptions.PencilColor
        End With

        'Numbers color.
        With clbNumbersColor
            .BackColor = App.GameOptions.PencilColor
            .Parent = Me.tpgColor
            .Bounds = New Rectangle(8, 100, 32, 20)
            .BackColor = App.GameOptions.NumbersColor
        End With

        ' nTabHeight was captured just above, so the EnabledChanged handler finds the tab control
        ' at its baseline and leaves its height alone.
        If inpMain.Enabled Then inpMain.Enabled = False

    End Sub
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)

        ' Disabling first lets EnabledChanged run while inpMain still exists; after it is set to
        ' Nothing, later events take the handler's empty branch.
        inpMain.Enabled = False
        inpMain.Dispose()
        inpMain = Nothing

        With App.GameOptions
            .SkipToNextBlank = ckbJumpToNextBlank.Checked
            .ShowIncorrect = ckbShowIncorrect.Checked

            .CurrentLetterHighlight = clbCurrentLetterHighlight.BackColor
            .CurrentWordHighlight = clbCurrentWordHighlight.BackColor

            .PenColor = clbPenColor.BackColor
            .PencilColor = clbPencilColor.BackColor
            .NumbersColor = clbNumbersColor.BackColor

            .ClueboxAlignTop = rbTop.Checked
        End With

    End Sub

    ''' <summary>
    ''' One handler serves all five swatches; sender is the clicked ColorBox.
    ''' </summary>
    Private Sub clbColorChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles clbCurrentLetterHighlight.Click, clbCurrentWordHighlight.Click, clbPenColor.Click, clbPencilColor.Click, clbNumbersColor.Click

        clrPicker = New InTheHand.Windows.Forms.ColorDialog
        clrPicker.Color = CType(sender, ColorBox).BackColor

        If clrPicker.ShowDialog = DialogResult.OK Then
            ' Comparing ARGB values counts only a real color difference, so a named color and the
            ' same ARGB value aren't treated as a change.
            If CType(sender, ColorBox).BackColor.ToArgb <> clrPicker.Color.ToArgb Then
                CType(sender, ColorBox).BackColor = clrPicker.Color
                bColorChanged = True
            End If
        End If
        clrPicker.Dispose()

    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim bNeedsLayout As Boolean = False

        ' pnlTab's width marks the last layout. For example, Width 240 with pnlTab at 320 triggers
        ' a relayout; a width of 320 with pnlTab already 320 skips it.
        If Me.Width = 240 Then
            If Not Me.pnlTab.Width = 240 Then bNeedsLayout = True
        Else
            If Not Me.pnlTab.Width = 320 Then bNeedsLayout = True
        End If

        If bNeedsLayout Then

            Me.pnlLine.Width = Me.Width

            ' Convert.ToInt32(True) is 1, so at width 240 the label is 200 by 32 (two lines);
            ' otherwise it is 16 high.
            Me.lblJump.Size = New System.Drawing.Size(Me.Width - 40, 16 + 16 * Convert.ToInt32(Me.Width = 240))

            Me.lblClueBoxPosition.Location = New Point(8, Me.lblJump.Bottom + 8)
            Me.pnlClueBoxPositionDiv.Bounds = New Rectangle(8, Me.lblClueBoxPosition.Bottom, Me.Width - 16, 1)
            Me.rbTop.Location = New Point(8, Me.pnlClueBoxPositionDiv.Bottom + 4)
            Me.rbBottom.Location = New Point(8, Me.rbTop.Bottom)

            ' Keeps 28 pixels below the tab panel.
            Me.pnlTab.Size = New Size(Me.Width, Me.Height - 28)

            Me.tctrlMain.Size = Me.pnlTab.Size
            ' The new height is the baseline the input panel handler restores.
            Me.nTabHeight = Me.tctrlMain.Height
        End If

    End Sub
    Private Sub inpMain_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles inpMain.EnabledChanged

        If inpMain Is Nothing Then

        ElseIf inpMain.Enabled Then

            ' Shrinking only from the baseline stops repeated Enabled events from shrinking twice;
            ' with a baseline of 240 and an 80-high panel, it becomes 160 and later returns to
            ' 240.
            If Me.tctrlMain.Height = Me.nTabHeight Then
                Me.tctrlMain.Height -= inpMain.Bounds.Height
            End If

        ElseIf Me.tctrlMain.Height <> Me.nTabHeight Then
            Me.tctrlMain.Height += inpMain.Bounds.Height
        End If

    End Sub
#End Region

End Class
