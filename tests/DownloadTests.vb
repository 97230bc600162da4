Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>The download dialog, opened from the Tools menus.</summary>
Public Class DownloadTests
    ''' <summary>
    ''' Both tests below delete or rewrite this links file, so each starts from a known list; each
    ''' link is stored as a name line followed by a URL line, joined by vbLf, as the check after the
    ''' first run shows.
    ''' </summary>
    Private Shared ReadOnly Links As String = Path.Combine([Const].STARTUP_PATH, "PuzzleURLS.dat")

    Private Shared Function LinkList(ByVal dialog As Form) As ListBox
        Return DirectCast(Member(dialog, "lbxPuzzleLinks"), ListBox)
    End Function

    ''' <summary>
    ''' Builds a dialog answer that types the name and URL into the add or edit window and presses
    ''' OK, so it can sit in Ui.Run's answer list beside hand-written lambdas.
    ''' </summary>
    Private Shared Function Fill(ByVal name As String, ByVal url As String) As Action(Of Form)
        Return Sub(edit)
                   DirectCast(Member(edit, "tbxName"), TextBox).Text = name
                   DirectCast(Member(edit, "tbxURL"), TextBox).Text = url
                   Press("OK")(edit)
               End Sub
    End Function

    <Fact>
    Sub PuzzleLinksAreAddedEditedDeletedAndKept()
        ' With the file gone the dialog opens empty, so the Edit and Delete clicks below have
        ' nothing to act on and use up none of the answers that follow.
        IO.File.Delete(Links)
        Dim okAtFirst As Boolean = True
        ' The answers after Check line up with the windows the dialog opens in turn: the first
        ' Add, the second Add, the Edit of link 0, and the Yes that confirms the Delete.
        Ui.Run(Sub() Click(New frmMain, "mnuToolsGetViaEmail"),
               Check(Sub(dialog)
                         Click(dialog, "cmuEdit")
                         Click(dialog, "cmuDelete")
                         Press("Add…")(dialog)
                         Press("Add…")(dialog)
                         LinkList(dialog).SelectedIndex = 0
                         Assert.Equal("http://a.example/1.puz", DirectCast(Member(dialog, "tbxURL"), TextBox).Text)
                         Assert.True(DirectCast(Member(dialog, "btnDownload"), Button).Enabled)
                         ' After the edit Download is off again, which is why link 0 is selected
                         ' once more before Delete.
                         Click(dialog, "cmuEdit")
                         Assert.False(DirectCast(Member(dialog, "btnDownload"), Button).Enabled)
                         LinkList(dialog).SelectedIndex = 0
                         Click(dialog, "cmuDelete")
                     End Sub),
               Sub(edit)
                   ' Recorded here and asserted after Run: the add window's OK starts disabled
                   ' while both boxes are empty.
                   okAtFirst = DirectCast(Member(edit, "btnAddOK"), Button).Enabled
                   Fill("First", "http://a.example/1.puz")(edit)
               End Sub,
               Fill("Second", "http://b.example/2.puz"),
               Sub(edit)
                   Assert.Equal("First", DirectCast(Member(edit, "tbxName"), TextBox).Text)
                   Fill("Renamed", "http://a.example/3.puz")(edit)
               End Sub,
               Press("Yes"))
        Assert.False(okAtFirst)
        ' Only Renamed is left on disk, so both the edit and the confirmed delete were saved.
        Assert.Equal("Renamed" & vbLf & "http://a.example/3.puz", IO.File.ReadAllText(Links))
        Dim listed() As String = Nothing
        ' A second dialog reads the list back from the file alone.
        Ui.Run(Sub() Click(New frmMain, "mnuToolsGetViaEmail"), Check(Sub(dialog) listed = LinkList(dialog).Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()))
        Assert.Equal({"Renamed"}, listed)
    End Sub

    ''' <summary>
    ''' Serves one puzzle on this machine, with the given Content-Disposition header if any, and
    ''' downloads it through the puzzle window's Tools menu; returns the folder it was saved in.
    ''' </summary>
    Private Shared Function Download(ByVal disposition As String) As String
        ' Port 0 lets the system pick a free port; the probe is stopped so HttpListener can take
        ' that same port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = DirectCast(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim server As New HttpListener()
        server.Prefixes.Add("http://127.0.0.1:" & port & "/")
        server.Start()
        ' Answers one request, adding the Content-Disposition header only when one is given, with
        ' the six ASCII bytes PUZZLE as body.
        Dim serving As New Thread(Sub()
                                      Dim context As HttpListenerContext = server.GetContext()
                                      If disposition IsNot Nothing Then context.Response.AddHeader("Content-Disposition", disposition)
                                      Dim body() As Byte = Text.Encoding.ASCII.GetBytes("PUZZLE")
                                      context.Response.OutputStream.Write(body, 0, body.Length)
                                      context.Response.Close()
                                  End Sub)
        ' A background thread cannot keep the test process alive if GetContext never returns; Join
        ' below waits at most five seconds.
        serving.IsBackground = True
        serving.Start()
        Dim folder As String = Puzzles.Folder()
        Dim current As String = Environment.CurrentDirectory
        ' The saved file is read from folder afterwards, so the current directory is switched
        ' there and restored in Finally.
        Environment.CurrentDirectory = folder
        IO.File.WriteAllText(Links, "Today" & vbLf & "http://127.0.0.1:" & port & "/today")
        Ui.Messages.Clear()
        Dim dialog As Form = Nothing
        Try
            Ui.Shown(Puzzles.OpenPets(), Sub(f) Click(f, "mnuToolsDownloads"),
                     Sub(d)
                         dialog = d
                         LinkList(d).SelectedIndex = 0
                         Press("Download")(d)
                     End Sub,
                     Press("OK"),
                     Sub(box)
                         Press("OK")(box)
                         ' BeginInvoke queues the close until the message box handler has
                         ' returned, ending the download dialog so Shown can finish.
                         dialog.BeginInvoke(New MethodInvoker(AddressOf dialog.Close))
                     End Sub)
        Finally
            Environment.CurrentDirectory = current
            serving.Join(5000)
            server.Close()
        End Try
        ' Index 2 is the third message recorded since the Clear above.
        Assert.Equal("File saved", Ui.Messages(2))
        Return folder
    End Function

    <Fact>
    Sub TheChosenPuzzleIsDownloadedAndSavedUnderItsName()
        ' Both tests read the body back, so the saved file must hold exactly the served bytes.
        Assert.Equal("PUZZLE", IO.File.ReadAllText(Path.Combine(Download("attachment; filename=today.puz"), "today.puz")))
    End Sub

    <Fact>
    Sub ADownloadWithoutANameIsSavedAsFileBin()
        Assert.Equal("PUZZLE", IO.File.ReadAllText(Path.Combine(Download(Nothing), "file.bin")))
    End Sub
End Class
