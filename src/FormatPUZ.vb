''' <summary>
''' Parses a .PUZ byte image from the base class's Load into the inherited grid, clue lists and text
''' fields. Cells are scanned row by row, numbered, and matched with clue text read by
''' GetNextString, which advances a shared cursor by reference. Any exception resets GridWidth to 0,
''' the failure marker that gates the answer check, the optional conversion and the switch of
''' Filename to the xpf extension.
''' </summary>
Public NotInheritable Class FormatPUZ
    Inherits Puzzle

    Private Const PUZ_WIDTH As Integer = 44
    Private Const PUZ_HEIGHT As Integer = 45
    Private Const PUZ_HEADER_SIZE As Integer = 52
    Private Const PUZ_BLANK_CELL As Byte = 46
    Private Const PUZ_EMPTY_CELL As Byte = 45
    Private mData As Byte()

    Public Sub New(ByVal filename As String)
        MyBase.New(filename)
        LoadPUZFile()
    End Sub

    Private Sub LoadPUZFile()
        mData = Load()
        Try
            GridWidth = mData(PUZ_WIDTH)
            GridHeight = mData(PUZ_HEIGHT)

            Dim length As Integer = GridWidth * GridHeight
            ReDim Cells(length - 1)

            ' Two grids of length bytes follow the header, so a 15 by 15 puzzle's title starts at
            ' 52 + 450 = 502.
            Dim pos As Integer = PUZ_HEADER_SIZE + length * 2
            ' A zero byte is an empty string, so only its terminator is skipped.
            If mData(pos) <> 0 Then Title = GetNextString(pos) Else pos += 1
            If mData(pos) <> 0 Then Copyright = GetNextString(pos) Else pos += 1
            If mData(pos) <> 0 Then [Date] = GetNextString(pos) Else pos += 1 ' move past null if needed

            ' Clues must appear in numbering order: cells row by row, across before down at each
            ' numbered cell.
            Dim pDataClues As Integer = pos
            Dim lstAcross As New System.Collections.ArrayList
            Dim lstDown As New System.Collections.ArrayList
            Dim clueNumber As Integer = 1
            Dim isnum As Boolean = False
            Dim x As Integer = 0, y As Integer = 0

            For index As Integer = 0 To length - 1
                If mData(index + PUZ_HEADER_SIZE) <> PUZ_BLANK_CELL Then
                    CellsBlankTotal += 1
                    ' An across word starts at the left edge or after a PUZ_BLANK_CELL, when the
                    ' next cell is not PUZ_BLANK_CELL; down works alike one row up and down.
                    If x = 0 Then
                        If mData(index + PUZ_HEADER_SIZE + 1) <> PUZ_BLANK_CELL Then
                            isnum = True
                            lstAcross.Add(New Clue(clueNumber, GetNextString(pDataClues)))
                        End If
                    ElseIf (x <> GridWidth AndAlso mData(index + PUZ_HEADER_SIZE - 1) = PUZ_BLANK_CELL AndAlso x + 1 <> GridWidth AndAlso mData(index + PUZ_HEADER_SIZE + 1) <> PUZ_BLANK_CELL) Then
                        isnum = True
                        lstAcross.Add(New Clue(clueNumber, GetNextString(pDataClues)))
                    End If

                    If y = 0 Then
                        If mData(index + PUZ_HEADER_SIZE + GridWidth) <> PUZ_BLANK_CELL Then
                            isnum = True
                            lstDown.Add(New Clue(clueNumber, GetNextString(pDataClues)))
                        End If
                    ElseIf (y <> GridHeight AndAlso mData(index + PUZ_HEADER_SIZE - GridWidth) = PUZ_BLANK_CELL AndAlso y + 1 <> GridHeight AndAlso mData(index + PUZ_HEADER_SIZE + GridWidth) <> PUZ_BLANK_CELL) Then
                        isnum = True
                        lstDown.Add(New Clue(clueNumber, GetNextString(pDataClues)))
                    End If
                    If mData(index + PUZ_HEADER_SIZE) <> PUZ_EMPTY_CELL Then
                        Cells(index) = New Cell(" "c) ' cell
                        Cells(index).Answer = Chr(mData(index + PUZ_HEADER_SIZE))
                    Else
                        Cells(index) = New Cell(" "c) ' the puz file does not specify the cell answer
                    End If

                    ' Both clues starting at a cell share its one number; NumberTable maps it to
                    ' the cell index.
                    If isnum Then
                        Cells(index).Number = clueNumber
                        NumberTable.Add(clueNumber, index)
                        clueNumber += 1
                        isnum = False
                    End If
                Else
                    Cells(index) = New Cell()
                End If
                ' Use next Cell
                x += 1
                If x = GridWidth Then ' end of a row -> next row
                    y += 1
                    x = 0
                End If
            Next
            CellsEmptyTotal = CellsBlankTotal

            ' Numbers only rise, so these arrays already have the ascending order Clues searches
            ' on.
            Dim tmpArray(lstAcross.Count - 1) As Clue
            Array.Copy(lstAcross.ToArray, 0, tmpArray, 0, lstAcross.Count)
            CluesAcross = New Clues(tmpArray)

            tmpArray = Nothing
            ReDim tmpArray(lstDown.Count - 1)
            Array.Copy(lstDown.ToArray, 0, tmpArray, 0, lstDown.Count)
            CluesDown = New Clues(tmpArray)

            'Notes 
            If mData(pDataClues) <> 0 Then
                Notes = GetNextString(pDataClues)
                ' Too long a notes text throws, so the catch treats the file as unreadable.
                If Notes.Length > NOTEPAD_MAX_LENGTH Then
                    Throw New Exception()
                End If
            End If

        Catch ex As Exception
            GridWidth = 0
            MsgBox("Cannot load puzzle file." & vbNewLine & vbNewLine _
                   & "Possible reasons: Not a Across Lite .PUZ puzzle file; or file is corrupt.", MsgBoxStyle.Exclamation, [Const].APP_NAME)
        End Try

        If GridWidth <> 0 Then
            'Answer key
            For i As Integer = 0 To Cells.Length - 1
                ' Only the first CellType.Blank cell decides: a space answer there means no answer
                ' key.
                If Cells(i).CellType = CellType.Blank Then
                    HasAnswers = Cells(i).Answer <> " "c
                    Exit For
                End If
            Next

            If BFR = 888 AndAlso GameOptions.DeleteAfterConversion Then
                Save()
                Try : System.IO.File.Delete(Filename)
                Catch ex As Exception
                End Try
            End If

            Dim fi As New IO.FileInfo(Filename)
            Dim extension As String = fi.Extension
            ' For grid.puz the extension .puz has length 4, so the first 5 characters, grid., get
            ' xpf appended.
            Filename = Filename.Substring(0, Filename.Length - extension.Length + 1) & "xpf"
        End If
        mData = Nothing
    End Sub

    ''' <summary>
    ''' Appends bytes up to end_of_string, leaving pos just past it; the first byte is taken before
    ''' any test.
    ''' </summary>
    Private Function GetNextString(ByRef pos As Integer, Optional ByVal end_of_string As Byte = 0) As String
        Dim s As New System.Text.StringBuilder()
        Do
            s.Append(Chr(mData(pos)))
            pos += 1
        Loop Until (mData(pos) = end_of_string)
        pos += 1
        Return s.ToString()
    End Function
End Class
