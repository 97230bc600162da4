' Shows an About dialog with the embedded icon, the version, a registration status and two link
' labels. The labels are built in code at Load and launch external programs through
' CreateProcess.Call when clicked. Load allocates a bitmap and two fonts each time the form opens,
' and OnClosing releases them, so the two handlers must stay paired.
Option Strict On
Public Class frmAbout

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses receive Click. Reassigning them in Load re-hooks
    ''' those handlers to the new instances.
    ''' </summary>
    Private WithEvents lblWebsitelink As New AlignAndClickableLabel
    Private WithEvents lblEmailLink As New AlignAndClickableLabel

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reads the icon from the assembly's embedded manifest resources under its full resource
        ' name.
        pbxIcon.Image = New System.Drawing.Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Mobile_Crossword.MobileCrossword.png"))
        Dim strVer As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
        strVer = strVer.Substring(0, strVer.Length - 2)
        lblTitle.Text = [Const].APP_NAME & " v" & strVer
        lblEdition.Text = "Windows Mobile for Pocket PC Edition"
        If BFR = 888 Then
            lblStatus.Text = "Registered"
        Else
            lblStatus.Text = "Evaluation version"
        End If

        'website
        lblWebsitelink = New AlignAndClickableLabel
        With lblWebsitelink
            .Text = "http://www.puzzlehouse.example"
            .Font = New System.Drawing.Font(Me.Font.Name, Me.Font.Size, FontStyle.Underline)
            .ForeColor = Drawing.Color.Blue
            .BackColor = Me.BackColor
            .TextAlign = HorizontalAlignment.Left
            ' Sits 12 px below the top of the matching designer label, at x 48 with a 170×18 area.
            .Bounds = New Rectangle(48, lblWebsite.Location.Y + 12, 170, 18)
            ' Assigning Parent adds the label to the form so it is displayed.
            .Parent = Me
        End With

        'email
        lblEmailLink = New AlignAndClickableLabel
        With lblEmailLink
            .Text = "support@puzzlehouse.example"
            .Font = New System.Drawing.Font(Me.Font.Name, Me.Font.Size, FontStyle.Underline)
            .ForeColor = Drawing.Color.Blue
            .BackColor = Me.BackColor
            .TextAlign = HorizontalAlignment.Left
            .Bounds = New Rectangle(48, lblEmail.Location.Y + 12, 170, 18)
            .Parent = Me
        End With
    End Sub

    Private Sub on_lblEmailLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblEmailLink.Click
        ' Opens the mail program with a mailto address whose subject is the application name.
        CreateProcess.Call("tmail.exe", "mailto:support@puzzlehouse.example?subject=" & [Const].APP_NAME)
    End Sub

    Private Sub on_lblWebsiteLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblWebsitelink.Click
        CreateProcess.Call("iexplore.exe", "http://www.puzzlehouse.example/")
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        inpMain.Enabled = False
        ' Load creates a new bitmap and two link fonts each time the form opens, so they are
        ' released here.
        pbxIcon.Image.Dispose()
        lblWebsitelink.Font.Dispose()
        lblEmailLink.Font.Dispose()
    End Sub

    ''' <summary>
    ''' On a 240-wide form the ad label is narrowed to 184. The comparison avoids setting a width it
    ''' already has.
    ''' </summary>
    Private Sub frmAbout_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.Width = 240 Then
            If Me.lblAd.Width <> 184 Then Me.lblAd.Width = 184
        Else
            If Me.lblAd.Height <> 264 Then Me.lblAd.Width = 264
        End If
    End Sub


End Class
