Option Explicit On

Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Partial Public Class frmDownload

    Private Structure LinkItem

        Property Name() As String
            Get
                Return strName
            End Get
            Set(ByVal Value As String)
                strName = Value
            End Set
        End Property

        Property URL() As String
            Get
                Return strURL
            End Get
            Set(ByVal Value As String)
                strURL = Value
            End Set
        End Property

        Public Sub New(ByVal name As String, ByVal url As String)
            strName = name
            strURL = url
        End Sub

        ''' <summary>
        ''' The ListBox shows ToString, so the list displays names while the URL stays in the item.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return strName
        End Function

        Private strName As String
        Private strURL As String

    End Structure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private ReadOnly PUZZLE_SOURCE_FILE_PATH As String = [Const].STARTUP_PATH & "\PuzzleURLS.dat"
    Dim isUpdatePuzzleSources As Boolean = False

    Private Sub EditPuzzleLink(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuEdit.Click
        ' Only a chosen link can be edited.
        If Me.lbxPuzzleLinks.SelectedIndex = -1 Then Exit Sub
        Dim addEditForm As New frmDownloadAddEdit
        With addEditForm
            .Text = Me.Text
            .lblTitle.Text = "Edit Puzzle Link"
            Me.Text = ""    'hide caption to save space

            .tbxName.Text = CType(Me.lbxPuzzleLinks.SelectedItem, LinkItem).Name
            .tbxURL.Text = CType(Me.lbxPuzzleLinks.SelectedItem, LinkItem).URL
            If .ShowDialog = DialogResult.OK Then
                ' The edited link is added again at the end of the list, not in its old place.
                Me.lbxPuzzleLinks.Items.RemoveAt(Me.lbxPuzzleLinks.SelectedIndex)   'remove old entry
                Me.lbxPuzzleLinks.Items.Add(New LinkItem(.tbxName.Text, .tbxURL.Text))    'add new entry
                isUpdatePuzzleSources = True
                ' As after a delete, nothing is selected, so Download is turned off.
                Me.btnDownload.Enabled = False
            End If

            ' The caption is restored before the Focus check, because Utility.Activate looks the
            ' window up by that caption.
            Me.Text = .Text 'restore caption
            .Dispose()  'release memory

        End With

        'redraw, initiates repaint event
        If Not Me.Focus() Then
            Utility.Activate(Me.Text)
        End If

    End Sub

    Private Sub DeletePuzzleLink(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmuDelete.Click
        'delete the selected item in the listbox and the download url
        If Me.lbxPuzzleLinks.SelectedIndex = -1 Then Exit Sub
        If MsgBox("Puzzle link will be permanently deleted. Continue?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Mobile Crossword") = MsgBoxResult.Yes Then
            Me.lbxPuzzleLinks.Items.RemoveAt(Me.lbxPuzzleLinks.SelectedIndex)
            isUpdatePuzzleSources = True

            ' After the delete nothing is selected, so the URL box is cleared and Download turned
            ' off.
            Me.tbxURL.Text = ""
            Me.btnDownload.Enabled = False
        End If
    End Sub

    Private Sub btnDownload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        If DoDownload() Then
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    'prompts user for a puzzle link to add
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim addEditForm As New frmDownloadAddEdit
        With addEditForm
            .Text = Me.Text
            Me.Text = ""    'hide caption to save space
            .lblTitle.Text = "Add Puzzle Link"

            .btnDelete.Enabled = False

            If .ShowDialog = DialogResult.OK Then
                'add entry to listbox collection
                Me.lbxPuzzleLinks.Items.Add(New LinkItem(.tbxName.Text, .tbxURL.Text))
                isUpdatePuzzleSources = True
            End If
            Me.Text = .Text 'restore caption
            'free resources
            .Dispose()
        End With

        'redraw, initiates repaint event
        If Not Me.Focus() Then
            Utility.Activate(Me.Text)
        End If
    End Sub

    Private Sub lbxPuzzleLinks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbxPuzzleLinks.SelectedIndexChanged
        Me.tbxURL.Text = CType(Me.lbxPuzzleLinks.SelectedItem, LinkItem).URL

        ' Download is enabled only once a link is selected.
        If Me.btnDownload.Enabled = False Then
            Me.btnDownload.Enabled = True
        End If
    End Sub

    Private Sub lblURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblURL.Click
        'open the help with the puzzle web site
        CreateProcess.[Call]("peghelp.exe", [Const].HELP_FILE & "#buy_mobile_crossword")
    End Sub

    Private Sub LoadPuzzleLinks()
        If File.Exists(PUZZLE_SOURCE_FILE_PATH) Then 'we have a file:
            Dim sr As New StreamReader(PUZZLE_SOURCE_FILE_PATH)
            Dim contents As String = sr.ReadToEnd()
            ' File format: each record is name, LF, URL, and records are separated by tabs. A name
            ' or URL holding a tab or LF would split wrongly.
            Dim lines() As String = contents.Split(Chr(9)) 'split to tab: name\n url
            sr.Close()
            sr = Nothing

            Dim line As String
            Dim fields() As String
            For Each line In lines
                fields = line.Split(Chr(10))
                ' Records without exactly one LF are skipped, so an empty or damaged file gives an
                ' empty list.
                If fields.Length = 2 Then
                    'fill the listbox with the information:
                    Me.lbxPuzzleLinks.Items.Add(New LinkItem(fields(0), fields(1)))
                End If

            Next
        End If

    End Sub

    'Starts/performs the puzzle download
    Private Overloads Function DoDownload() As Boolean
        Me.btnDownload.Enabled = False
        ' Download always returns False, so this dialog stays open; the file is saved later in
        ' HandleResponse. Download stays disabled until the response arrives, and OnClosing reads
        ' a disabled Download with a link chosen as a download in progress.
        Dim uri As New Uri(CType(Me.lbxPuzzleLinks.SelectedItem, LinkItem).URL)
        Dim webRequest As HttpWebRequest = _
            CType(HttpWebRequest.Create(uri.ToString), HttpWebRequest)
        webRequest.Method = "GET"

        Cursor.Current = Cursors.WaitCursor

        webRequest.BeginGetResponse(AddressOf HandleResponse, webRequest)

        Return False

    End Function

    ''' <summary>
    ''' Runs on a worker thread when the response arrives, so UI work has to go through Me.Invoke.
    ''' </summary>
    Private Overloads Sub HandleResponse(ByVal result As IAsyncResult)
        'me.invoke a eventhandler delegate to restore the previous cursor and the Download button
        Me.Invoke(New EventHandler(AddressOf RestoreCursor))

        'end the request on the original request object
        Dim response As WebResponse
        ' The cursor is reset before EndGetResponse, so it comes back even when the request fails.
        Try
            response = CType(result.AsyncState, HttpWebRequest).EndGetResponse(result)
        Catch wex As WebException
            MessageBox.Show(wex.ToString, "Exception")
            Exit Sub
        End Try
        MessageBox.Show(String.Format("Received responce. Type: {0}, Length: {1}", _
                            response.ContentType, response.ContentLength))


        Dim ins As Stream = response.GetResponseStream
        Dim read As Integer = 0

        Dim filename As String = "file.bin"
        Dim match As Match
        'Service Pack 2 return filename such as:
        'Content-disposition: attachment; filename=us2126a-2005.puz
        Dim contentDisp As String = response.Headers.Item("Content-disposition")
        If contentDisp IsNot Nothing Then
            ' For "attachment; filename=us2126a-2005.puz" the second part matches and the name is
            ' "us2126a-2005.puz". Without a usable name the file is saved as "file.bin".
            For Each disp As String In contentDisp.Split(";"c)
                match = Regex.Match(disp, "filename=(.+)")
                If match.Success Then
                    'keep only the file name part, without any folder
                    Dim name As String = Path.GetFileName(match.Groups(1).Value)
                    ' Empty, "." and ".." are not valid file names, so the default is kept.
                    If name IsNot Nothing AndAlso name.Length > 0 AndAlso name <> "." AndAlso name <> ".." Then
                        filename = name
                    End If
                    Exit For
                End If
            Next
        End If

        ' FileMode.Create overwrites a file of the same name.
        Dim fs As New FileStream(filename, FileMode.Create)
        Dim data(1024) As Byte 'read 1K at a time
        Do
            read = ins.Read(data, 0, 1024)
            ' Read returns 0 only at the end of the stream.
            If read = 0 Then Exit Do
            fs.Write(data, 0, read)
        Loop Until False

        fs.Close()
        ins.Close()
        response.Close()
        MessageBox.Show("File saved")

    End Sub

    Sub RestoreCursor(ByVal sender As Object, ByVal e As EventArgs)
        Cursor.Current = Cursors.Default
        ' The request has been answered, so another download may start.
        Me.btnDownload.Enabled = True
    End Sub

    Private Sub SavePuzzleLinks()
        'save the contents of the list to txt file in the install dir
        If isUpdatePuzzleSources Then
            Dim item As LinkItem
            Dim sw As StreamWriter = File.CreateText(PUZZLE_SOURCE_FILE_PATH)
            For i As Integer = 0 To Me.lbxPuzzleLinks.Items.Count - 1
                item = CType(Me.lbxPuzzleLinks.Items.Item(i), LinkItem)
                sw.Write(item.Name + Chr(10) + item.URL)
                ' No tab after the last record, matching the split in LoadPuzzleLinks.
                If i <> Me.lbxPuzzleLinks.Items.Count - 1 Then sw.Write(Chr(9))
            Next

            'close and push the stream buffer
            sw.Flush()
            sw.Close()
        End If

    End Sub
    Private Sub frmDownload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadPuzzleLinks()
    End Sub

    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Me.inpMain.Enabled = False 'removes keyboard

        If Me.btnDownload.Enabled = False AndAlso Me.lbxPuzzleLinks.SelectedIndex <> -1 Then
            If MsgBox("File downloading in progress", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, [Const].APP_NAME) = MsgBoxResult.No Then
                ' Cancelling skips SavePuzzleLinks; the links are saved on a later close.
                e.Cancel = True 'stop the shutdown
                Exit Sub
            End If
        End If

        SavePuzzleLinks()
    End Sub
End Class
