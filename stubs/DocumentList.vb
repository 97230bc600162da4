' Replacement for InTheHand.Windows.Forms.DocumentList, the Pocket PC's document list control: it
' lists the files of subfolder Folder of the user's personal folder that match Filter and
' FilterIndex. Beam, SendEmail and ReceiveIR stand for the device's infrared and e-mail: they only
' report on standard error what they were given.
Imports System.IO
Imports System.Windows.Forms

Namespace InTheHand.Windows.Forms
    Public Class DocumentList
        Inherits ListView

        Public Property Folder() As String = ""
        ''' <summary>Pairs of description and patterns, as in a file dialog: "Text|*.txt|All|*.*".</summary>
        Public Property Filter() As String = ""
        ''' <summary>Counts from 1, as in a file dialog.</summary>
        Public Property FilterIndex() As Integer = 1

        Public Sub New()
            View = View.List
            MultiSelect = False
        End Sub

        ''' <summary>The full path of the chosen document, or "" when none is chosen.</summary>
        Public ReadOnly Property FileName() As String
            Get
                If SelectedItems.Count = 0 Then Return ""
                Return CStr(SelectedItems(0).Tag)
            End Get
        End Property

        ''' <summary>Lists the folder as soon as the list is shown.</summary>
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then Refresh()
        End Sub

        ''' <summary>Lists the folder again.</summary>
        Public Overrides Sub Refresh()
            Dim folderPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Folder)
            Dim files As New List(Of String)
            If Directory.Exists(folderPath) Then
                For Each pattern As String In Filter.Split("|"c)(FilterIndex * 2 - 1).Split(";"c)
                    files.AddRange(Directory.GetFiles(folderPath, pattern))
                Next
            End If
            files.Sort(StringComparer.OrdinalIgnoreCase)
            BeginUpdate()
            Items.Clear()
            For Each file As String In files
                Items.Add(New ListViewItem(Path.GetFileNameWithoutExtension(file)) With {.Tag = file})
            Next
            EndUpdate()
            MyBase.Refresh()
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter AndAlso SelectedItems.Count > 0 Then OnItemActivate(EventArgs.Empty)
        End Sub

        Public Sub Beam(ByVal fileName As String)
            Console.Error.WriteLine("DocumentList.Beam: " & fileName)
        End Sub

        Public Sub SendEmail(ByVal fileName As String)
            Console.Error.WriteLine("DocumentList.SendEmail: " & fileName)
        End Sub

        Public Sub ReceiveIR()
            Console.Error.WriteLine("DocumentList.ReceiveIR")
        End Sub
    End Class
End Namespace
