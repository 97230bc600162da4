' Loads a crossword saved in this program's own XML format, where the grid holds each cell's
' current entry, answer and check state, so a game in progress comes back with its totals. The
' constructor runs Parse right away, and Parse reads elements in document order. It rejects a
' crossword element whose version is newer than the program supports, builds cells and clue
' numbers from the grid, then attaches clue text and per-clue state from the across and down
' sections. width and height must come before grid, and grid before the clue sections, which use
' the number lists the grid pass builds. Any failure shows a message and sets GridWidth to 0.
Option Explicit On
Option Strict On

Imports System.Xml

Public Class FormatXPFStandard
    Inherits Puzzle

    ' ======================================================================
    ' CONSTRUCTOR
    ' ======================================================================
    Sub New(ByVal filename As String)
        MyBase.New(filename)
        Parse()
    End Sub

    ''' <summary>
    ''' '#' as a cell's first character marks a black square; every cell, black or open, takes three
    ''' characters of grid text.
    ''' </summary>
    Private Const DELIMITER As Char = "#"c

    ' ======================================================================
    ' PARSER
    ' ======================================================================
    Private Sub Parse()
        ' clueArray and downClueArray hold the Clue objects built for each section; acrossClues
        ' and downClues hold, in grid order, the numbers that start entries.
        Dim clueArray As New ArrayList
        Dim downClueArray As New ArrayList
        Dim clueObj As Clue
        Dim clueIndex As Integer
        ' Shared by every clue in both sections and overwritten only for attribute values 0, 1 and
        ' 2, so a clue with any other value keeps the state of the clue before it.
        Dim curClueState As ClueState
        Dim acrossClues As New ArrayList
        Dim downClues As New ArrayList
        Dim data() As Byte = Load()
        ' Set only by the version check, so the handler can tell that case apart from a general
        ' failure.
        Dim msgError As String = ""

        ' Create an XmlReader
        Dim ms As New System.IO.MemoryStream(data)
        Dim xmlread As New XmlTextReader(ms)
        xmlread.XmlResolver = Nothing
        xmlread.WhitespaceHandling = WhitespaceHandling.None

        Try
            ' Read until the end of the file
            While xmlread.Read()
                ' Find an element node
                If xmlread.NodeType = XmlNodeType.Element Then
                    ' get node
                    Select Case xmlread.LocalName

                        Case "crossword"
                            ' The version is the element's first attribute, whatever its name; a
                            ' missing or non-numeric value throws and gets the generic message.
                            Dim puzzleVersion As Integer = Integer.Parse(xmlread.GetAttribute(0))
                            If puzzleVersion > [Const].MCW_PUZZLE_VERSION Then
                                msgError = "This version of " & [Const].APP_NAME & " does not support the newer puzzle format. " & vbCrLf & vbCrLf & _
                                    "Please download the latest version of " & [Const].APP_NAME & " at http://www.puzzle-downloads.example"
                                ' The exception only carries control to the handler, which shows
                                ' msgError instead of the generic text.
                                Throw New ApplicationException
                            End If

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
                            GridWidth = Integer.Parse(xmlread.ReadString())

                        Case "height"
                            GridHeight = Integer.Parse(xmlread.ReadString())

                        Case "grid"
                            ' ============ LOAD ALL CELLS ============
                            ReDim Cells(GridWidth * GridHeight - 1)

                            Dim line As String = xmlread.ReadString()

                            Dim isnum As Boolean = False
                            Dim clueNumber As Integer = 1

                            Dim i, ix, iy As Integer
                            Dim posIndex As Integer
                            ' posIndex advances three characters per cell. The first is the letter
                            ' the player entered (a space if none) or '#', the second is the
                            ' answer, and the third is a check-state digit.
                            Do
                                If line.Chars(posIndex) = DELIMITER Then
                                    ' does not exist or is a black box
                                    Cells(i) = New Puzzle.Cell()

                                Else
                                    CellsBlankTotal += 1

                                    ' is a space or has a letter
                                    Cells(i) = New Puzzle.Cell(line.Chars(posIndex))
                                    ' For the triple AB2 the cell shows A, its answer is B and it
                                    ' ends Checked; it is not counted correct because A differs
                                    ' from B.
                                    Cells(i).Answer = line.Chars(posIndex + 1)

                                    If Cells(i).Letter <> " "c Then
                                        ' A filled cell counts as correct when it matches the
                                        ' answer or when the answer is a space, so in a file
                                        ' without answers every filled cell counts as correct.
                                        If Cells(i).Letter = Cells(i).Answer OrElse Cells(i).Answer = " "c Then
                                            CellsCorrectTotal += 1
                                        End If
                                    End If

                                    ' Cells with no entry add to CellsEmptyTotal on top of
                                    ' CellsBlankTotal.
                                    If line.Chars(posIndex) = " "c Then CellsEmptyTotal += 1

                                    ' check/reveal information
                                    Select Case line.Chars(posIndex + 2)
                                        ' Digits 1 and 2 both raise CellsCheckedTotal, and 3
                                        ' raises CellsRevealedTotal; any other digit leaves the
                                        ' state the Cell constructor gave.
                                        Case "1"c
                                            Cells(i).CellState = CellState.Wrong
                                            CellsCheckedTotal += 1
                                        Case "2"c
                                            Cells(i).CellState = CellState.Checked
                                            CellsCheckedTotal += 1
                                        Case "3"c
                                            Cells(i).CellState = CellState.Revealed
                                            CellsRevealedTotal += 1
                                    End Select

                                    ' ============ GET ACROSS CLUES ============
                                    ' check if this is a verbal black
                                    If ix = 0 Then
                                        ' first column
                                        If line.Chars(posIndex + 3) <> DELIMITER Then
                                            ' Across starts use offsets of 3 characters: posIndex
                                            ' + 3 is the next cell's entry character and posIndex
                                            ' - 3 is the previous one's.
                                            isnum = True
                                            acrossClues.Add(clueNumber)
                                        End If
                                    Else
                                        ' second to last
                                        If ix <> GridWidth AndAlso _
                                        line.Chars(posIndex - 3) = DELIMITER AndAlso _
                                        ix + 1 <> GridWidth AndAlso _
                                        line.Chars(posIndex + 3) <> DELIMITER Then
                                            ' Outside the first column a start needs '#' on the
                                            ' left, a column other than the last and no '#' on the
                                            ' right.
                                            isnum = True
                                            acrossClues.Add(clueNumber)
                                        End If
                                    End If

                                    ' ============ GET DOWN CLUES ============
                                    ' check if this is a verbal black
                                    If iy = 0 Then
                                        ' first row
                                        If line.Chars(posIndex + (GridWidth * 3)) <> DELIMITER Then
                                            ' GridWidth * 3 characters ahead is the same column
                                            ' one row down; for width 15 that is 45 characters on.
                                            ' In the top row a down entry starts whenever that
                                            ' cell is not '#'.
                                            isnum = True
                                            downClues.Add(clueNumber)
                                        End If
                                    Else
                                        ' second to last
                                        If iy <> GridHeight AndAlso _
                                        line.Chars(posIndex - (GridWidth * 3)) = DELIMITER AndAlso _
                                        iy + 1 <> GridHeight AndAlso _
                                        line.Chars(posIndex + (GridWidth * 3)) <> DELIMITER Then
                                            ' Below the top row a start needs '#' above, a row
                                            ' other than the bottom one and no '#' below.
                                            isnum = True
                                            downClues.Add(clueNumber)
                                        End If
                                    End If

                                End If

                                ' ============ SET NUMBER ============
                                If isnum Then
                                    ' isnum can only be True for open cells, because black cells
                                    ' skip the tests that set it; the number goes on the cell and
                                    ' into NumberTable, pointing at index i.
                                    Cells(i).Number = clueNumber
                                    NumberTable.Add(clueNumber, i)
                                    clueNumber += 1
                                    isnum = False
                                End If

                                ' ============ SET LOCATION VALUES ============
                                ix += 1
                                If ix = GridWidth Then
                                    iy += 1
                                    ix = 0
                                End If
                                ' i counts cells, and the loop stops once i equals the number of
                                ' whole triples in the text; as a post-test loop, its body runs at
                                ' least once.
                                i += 1
                                posIndex += 3
                            Loop While i <> line.Length \ 3

                            ' HasAnswers depends only on the first Blank cell: a non-space answer
                            ' there makes it True.
                            For i = 0 To Cells.Length - 1
                                If Cells(i).CellType = CellType.Blank Then
                                    HasAnswers = (Cells(i).Answer <> " "c)
                                    Exit For
                                End If
                            Next

                        Case "across"
                            ' get clues here
                            clueIndex = 0
                            ' This inner loop consumes the clue elements itself, so the outer loop
                            ' resumes after the closing across tag.
                            While xmlread.Read()
                                If xmlread.NodeType = XmlNodeType.Element Then
                                    If xmlread.LocalName = "clue" Then
                                        ' The first attribute of each clue maps 0, 1 and 2 to
                                        ' Completed, Uncompleted and Wrong.
                                        Select Case xmlread.GetAttribute(0)
                                            Case "0"
                                                curClueState = ClueState.Completed
                                            Case "1"
                                                curClueState = ClueState.Uncompleted
                                            Case "2"
                                                curClueState = ClueState.Wrong

                                        End Select
                                        ' Clue numbers come from acrossClues by position, so the
                                        ' nth clue element gets the nth across start in grid
                                        ' order. Extra clues throw, while fewer clues pass with no
                                        ' count check.
                                        clueObj = New Clue(CInt(acrossClues.Item(clueIndex)), xmlread.ReadString)
                                        clueObj.ClueState = curClueState

                                        clueArray.Add(clueObj)
                                        clueIndex += 1
                                    End If

                                ElseIf xmlread.NodeType = XmlNodeType.EndElement Then
                                    ' Name is the qualified name; without a prefix it equals the
                                    ' local name the element cases match on.
                                    If xmlread.Name = "across" Then Exit While
                                End If
                            End While

                            Dim trimmedarray() As Clue
                            ReDim trimmedarray(clueArray.Count - 1)
                            Array.Copy(clueArray.ToArray, 0, trimmedarray, 0, clueArray.Count)
                            CluesAcross = New Clues(trimmedarray)

                        Case "down"
                            ' get clues here
                            clueIndex = 0
                            While xmlread.Read()
                                If xmlread.NodeType = XmlNodeType.Element Then
                                    If xmlread.LocalName = "clue" Then
                                        Select Case xmlread.GetAttribute(0)
                                            Case "0"
                                                curClueState = ClueState.Completed
                                            Case "1"
                                                curClueState = ClueState.Uncompleted
                                            Case "2"
                                                curClueState = ClueState.Wrong

                                        End Select
                                        ' Down clues repeat the across steps, using downClues and
                                        ' the closing down tag.
                                        clueObj = New Clue(CInt(downClues.Item(clueIndex)), xmlread.ReadString)
                                        clueObj.ClueState = curClueState
                                        downClueArray.Add(clueObj)
                                        clueIndex += 1
                                    End If

                                ElseIf xmlread.NodeType = XmlNodeType.EndElement Then
                                    If xmlread.Name = "down" Then Exit While
                                End If
                            End While

                            ' Copied into a typed Clue() because ArrayList.ToArray returns
                            ' Object().
                            Dim trimmedarray() As Clue
                            ReDim trimmedarray(downClueArray.Count - 1)
                            Array.Copy(downClueArray.ToArray, 0, trimmedarray, 0, downClueArray.Count)
                            CluesDown = New Clues(trimmedarray)

                        Case "notes"
                            Notes = xmlread.ReadString()

                    End Select
                End If
            End While

        Catch ex As Exception
            ' Every exception, XML errors included, lands here; only the version check sets
            ' msgError, so every other failure gets the generic text.
            If msgError <> "" Then
                MsgBox(msgError, CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, MsgBoxStyle), [Const].APP_NAME)
            Else
                MsgBox("Cannot load puzzle file." & vbCrLf & vbCrLf & _
                    "Possible reasons: Not a " & [Const].APP_NAME & " .XPF puzzle file; or file is corrupt.", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, MsgBoxStyle), [Const].APP_NAME)
            End If
            ' GridWidth 0 is the failure marker, and it is set after the message box is closed.
            GridWidth = 0
        End Try

        ' Closed whether or not parsing failed, since the handler does not rethrow.
        xmlread.Close()
    End Sub
End Class
