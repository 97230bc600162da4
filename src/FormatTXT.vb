' Loads a crossword from an XML document whose grid is a plain character string, one character per
' cell, then builds the cells, numbers them and pairs each number with a clue line. After a
' successful load it points Filename at an .xpf name. The constructor runs Parse straight after
' the base constructor, and Parse handles elements in document order. So width and height must
' come before grid, and grid must come before across and down, because the grid pass fills the
' number lists those sections use. Any failure shows a message box and leaves GridWidth at 0,
' which also skips the conversion step at the end.
Option Explicit On
Option Strict On

Imports System.Xml

Imports System.IO

Public Class FormatTXT
    Inherits Puzzle

    ''' <summary>
    ''' Parsing happens inside the constructor, so a failed load still returns an object; the only
    ''' sign of failure is GridWidth being 0.
    ''' </summary>
    Sub New(ByVal filename As String)
        MyBase.New(filename)
        Parse()
    End Sub

    ' ======================================================================
    ' DELIMITERS
    ' ======================================================================
    Private Const BLACK As Char = "#"c
    ''' <summary>
    ''' Grid characters: '#' is a black square, a letter or '.' is an open cell (the dot has no
    ''' answer), and ':' makes a cell whose CellType is Empty. Any other character left after
    ''' stripping aborts the load.
    ''' </summary>
    Private Const EMPTY As Char = "."c
    Private Const LEGACYSPACE As Char = ":"c
    Private Const LEGACYSPACE2 As Char = "-"c
    Private Const TAB As Char = ControlChars.Tab

    ' ======================================================================
    ' PARSER
    ' ======================================================================
    Private Sub Parse()
        ' Across and down clue text, collected per section before being copied into typed Clue
        ' arrays.
        Dim aCluesList As New ArrayList
        Dim dCluesList As New ArrayList
        ' Clue numbers, in grid order, that start an across or a down entry; the grid pass fills
        ' them and the across and down sections take numbers from them by position.
        Dim acrossClues As New ArrayList
        Dim downClues As New ArrayList
        ' Load supplies the raw file bytes, which are parsed from a memory stream.
        Dim data() As Byte = Load()

        ' Create an XmlReader
        Dim ms As New System.IO.MemoryStream(data)
        Dim xmlread As New XmlTextReader(ms)
        ' With no resolver, external entities and DTDs are not fetched; with whitespace handling
        ' None, indentation never shows up as nodes.
        xmlread.XmlResolver = Nothing
        xmlread.WhitespaceHandling = WhitespaceHandling.None

        Try
            ' Read until the end of the file
            While xmlread.Read()
                ' Find an element node
                If xmlread.NodeType = XmlNodeType.Element Then
                    ' get node
                    Dim puzzlegrid As String

                    ' Each element is handled as the reader reaches it, and unknown names are
                    ' skipped. ReadString consumes the element's text, so the loop resumes after
                    ' it.
                    Select Case xmlread.LocalName

                        Case "title"
                            Title = xmlread.ReadString()

                        Case "author"
                            Author = xmlread.ReadString()

                        Case "date"
                            [Date] = xmlread.ReadString()

                        Case "copyright"
                            Copyright = xmlread.ReadString()

                        Case "email"
                            Email = xmlread.ReadString()

                        Case "url"
                            URL = xmlread.ReadString()

                        Case "width"
                            ' Integer.Parse throws FormatException on non-numeric text, which
                            ' lands in the generic handler below.
                            GridWidth = Integer.Parse(xmlread.ReadString())

                        Case "height"
                            GridHeight = Integer.Parse(xmlread.ReadString())

                        Case "grid"
                            puzzlegrid = xmlread.ReadString()

                            ' =====================Strip all format chars=====================
                            puzzlegrid = puzzlegrid.Replace(Chr(13), "")
                            puzzlegrid = puzzlegrid.Replace(Chr(10), "")
                            puzzlegrid = puzzlegrid.Replace(" ", "")
                            puzzlegrid = puzzlegrid.Replace(TAB, "")
                            ' =====================Strip all format chars=====================

                            If puzzlegrid.Length <> GridWidth * GridHeight Then
                                ' After stripping, the string must hold exactly width times height
                                ' characters: for a 15x15 grid that is 225, and 224 characters
                                ' stop here with this message, which the XmlException handler
                                ' shows as is.
                                Throw New XmlException("The total cells does not match the stated grid size.", Nothing)
                            End If

                            ' ============ LOAD ALL CELLS ============
                            ReDim Cells(puzzlegrid.Length - 1)

                            ' One counter serves both directions, so a cell that starts both an
                            ' across and a down entry gets a single number and lands in both
                            ' lists.
                            Dim clueNumber As Integer = 1
                            Dim isnum As Boolean = False
                            Dim ix, iy As Integer
                            For i As Integer = 0 To puzzlegrid.Length - 1
                                ' Letters and '.' are open cells and add to CellsBlankTotal; ':'
                                ' cells do not.
                                If Char.IsLetter(puzzlegrid.Chars(i)) OrElse puzzlegrid.Chars(i) = EMPTY Then
                                    CellsBlankTotal += 1

                                    ' ============ GET ACROSS CLUES ============
                                    ' check if this is a verbal black
                                    If ix = 0 Then
                                        ' first column
                                        If puzzlegrid.Chars(i + 1) <> BLACK Then
                                            ' In the first column an across entry starts whenever
                                            ' the cell to the right is not '#'.
                                            isnum = True
                                            acrossClues.Add(clueNumber)
                                        End If
                                    Else
                                        ' second to last
                                        If ix <> GridWidth AndAlso _
                                        puzzlegrid.Chars(i - 1) = BLACK AndAlso _
                                        ix + 1 <> GridWidth AndAlso _
                                        puzzlegrid.Chars(i + 1) <> BLACK Then
                                            ' Elsewhere a start needs '#' on the left, a column
                                            ' other than the last, and a right neighbour that is
                                            ' not '#'. Only '#' blocks, so a ':' neighbour counts
                                            ' as open.
                                            isnum = True
                                            acrossClues.Add(clueNumber)
                                        End If
                                    End If

                                    ' ============ GET DOWN CLUES ============
                                    ' check if this is a verbal black
                                    If iy = 0 Then
                                        ' first row
                                        If puzzlegrid.Chars(i + GridWidth) <> BLACK Then
                                            ' GridWidth characters ahead is the cell directly
                                            ' below; in the top row a down entry starts whenever
                                            ' that cell is not '#'.
                                            isnum = True
                                            downClues.Add(clueNumber)
                                        End If
                                    Else
                                        ' second to last
                                        If iy <> GridHeight AndAlso _
                                        puzzlegrid.Chars(i - GridWidth) = BLACK AndAlso _
                                        iy + 1 <> GridHeight AndAlso _
                                        puzzlegrid.Chars(i + GridWidth) <> BLACK Then
                                            ' Below the top row a start needs '#' directly above,
                                            ' a row other than the bottom one and no '#' directly
                                            ' below. For the 3x3 grid ..#...#.. this yields across
                                            ' 1, 3, 5 and down 1, 2, 4.
                                            isnum = True
                                            downClues.Add(clueNumber)
                                        End If
                                    End If

                                    ' Every open cell starts with a space, and only letter cells
                                    ' receive an Answer, so a '.' cell keeps the space as its
                                    ' answer.
                                    Cells(i) = New Puzzle.Cell(" "c)

                                    If puzzlegrid.Chars(i) <> LEGACYSPACE2 AndAlso puzzlegrid.Chars(i) <> EMPTY Then
                                        Cells(i).Answer = puzzlegrid.Chars(i)
                                    End If

                                    ' The number goes on the cell and into NumberTable, keyed by
                                    ' number and pointing at index i. isnum is cleared so the next
                                    ' cell is tested afresh.
                                    If isnum Then
                                        Cells(i).Number = clueNumber
                                        NumberTable.Add(clueNumber, i)
                                        clueNumber += 1
                                        isnum = False
                                    End If

                                Else
                                    ' Black cells use the parameterless Cell constructor; ':'
                                    ' cells use it too and are then marked CellType.Empty.
                                    If puzzlegrid.Chars(i) = BLACK Then
                                        Cells(i) = New Puzzle.Cell()

                                    ElseIf puzzlegrid.Chars(i) = LEGACYSPACE Then
                                        Cells(i) = New Puzzle.Cell
                                        Cells(i).CellType = CellType.Empty

                                    Else
                                        ' Any other character throws ApplicationException, which
                                        ' is reported with the generic message.
                                        Throw New ApplicationException
                                    End If
                                End If

                                ' ============ SET LOCATION VALUES ============
                                ix += 1
                                ' After the last column ix wraps to 0 and iy advances, keeping
                                ' both in step with i.
                                If ix = GridWidth Then
                                    iy += 1
                                    ix = 0
                                End If
                            Next

                            ' HasAnswers depends only on the first cell whose CellType is Blank: a
                            ' real letter there makes it True, a space makes it False. If no such
                            ' cell exists, it is left unchanged.
                            For i As Integer = 0 To Cells.Length - 1
                                If Cells(i).CellType = CellType.Blank Then
                                    HasAnswers = (Cells(i).Answer <> " "c)
                                    Exit For
                                End If
                            Next

                        Case "across"
                            ' get clues here
                            Dim clueIndex As Integer

                            ' The section holds one clue per line: the text is trimmed, carriage
                            ' returns are dropped and it is split on line feeds, so both CRLF and
                            ' LF files work.
                            Dim across As String = xmlread.ReadString()
                            ' =====================Strip all format chars=====================
                            across = across.Trim
                            across = across.Replace(Chr(13), "")
                            Dim tarray() As String = across.Split(Chr(10))
                            ' =====================Strip all format chars=====================

                            clueIndex = 0
                            For Each across In tarray
                                ' =====================Strip all format chars=====================
                                across = across.Trim
                                ' =====================Strip all format chars=====================
                                If across.Length > 0 Then
                                    ' Non-empty lines are paired with across numbers in order, so
                                    ' the first line gets the first across start from the grid
                                    ' pass. A line beyond the last number makes Item throw
                                    ' ArgumentOutOfRangeException, which gets the generic message.
                                    aCluesList.Add(New Clue(CInt(acrossClues.Item(clueIndex)), across))
                                    clueIndex += 1
                                End If
                            Next

                            ' Fewer lines than numbers is caught here instead, with a specific
                            ' message.
                            If aCluesList.Count <> acrossClues.Count Then
                                Throw New XmlException("The across clues total does not match the grid across clues total.", Nothing)
                            End If

                            ' ArrayList.ToArray returns Object(), so under Option Strict the items
                            ' are copied into a Clue() array; an empty list gives a zero-length
                            ' array.
                            Dim trimmedarray() As Clue
                            ReDim trimmedarray(aCluesList.Count - 1)
                            Array.Copy(aCluesList.ToArray, 0, trimmedarray, 0, aCluesList.Count)
                            CluesAcross = New Clues(trimmedarray)

                        Case "down"
                            ' get clues here
                            Dim clueIndex As Integer

                            ' Down clues follow the same steps as across, drawing their numbers
                            ' from downClues.
                            Dim down As String = xmlread.ReadString()
                            ' =====================Strip all format chars=====================
                            down = down.Trim
                            down = down.Replace(Chr(13), "")
                            Dim tarray() As String = down.Split(Chr(10))
                            ' =====================Strip all format chars=====================

                            clueIndex = 0
                            For Each down In tarray
                                ' =====================Strip all format chars=====================
                                down = down.Trim
                                ' =====================Strip all format chars=====================
                                If down.Length > 0 Then
                                    dCluesList.Add(New Clue(CInt(downClues.Item(clueIndex)), down))
                                    clueIndex += 1
                                End If
                            Next

                            If dCluesList.Count <> downClues.Count Then
                                Throw New XmlException("The down clues total does not match the grid down clues total.", Nothing)
                            End If

                            Dim trimmedarray() As Clue
                            ReDim trimmedarray(dCluesList.Count - 1)
                            Array.Copy(dCluesList.ToArray, 0, trimmedarray, 0, dCluesList.Count)
                            CluesDown = New Clues(trimmedarray)

                        Case "notes"
                            Notes = xmlread.ReadString()

                    End Select
                End If
            End While

        Catch ex As XmlException
            ' An XmlException, whether from malformed XML or from the size and count checks, shows
            ' its own message; GridWidth 0 marks the load as failed.
            GridWidth = 0
            MsgBox("Cannot load puzzle file. Reason:" & vbCrLf & vbCrLf & _
               ex.Message, CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, MsgBoxStyle), [Const].APP_NAME)
        Catch ex As Exception
            ' Any other exception, such as a bad number or an unknown grid character, gets the
            ' generic text.
            GridWidth = 0
            MsgBox("Cannot load puzzle file." & vbCrLf & vbCrLf & _
                "Possible reasons: Not a plain text .TXT format puzzle file; or file is corrupt.", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, MsgBoxStyle), [Const].APP_NAME)
        End Try

        ' The reader is closed after both success and failure, because both handlers swallow the
        ' exception.
        xmlread.Close()

        ' ============================CREATE XPF============================
        If GridWidth <> 0 Then
            ' The puzzle is saved and the source file deleted only when BFR equals 888 and
            ' DeleteAfterConversion is set. A failed delete is ignored, and Save runs before
            ' Filename is changed below.
            If BFR = 888 Then
                If GameOptions.DeleteAfterConversion Then
                    Me.Save()
                    Try
                        IO.File.Delete(Filename)
                    Catch ex1 As Exception
                    End Try
                End If

            End If

            Dim fileInfo As New System.IO.FileInfo(Filename)
            Dim extension As String = fileInfo.Extension
            ' The extension is cut off but its dot is kept: for puzzle.txt the extension .txt has
            ' length 4, so Substring keeps "puzzle." and the result is puzzle.xpf.
            Filename = Filename.Substring(0, Filename.Length - extension.Length + 1) & "xpf"

        End If
        ' Dropping the byte array lets it be collected once Parse returns.
        data = Nothing
    End Sub
End Class
