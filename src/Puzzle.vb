' Implements a scrollable, zoomable crossword grid control. Derived classes supply the grid size,
' the Cells array, the NumberTable and the clue lists through the protected properties, and Load
' returns the raw file bytes for them to parse. Every cell is drawn once onto an off-screen
' bitmap, and OnPaint copies the visible part through the current scroll offsets. Mouse and
' keyboard input move a selected cell and a highlighted word; the word is marked only by its
' cells' BackColor, with the original colours saved in highlightedColors and put back by
' ResetSelectedCells. Typing, clearing, checking and revealing all go through InsertLetter, which
' keeps the correct and empty counters in step, while CheckIfClueIsCompleted updates clue states
' and CheckIfCompleted raises OnCompleted once the correct count reaches the blank total. Save
' writes the progress as XML with three characters per cell.
Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' MustInherit, so a derived class must set GridWidth, GridHeight, Cells, NumberTable and the clue
''' lists before the first OnResize builds the bitmap; OnResize and DrawGrid both return at once
''' while GridWidth is 0.
''' </summary>
Public MustInherit Class Puzzle
    Inherits Control

#Region "Constants"
    ''' <summary>
    ''' The Notes setter truncates longer text to this many characters.
    ''' </summary>
    Public Const NOTEPAD_MAX_LENGTH As Integer = 1024
    ''' <summary>
    ''' Size of highlightedColors, so a highlighted word may span at most 30 cells.
    ''' </summary>
    Private Const GRID_MAX_LENGTH As Int32 = 30
#End Region

#Region "Private constant variables"
    ''' <summary>
    ''' Fills both the off-screen grid in DrawGrid and the back buffer in OnPaint, so any area
    ''' outside the cells shows this colour.
    ''' </summary>
    Private ReadOnly GRID_BACKCOLOR As Color = Color.LightGray
#End Region

#Region "Private fields"
    ''' <summary>
    ''' Set through HasAnswers; while it is False every Can function returns False.
    ''' </summary>
    Private _hasAnswers As Boolean

    'Grid Elements
    Private MemoryBitmap As Bitmap
    ''' <summary>
    ''' g draws onto MemoryBitmap; it is created together with the bitmap in OnResize and disposed
    ''' together with it in Zoom and Dispose.
    ''' </summary>
    Private g As Graphics
    Private gridPen As Pen = New Pen(Color.Black)
    Private blackBrush As SolidBrush = New SolidBrush(Color.Black)
    Private whiteBrush As SolidBrush = New SolidBrush(Color.White)
    ''' <summary>
    ''' numberBrush and letterBrush are recreated by each DrawGrid from the current GameOptions
    ''' colours, so a colour change takes effect on the next full redraw; DrawCell reuses whatever
    ''' the last DrawGrid made.
    ''' </summary>
    Private numberBrush As SolidBrush
    Private _letterFont As Font ' Changes size depending upon zoom level
    Private _letterOffsetY As Int32 ' ""  ""

    'Grid Internal Variables
    Private _cellSize As Int32
    ''' <summary>
    ''' Saved background colours of the highlighted word, in the order DoHighlightCells visits its
    ''' cells; ResetSelectedCells puts them back in that same order.
    ''' </summary>
    Private highlightedColors(GRID_MAX_LENGTH - 1) As Color
    ''' <summary>
    ''' Whether typed letters are in pen (True) or pencil; copied onto each cell as it is typed or
    ''' cleared with Back.
    ''' </summary>
    Private usePen As Boolean = True
    ''' <summary>
    ''' Side length in pixels of the corner triangle that marks revealed and checked cells; set per
    ''' zoom level.
    ''' </summary>
    Private triangleSize As Int32

    'Grid Controls
    Private panelControl As Panel = New Panel
    ''' <summary>
    ''' Index into _cells (row * gridW + column) of the cell that receives typed letters.
    ''' </summary>
    Private _selectedCell As Int32
    ''' <summary>
    ''' Direction of the highlighted word; it flips in ChangeDirection, mouse clicks and arrow keys.
    ''' </summary>
    Private HighlightAcross As Boolean = True
    ''' <summary>
    ''' Clue number of the highlighted word and the key into _numberTable for its first cell;
    ''' HighLightClueCells skips restoring colours while it is 0.
    ''' </summary>
    Private HighlightClueNo As Int32
    ''' <summary>
    ''' Scroll position in whole cells: the first column and row shown. The scroll bar handlers keep
    ''' these equal to hsb.Value and vsb.Value.
    ''' </summary>
    Private offsetCellX As Int32
    Private offsetCellY As Int32
    ''' <summary>
    ''' Pixel margin that centres the grid when it is smaller than the control; it is 0 on an axis
    ''' that scrolls.
    ''' </summary>
    Private offsetPixelX As Int32
    Private offsetPixelY As Int32
    ''' <summary>
    ''' Whether each scroll bar may be shown at all; OnResize shows a bar only when its flag is set
    ''' and the grid overflows on that axis.
    ''' </summary>
    Private horizSb As Boolean = True
    Private vertiSb As Boolean = True

    ''' <summary>
    ''' WithEvents so the ValueChanged handlers keep offsetCellX and offsetCellY in step whenever
    ''' the bars move, by the user or by code.
    ''' </summary>
    Private WithEvents vsb As VScrollBar = New VScrollBar
    Private WithEvents hsb As HScrollBar = New HScrollBar
    ''' <summary>
    ''' Path read by Load and written by Save(); Save(filename) replaces it.
    ''' </summary>
    Private _filename As String

    'Grid Data
    Private _cells() As Cell
    ''' <summary>
    ''' Rows and columns that fit on screen, rounded up so a partly visible cell counts; set in
    ''' OnResize and used by dragging and EnsureViewable.
    ''' </summary>
    Private vertical_cells_displayed As Int32
    Private horizontal_cells_displayed As Int32
    Private _numberFont As Font
    Private _numberFontLocation As Point
    ''' <summary>
    ''' Maps each clue number to the index of its word's first cell; every walk over a word, in
    ''' either direction, starts from this entry.
    ''' </summary>
    Private _numberTable As Hashtable = New Hashtable
    ''' <summary>
    ''' State of the current mouse press from OnMouseDown until OnMouseUp. ClickDrag is a Structure,
    ''' and its properties are set directly on this field so the changes stick.
    ''' </summary>
    Private press As ClickDrag
    ''' <summary>
    ''' Count of letter cells; the puzzle is finished when _cellsCorrectTotal reaches it.
    ''' </summary>
    Private _cellsBlankTotal As Int32
    ''' <summary>
    ''' Count of letter cells holding a space; InsertLetter adds one when a cell is emptied and
    ''' takes one when it is filled.
    ''' </summary>
    Private _cellsEmptyTotal As Int32
    ''' <summary>
    ''' Count of cells whose letter matches the answer, or that hold any letter when the cell has no
    ''' answer; kept by InsertLetter.
    ''' </summary>
    Private _cellsCorrectTotal As Int32
    ''' <summary>
    ''' Count of cells marked Wrong at least once by CheckAll or CheckLetter; a cell that is already
    ''' Wrong or Checked is not counted again.
    ''' </summary>
    Private _cellsCheckedTotal As Int32
    ''' <summary>
    ''' Count of cells filled in by RevealLetter or RevealCompleteSolution.
    ''' </summary>
    Private _cellsRevealedTotal As Int32
    ''' <summary>
    ''' Once True, OnKeyPress inserts no more letters and CheckIfCompleted raises no further
    ''' OnCompleted until Clear resets it.
    ''' </summary>
    Private finished As Boolean ' True if current grid is completed

    'Game Fields
    Private gridW As Int32
    ''' <summary>
    ''' gridW and gridH are the grid size in cells; _cells holds gridW * gridH entries, row by row.
    ''' </summary>
    Private gridH As Int32
    Private puzzleAuthor As String
    Private puzzleDate As String
    Private puzzleTitle As String
    Private puzzleCopyright As String
    Private puzzleEmail As String
    Private puzzleURL As String
    ''' <summary>
    ''' Clue lists looked up by clue number through GetClue; their ClueState is what the
    ''' RefreshClueListView event reports a change in.
    ''' </summary>
    Private _cluesAcross As Clues
    Private _cluesDown As Clues

    'Game options
    Private puzzleNotes As String

    Private letterBrush As SolidBrush ' Changes according to colour of pen
    ''' <summary>
    ''' Three corner points reused for every triangle marker; they are refilled before each
    ''' FillPolygon call.
    ''' </summary>
    Private markOffsetXY(2) As Point
#End Region

#Region "Events"
    ''' <summary>
    ''' Raised with the direction whose clue states changed, True for across and False for down.
    ''' </summary>
    Public Event RefreshClueListView(ByVal directionAcross As Boolean)
    ''' <summary>
    ''' Raised at most once per finished state, from CheckIfCompleted.
    ''' </summary>
    Public Event OnCompleted()
    ''' <summary>
    ''' Raised on Ctrl+Q.
    ''' </summary>
    Public Event Close()
    ''' <summary>
    ''' Raised with the clue number and direction whenever the highlighted word changes by mouse or
    ''' keyboard, and after Back.
    ''' </summary>
    Public Event NewClue(ByVal clueNo As Integer, ByVal across As Boolean)
#End Region

    ''' <summary>
    ''' Only stores the filename and builds the child controls; no file is read here, and layout
    ''' waits until GridWidth is set.
    ''' </summary>
    Public Sub New(ByVal filename As String)
        MyBase.New()
        Me._filename = filename

        ' Scroll bars
        vsb.Parent = Me
        hsb.Parent = Me
        ' Runs before anything is laid out so that _cellSize, the marker size and the fonts exist
        ' before the first OnResize.
        Me.SetGridData()

        ' Panel
        panelControl.Parent = Me
        ' The panel fills the corner square between the two scroll bars, so it is one bar's width
        ' by the other's height; OnResize shows it only when both bars show.
        panelControl.Size = New Size(vsb.Width, hsb.Height)
        panelControl.BackColor = SystemColors.ScrollBar
        panelControl.Visible = False
    End Sub

    ''' <summary>
    ''' Reads the whole file at _filename into a byte array sized from the file length;
    ''' FileMode.Open throws if the file does not exist.
    ''' </summary>
    Protected Function Load() As Byte()
        Dim fs As FileStream
        Dim reader As BinaryReader
        Dim fi As FileInfo
        Dim data() As Byte

        ' Open file to load current grid
        fs = New FileStream(Me._filename, FileMode.Open)
        reader = New BinaryReader(fs)

        ' Read all bytes and load in to array
        fi = New FileInfo(Me._filename)
        ' Convert.ToInt32 throws OverflowException for a file larger than Int32.MaxValue bytes; an
        ' empty file gives a zero-length array.
        ReDim data(Convert.ToInt32(fi.Length) - 1)

        ' Load entire puzzle file into memory
        reader.Read(data, 0, data.Length)

        reader.Close()
        fs.Close()

        Return data
    End Function

#Region "Object Properties (accessor methods)"
    ''' <summary>
    ''' Setting the grid size does not redraw; OnResize must run afterwards to lay out and build the
    ''' bitmap.
    ''' </summary>
    Protected Property GridWidth() As Int32
        Get
            Return gridW
        End Get
        Set(ByVal Value As Int32)
            gridW = Value
        End Set
    End Property

    Protected Property GridHeight() As Int32
        Get
            Return gridH
        End Get
        Set(ByVal Value As Int32)
            gridH = Value
        End Set
    End Property

    Public Property Title() As String
        Get
            Return puzzleTitle
        End Get
        Set(ByVal Value As String)
            puzzleTitle = Value
        End Set
    End Property

    Public Property [Date]() As String
        Get
            Return puzzleDate
        End Get
        Set(ByVal Value As String)
            puzzleDate = Value
        End Set
    End Property

    Public Property Author() As String
        Get
            Return puzzleAuthor
        End Get
        Set(ByVal Value As String)
            puzzleAuthor = Value
        End Set
    End Property

    Public Property Copyright() As String
        Get
            Return puzzleCopyright
        End Get
        Set(ByVal Value As String)
            puzzleCopyright = Value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return puzzleEmail
        End Get
        Set(ByVal Value As String)
            puzzleEmail = Value
        End Set
    End Property

    Public Property URL() As String
        Get
            Return puzzleURL
        End Get
        Set(ByVal Value As String)
            puzzleURL = Value
        End Set
    End Property

    Friend Property CluesAcross() As Clues
        Get
            Return _cluesAcross
        End Get
        Set(ByVal Value As Clues)
            _cluesAcross = Value
        End Set
    End Property

    Friend Property CluesDown() As Clues
        Get
            Return _cluesDown
        End Get
        Set(ByVal Value As Clues)
            _cluesDown = Value
        End Set
    End Property

    Public Property Notes() As String
        Get
            Return puzzleNotes
        End Get
        Set(ByVal Value As String)
            puzzleNotes = Value
            ' Longer text is cut, e.g. 1500 characters keep the first 1024.
            If puzzleNotes.Length > Puzzle.NOTEPAD_MAX_LENGTH Then
                puzzleNotes = puzzleNotes.Substring(0, Puzzle.NOTEPAD_MAX_LENGTH)
            End If
        End Set
    End Property

    Public Property Filename() As String
        Get
            Return _filename
        End Get
        Set(ByVal Value As String)
            _filename = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting either scroll bar flag re-runs the layout through OnResize(Nothing), which decides
    ''' the bar's final visibility from the grid and control sizes.
    ''' </summary>
    Public Property HorizontalScrollBar() As Boolean
        Get
            Return horizSb
        End Get
        Set(ByVal Value As Boolean)
            horizSb = Value
            hsb.Visible = horizSb
            Me.OnResize(Nothing)
        End Set
    End Property

    Public Property VerticalScrollBar() As Boolean
        Get
            Return vertiSb
        End Get
        Set(ByVal Value As Boolean)
            vertiSb = Value
            vsb.Visible = vertiSb
            Me.OnResize(Nothing)
        End Set
    End Property
#End Region

    '''<summary>
    '''Whenever the puzzle is resized, the visible portion of the grid needs 
    '''re-calculating as does the number of vertical and horizontal cells 
    '''that can be viewed.
    '''</summary>
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' No layout is done until a grid has been loaded.
        If GridWidth = 0 Then Exit Sub

        ' The bitmap is one cell wider and taller than the grid and at least the control size,
        ' e.g. 15 columns of 24 pixels give 384, raised to 400 in a 400-pixel-wide control.
        Dim gridPixelW As Int32 = _cellSize * (gridW + 1)
        Dim gridPixelH As Int32 = _cellSize * (gridH + 1)

        ' Make sure board takes up entire screen
        If gridPixelW < Me.Width Then
            gridPixelW = Me.Width
        End If

        If gridPixelH < Me.Height Then
            gridPixelH = Me.Height
        End If

        Dim showHsb As Boolean = False
        Dim showVsb As Boolean = False

        offsetPixelX = 0
        offsetPixelY = 0
        ' Scroll bar values are the first visible column and row. With Maximum at the last index
        ' and LargeChange at the visible count, the bar stops when the last cells come into view.
        hsb.Maximum = gridW - 1
        vsb.Maximum = gridH - 1

        ' Convert.ToInt16 turns True into 1 (CInt would give -1). Each "size *
        ' Convert.ToInt16(flag)" term therefore subtracts a scroll bar only when that bar will be
        ' shown. showVsb is still False here, so the first width test ignores the vertical bar.
        If GridWidth * _cellSize > Me.Width - vsb.Width * Convert.ToInt16(showVsb) Then
            If horizSb = True Then showHsb = True

            ' Showing the horizontal bar takes height away, so the height test runs after it and
            ' may add the vertical bar as well.
            If GridHeight * _cellSize > Me.Height - hsb.Height * Convert.ToInt16(showHsb) Then
                If vertiSb = True Then showVsb = True
            Else
                ' The grid fits vertically, so it is centred in the height left above any
                ' horizontal bar, e.g. height 300, 10 rows of 24 and a 16-pixel bar give (300 -
                ' 240 - 16) \ 2 = 22.
                offsetPixelY = (Me.Height - (gridH * _cellSize) - (hsb.Height) * (Convert.ToInt16(showHsb))) \ 2
            End If
        ElseIf GridHeight * _cellSize > Me.Height - vsb.Height * Convert.ToInt16(showVsb) Then
            ' The width fits, but if the height overflows the vertical bar narrows the width, so
            ' the width is tested again.
            If vertiSb = True Then showVsb = True

            If GridWidth * _cellSize > Me.Width - vsb.Width * Convert.ToInt16(showVsb) Then
                If horizSb = True Then showHsb = True
            Else
                offsetPixelX = (Me.Width - (gridW * _cellSize) - (vsb.Width * Convert.ToInt16(showVsb))) \ 2
            End If
        Else
            ' Both axes fit, so the grid is centred on both, e.g. width 400 and 15 columns of 24
            ' give (400 - 360) \ 2 = 20.
            offsetPixelX = (Me.Width - (gridW * _cellSize)) \ 2
            offsetPixelY = (Me.Height - (gridH * _cellSize)) \ 2
        End If

        ' Resize
        If showVsb = True Then
            ' The vertical bar stops above the horizontal bar when both show, leaving the corner
            ' square for panelControl.
            vsb.Bounds = New Rectangle(Me.Width - vsb.Width, 0, vsb.Width, Me.Height - hsb.Height * Convert.ToInt16(showHsb))
            ' LargeChange is the number of whole cells the bar spans, e.g. 300 \ 24 = 12.
            vsb.LargeChange = vsb.Height \ _cellSize
        End If

        If showHsb = True Then
            hsb.Bounds = New Rectangle(0, Me.Height - hsb.Height, Me.Width - vsb.Width * Convert.ToInt16(showVsb), hsb.Height)
            hsb.LargeChange = hsb.Width \ _cellSize
        End If

        ' Reposition grid relative to windows size
        vertical_cells_displayed = CType(Math.Ceiling((Me.Height - hsb.Height * Convert.ToInt16(showHsb)) / _cellSize), Int32)
        horizontal_cells_displayed = CType(Math.Ceiling((Me.Width - vsb.Width * Convert.ToInt16(showVsb)) / _cellSize), Int32)

        ' When the grid is shorter than the view the offset resets. Otherwise it is pulled back so
        ' the view does not run past the last row, e.g. gridH 15, 13 rows shown and offset 5 give
        ' 15 - 13 + 1 = 3, copied to vsb.
        If vertical_cells_displayed > gridH Then
            offsetCellY = 0
        ElseIf offsetCellY + vertical_cells_displayed > gridH Then
            offsetCellY = gridH - vertical_cells_displayed + 1
            vsb.Value = offsetCellY
        End If

        If horizontal_cells_displayed > gridW Then
            offsetCellX = 0
        ElseIf offsetCellX + horizontal_cells_displayed > gridW Then
            offsetCellX = gridW - horizontal_cells_displayed + 1
            hsb.Value = offsetCellX
        End If

        ' The corner panel shows only when both bars show, and is hidden again otherwise.
        If showVsb = True AndAlso showHsb <> False Then
            panelControl.Location = New Point(Me.Width - panelControl.Width, Me.Height - panelControl.Height)
            panelControl.Visible = True
        ElseIf panelControl.Visible = True Then
            panelControl.Visible = False
        End If

        ' Show or hide scroll bars
        vsb.Visible = showVsb
        hsb.Visible = showHsb

        ' MemoryBitmap that holds the image
        If Me.MemoryBitmap Is Nothing Then
            ' Creates Bitmap that holds the whole grid
            Me.MemoryBitmap = New Bitmap(gridPixelW, gridPixelH)

            ' Creates a Graphics from the memory Bitmap
            g = Graphics.FromImage(Me.MemoryBitmap)

            ' Draws grid number and letters onto memory bmp
            Me.DrawGrid()
        Else
            ' An existing bitmap keeps its first size and is only repainted; only Zoom, by setting
            ' MemoryBitmap to Nothing, makes this method build and draw a new one.
            Invalidate()
        End If
    End Sub
#Region "private"
    '''<summary>
    '''Draws the contents of the grid not the background
    '''</summary>
    Private Sub DrawGrid()
        ' Returns while no grid is loaded; otherwise it needs g, which OnResize creates with
        ' MemoryBitmap before the first call.
        If GridWidth = 0 Then Exit Sub

        ' Clear whole grid
        g.Clear(GRID_BACKCOLOR)

        ' Dispose pen
        If Not Me.letterBrush Is Nothing Then
            Me.letterBrush.Dispose()
        End If

        ' Recreate pen (black/blue) depending upon setting
        letterBrush = New SolidBrush(Common.GameOptions.PenColor)

        ' Dispose number
        If Not Me.numberBrush Is Nothing Then
            Me.numberBrush.Dispose()
        End If

        ' Recreate number
        numberBrush = New SolidBrush(Common.GameOptions.NumbersColor)

        Dim bgBrush As SolidBrush
        Dim i As Int32
        Dim tempBrush As SolidBrush
        Dim x As Int32
        Dim y As Int32

        Dim pos_x As Int32
        Dim pos_y As Int32
        Dim pencilBrush As SolidBrush

        ' Cells are stored row by row, so cell (x, y) is _cells(x + y * gridW).
        For y = 0 To gridH - 1

            For x = 0 To gridW - 1

                ' E.g. gridW 15, x 3 and y 2 give index 33.
                Dim currentCell As Cell = _cells(x + y * gridW)

                ' Cell position in pixels
                If x = 0 Then
                    ' Both branches give x * _cellSize, e.g. x = 3 at size 24 gives 24 + 2 * 24 =
                    ' 72. DrawRectangle outlines are _cellSize + 1 pixels wide, so neighbouring
                    ' cells share a border line.
                    pos_x = x * _cellSize
                Else
                    pos_x = _cellSize + (x - 1) * _cellSize
                End If

                If y = 0 Then
                    pos_y = y * _cellSize
                Else
                    pos_y = _cellSize + (y - 1) * _cellSize
                End If

                ' Draw cell
                Select Case currentCell.CellType

                    ' Black squares are filled one pixel larger so they also cover the shared
                    ' border line.
                    Case Common.CellType.Black
                        ' Draw black square
                        g.FillRectangle(blackBrush, pos_x, pos_y, _cellSize + 1, _cellSize + 1)

                    ' Letter cells are drawn in layers: background colour (which carries any
                    ' highlight), border, clue number in the top-left corner, letter, then the
                    ' state marker.
                    Case Common.CellType.Blank

                        ' Draw blank cell
                        ' Draw background
                        bgBrush = New SolidBrush(currentCell.BackColor)
                        g.FillRectangle(bgBrush, pos_x, pos_y, _cellSize, _cellSize)
                        bgBrush.Dispose()

                        ' Draw border
                        g.DrawRectangle(gridPen, pos_x, pos_y, _cellSize, _cellSize)

                        ' Draw number
                        If currentCell.Number <> 0 Then
                            g.DrawString(currentCell.Number.ToString, _numberFont, numberBrush, pos_x + 2, pos_y)
                        End If

                        ' Draw letter
                        If currentCell.Letter <> " "c Then
                            ' The letter is centred by its measured width and shifted 2 pixels
                            ' right, e.g. size 24 and width 14 give pos_x + 5 + 2.
                            i = g.MeasureString(currentCell.Letter, _letterFont).ToSize.Width
                            ' Pen letters use letterBrush; pencil letters use a PencilColor brush
                            ' made and disposed for each cell.
                            If currentCell.Pen = True Then
                                g.DrawString(currentCell.Letter, _letterFont, letterBrush, pos_x + (_cellSize - i) \ 2 + 2, pos_y + _letterOffsetY)
                            Else
                                pencilBrush = New SolidBrush(Common.GameOptions.PencilColor)

                                g.DrawString(currentCell.Letter, _letterFont, pencilBrush, pos_x + (_cellSize - i) \ 2 + 2, pos_y + _letterOffsetY)

                                pencilBrush.Dispose()
                            End If
                        End If

                        ' Add checked, wrong or solved markers if enabled
                        Select Case currentCell.CellState

                            Case Common.CellState.None
                                ' None

                            Case Common.CellState.Revealed
                                ' Revealed cells get a red triangle in the top-right corner; at
                                ' size 24 with triangleSize 8 at (0,0) its points are (24,1),
                                ' (16,1) and (24,9).
                                tempBrush = New SolidBrush(Color.Red)

                                Me.markOffsetXY(0) = New Point(pos_x + _cellSize, pos_y + 1)
                                Me.markOffsetXY(1) = New Point(pos_x + _cellSize - triangleSize, pos_y + 1)
                                Me.markOffsetXY(2) = New Point(pos_x + _cellSize, pos_y + triangleSize + 1)

                                g.FillPolygon(tempBrush, markOffsetXY)

                                tempBrush.Dispose()
                            ' Checked cells get the same triangle in black.
                            Case Common.CellState.Checked
                                tempBrush = New SolidBrush(Color.Black)

                                Me.markOffsetXY(0) = New Point(pos_x + _cellSize, pos_y + 1)
                                Me.markOffsetXY(1) = New Point(pos_x + _cellSize - triangleSize, pos_y + 1)
                                Me.markOffsetXY(2) = New Point(pos_x + _cellSize, pos_y + triangleSize + 1)

                                g.FillPolygon(tempBrush, markOffsetXY)

                                tempBrush.Dispose()

                            Case Common.CellState.Wrong
                                ' Draw multiplication sign
                                g.DrawLine(gridPen, pos_x, pos_y, pos_x + _cellSize, pos_y + _cellSize)
                                g.DrawLine(gridPen, pos_x + _cellSize, pos_y, pos_x, pos_y + _cellSize)

                        End Select

                    Case Common.CellType.Empty
                        ' Do nothing
                End Select

            Next

        Next

        ' Make sure horizontal scroll bar position is correct
        If Me.offsetCellX <> hsb.Value Then hsb.Value = offsetCellX

        ' Make sure vertical scroll bar position is correct
        If Me.offsetCellY <> vsb.Value Then vsb.Value = offsetCellY

        ' Redraws control with WM_PAINT
        Invalidate()
    End Sub

    ''' <summary>
    ''' Converts a flat index to column and row, e.g. index 37 with gridW 15 gives column 7 and row
    ''' 2.
    ''' </summary>
    Protected Sub DrawCell(ByVal index As Int32)
        DrawCell(index Mod gridW, index \ gridW)
    End Sub

    ''' <summary>
    ''' Redraws one cell into MemoryBitmap only, the same way as one pass of DrawGrid, using the
    ''' brushes left by the last DrawGrid; callers repaint the control. x and y are reused as pixel
    ''' positions once the index is taken.
    ''' </summary>
    Private Sub DrawCell(ByVal x As Int32, ByVal y As Int32)
        Dim num As Int32 = x + y * gridW
        Dim bgBrush As SolidBrush
        Dim i As Int32
        Dim tempBrush As SolidBrush

        Dim currentCell As Cell = _cells(num)

        If x = 0 Then
            x = x * _cellSize
        Else
            x = _cellSize + (x - 1) * _cellSize
        End If

        If y = 0 Then
            y = y * _cellSize
        Else
            y = _cellSize + (y - 1) * _cellSize
        End If

        Select Case currentCell.CellType

            Case Common.CellType.Black
                g.FillRectangle(blackBrush, x, y, _cellSize + 1, _cellSize + 1)

            Case Common.CellType.Blank

                ' Draw background
                bgBrush = New SolidBrush(currentCell.BackColor)
                g.FillRectangle(bgBrush, x, y, _cellSize, _cellSize)
                bgBrush.Dispose()

                ' Draw border
                g.DrawRectangle(gridPen, x, y, _cellSize, _cellSize)

                ' Draw number
                If currentCell.Number <> 0 Then
                    g.DrawString(currentCell.Number.ToString, _numberFont, numberBrush, x + 2, y)
                End If

                ' Draw letter
                If currentCell.Letter <> " "c Then
                    i = g.MeasureString(currentCell.Letter, _letterFont).ToSize.Width
                    If currentCell.Pen = True Then
                        g.DrawString(currentCell.Letter, _letterFont, letterBrush, x + (_cellSize - i) \ 2 + 2, y + _letterOffsetY)
                    Else
                        tempBrush = New SolidBrush(Common.GameOptions.PencilColor)

                        g.DrawString(currentCell.Letter, _letterFont, tempBrush, x + (_cellSize - i) \ 2 + 2, y + _letterOffsetY)

                        tempBrush.Dispose()
                    End If
                End If

                ' Add checked, wrong or solved markers if enabled
                Select Case currentCell.CellState
                    Case Common.CellState.None
                        ' None

                    Case Common.CellState.Revealed
                        tempBrush = New SolidBrush(Color.Red)

                        Me.markOffsetXY(0) = New Point(x + _cellSize, y + 1)
                        Me.markOffsetXY(1) = New Point(x + _cellSize - triangleSize, y + 1)
                        Me.markOffsetXY(2) = New Point(x + _cellSize, y + triangleSize + 1)

                        g.FillPolygon(tempBrush, markOffsetXY)

                        tempBrush.Dispose()
                    Case Common.CellState.Checked
                        tempBrush = New SolidBrush(Color.Black)

                        Me.markOffsetXY(0) = New Point(x + _cellSize, y + 1)
                        Me.markOffsetXY(1) = New Point(x + _cellSize - triangleSize, y + 1)
                        Me.markOffsetXY(2) = New Point(x + _cellSize, y + triangleSize + 1)

                        g.FillPolygon(tempBrush, markOffsetXY)

                        tempBrush.Dispose()

                    Case Common.CellState.Wrong
                        g.DrawLine(gridPen, x, y, x + _cellSize, y + _cellSize)
                        g.DrawLine(gridPen, x + _cellSize, y, x, y + _cellSize)
                End Select
            Case Common.CellType.Empty
                ' Do nothing
        End Select
    End Sub

#End Region

#Region "protected override"
    ''' <summary>
    '''Using buffers to draw is very quick, but in order to afford this benefit, we have 
    '''to handle the painting of the background environment ourselves.  In this way, when 
    '''our system window clears the client area with the background color of the application, 
    '''we bypass that by not calling base.OnPaintBackground(e).
    '''</summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
    End Sub

    ''' <summary>
    '''Use the OnPaint event to draw the memory context to the graphic.
    '''We have to create the back buffer populating it with the background
    '''</summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Create buffer Bitmap
        Dim bmpBuffer As Bitmap = New Bitmap(Me.Width, Me.Height)

        ' Creates a Graphics from the buffer bmp
        Dim gBuffered As Graphics = Graphics.FromImage(bmpBuffer)

        ' Clears area with the background color
        gBuffered.Clear(GRID_BACKCOLOR)

        ' Draws the selected portion of bmp onto the Graphics (Control)
        gBuffered.DrawImage(MemoryBitmap, offsetPixelX, offsetPixelY, New Rectangle(offsetCellX * _cellSize, offsetCellY * _cellSize, Me.Width, Me.Height), GraphicsUnit.Pixel)

        ' draw image to screen
        e.Graphics.DrawImage(bmpBuffer, 0, 0)

        ' A buffer is made and released on every paint. The copy starts at offsetCellX * _cellSize
        ' in MemoryBitmap, e.g. column 3 at size 24 reads from pixel 72, and lands offsetPixelX
        ' from the control's left edge.
        bmpBuffer.Dispose()
        gBuffered.Dispose()
    End Sub

    ''' <summary>
    ''' The array every cell index in this class refers to; it must hold gridW * gridH cells in row
    ''' order.
    ''' </summary>
    Protected Property Cells() As Cell()
        Get
            Return _cells
        End Get
        Set(ByVal Value As Cell())
            _cells = Value
        End Set
    End Property

    ''' <summary>
    ''' letterBrush, numberBrush and g exist only once MemoryBitmap has been created, so they are
    ''' disposed under the same test.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        If Not MemoryBitmap Is Nothing Then
            MemoryBitmap.Dispose()
            g.Dispose()
            letterBrush.Dispose()
            numberBrush.Dispose()
        End If

        gridPen.Dispose()
        blackBrush.Dispose()
    End Sub
#End Region

#Region "selection"
    ''' <summary>
    ''' The check skips a repaint when the value is unchanged, e.g. when DrawGrid or OnResize set
    ''' the bar to the offset they already hold.
    ''' </summary>
    Private Sub vsb_ValueChanged(ByVal Sender As Object, ByVal e As EventArgs) Handles vsb.ValueChanged
        If Me.offsetCellY <> vsb.Value Then
            Me.offsetCellY = vsb.Value
            Invalidate()
        End If
    End Sub

    Private Sub hsb_ValueChanged(ByVal Sender As Object, ByVal e As EventArgs) Handles hsb.ValueChanged
        If Me.offsetCellX <> hsb.Value Then
            Me.offsetCellX = hsb.Value
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Selects the first cell of clueNo's word in the given direction, highlights the word and
    ''' scrolls it into view.
    ''' </summary>
    Public Sub HighLightClueCells(ByVal clueNo As Int32, ByVal across As Boolean)
        ' Must run before HighlightAcross and _selectedCell change, since ResetSelectedCells walks
        ' the old word in the old direction.
        If Me.HighlightClueNo <> 0 Then Me.ResetSelectedCells()

        Me.HighlightAcross = across
        Me._selectedCell = DirectCast(Me._numberTable(clueNo), Int32)
        Me.DoHighlightCells(clueNo)

        EnsureViewable()
    End Sub

    ''' <summary>
    ''' Walks the word from its first cell, saving each cell's colour into highlightedColors and
    ''' painting it: the selected cell in the letter highlight, white cells in the word highlight
    ''' and other colours in the darker word highlight.
    ''' </summary>
    Private Sub DoHighlightCells(ByVal clueNumber As Int32)
        ' Every caller that highlights a word therefore also changes the current clue.
        Me.HighlightClueNo = clueNumber
        Dim cellNo As Int32 = DirectCast(Me._numberTable(clueNumber), Int32)

        Dim i As Int32 = 0

        ' set current word's colors
        If Me.HighlightAcross = True Then
            Do
                Me.highlightedColors(i) = _cells(cellNo).BackColor
                i = i + 1

                If cellNo = Me._selectedCell Then
                    _cells(cellNo).BackColor = Common.GameOptions.CurrentLetterHighlight
                Else
                    ' Colours are compared by ToArgb, so a named colour and an unnamed one with
                    ' the same ARGB value match.
                    If _cells(cellNo).BackColor.ToArgb = Color.White.ToArgb Then
                        _cells(cellNo).BackColor = Common.GameOptions.CurrentWordHighlight
                    Else
                        _cells(cellNo).BackColor = Common.GameOptions.CurrentWordHighlightDark
                    End If
                End If

                ' Each cell is redrawn into MemoryBitmap as soon as its colour changes.
                Me.DrawCell(cellNo Mod Me.gridW, cellNo \ Me.gridW)

                ' cellNo Mod gridW = 0 means the walk has crossed into the next row, e.g. with
                ' gridW 15 the step from 14 to 15 ends a word that reaches the right edge.
                cellNo = cellNo + 1
            Loop While cellNo Mod Me.gridW <> 0 AndAlso Me._cells(cellNo).CellType > Common.CellType.Black
        Else
            Do
                Me.highlightedColors(i) = _cells(cellNo).BackColor
                i = i + 1

                If cellNo = Me._selectedCell Then
                    _cells(cellNo).BackColor = Common.GameOptions.CurrentLetterHighlight
                Else
                    If _cells(cellNo).BackColor.ToArgb = Color.White.ToArgb Then
                        _cells(cellNo).BackColor = Common.GameOptions.CurrentWordHighlight
                    Else
                        _cells(cellNo).BackColor = Common.GameOptions.CurrentWordHighlightDark
                    End If
                End If

                Me.DrawCell(cellNo Mod Me.gridW, cellNo \ Me.gridW)

                ' For down words the test cellNo < _cells.Length ends the walk below the last row
                ' before the array is indexed.
                cellNo = cellNo + Me.gridW
            Loop While cellNo < _cells.Length AndAlso Me._cells(cellNo).CellType > Common.CellType.Black
        End If
    End Sub

    Protected Property NumberTable() As Hashtable
        Get
            Return Me._numberTable
        End Get
        Set(ByVal Value As Hashtable)
            Me._numberTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes focus so later key presses reach this control, ignores presses outside the drawn grid,
    ''' and records the pressed cell; selection happens only on mouse up.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Me.Focus()

        If e.X < Me.offsetPixelX Then Exit Sub
        ' The right limit is the grid's pixel width less the part scrolled off, e.g. 15 columns of
        ' 24 with 3 scrolled off give offsetPixelX + 288.
        If e.X > Me.offsetPixelX + Me._cellSize * Me.gridW - Me.offsetCellX * Me._cellSize Then Exit Sub
        If e.Y < Me.offsetPixelY Then Exit Sub
        If e.Y > Me.offsetPixelY + Me._cellSize * Me.gridH - Me.offsetCellY * Me._cellSize Then Exit Sub

        ' Pixel to cell: remove the centring margin, divide by the cell size and add the scroll
        ' offset, e.g. e.X 100, margin 0, size 24 and offset 3 give 4 + 3 = 7.
        Dim x As Int32 = (e.X - Me.offsetPixelX) \ Me._cellSize + Me.offsetCellX
        Dim y As Int32 = (e.Y - Me.offsetPixelY) \ Me._cellSize + Me.offsetCellY

        press = New ClickDrag(Me.gridW, x, y)
    End Sub

    ''' <summary>
    ''' Records one mouse press: the pressed cell's index, a 1x1 rectangle at its column and row
    ''' whose X and Y are moved as dragging scrolls, whether the button is still down, and whether
    ''' the pointer has stayed in the pressed cell.
    ''' </summary>
    Private Structure ClickDrag
        Public Sub New(ByVal gridWidth As Int32, ByVal column As Int32, ByVal row As Int32)
            _Clicked = True
            _InBounds = True
            ' Index stays at the pressed cell for the whole press; only X and Y change while
            ' dragging.
            _Index = column + row * gridWidth
            _Bounds = New Rectangle(column, row, 1, 1)
        End Sub

        Private _Clicked As Boolean
        Public Property Clicked() As Boolean
            Get
                Return _Clicked
            End Get
            Set(ByVal Value As Boolean)
                _Clicked = Value
            End Set
        End Property

        Private _InBounds As Boolean
        Public Property InBounds() As Boolean
            Get
                Return _InBounds
            End Get
            Set(ByVal Value As Boolean)
                _InBounds = Value
            End Set
        End Property

        Private _Index As Int32
        Public ReadOnly Property Index() As Int32
            Get
                Return _Index
            End Get
        End Property

        Private _Bounds As Rectangle
        Public ReadOnly Property Bounds() As Rectangle
            Get
                Return _Bounds
            End Get
        End Property

        Public Property X() As Int32
            Get
                Return _Bounds.X
            End Get
            Set(ByVal Value As Int32)
                _Bounds.X = Value
            End Set
        End Property

        Public Property Y() As Int32
            Get
                Return _Bounds.Y
            End Get
            Set(ByVal Value As Int32)
                _Bounds.Y = Value
            End Set
        End Property
    End Structure

    ''' <summary>
    ''' While the pointer stays in the pressed cell nothing happens. Once it leaves, InBounds turns
    ''' False for the rest of the press, so the release will not select, and each further cell of
    ''' movement drags the view one column or row.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        If press.Clicked = False Then Exit Sub

        Dim x As Int32
        Dim y As Int32

        If press.InBounds = True Then

            ' check whether the pointer has left the clicked cell
            x = (e.X - Me.offsetPixelX) \ Me._cellSize + Me.offsetCellX
            y = (e.Y - Me.offsetPixelY) \ Me._cellSize + Me.offsetCellY

            If press.Bounds.IntersectsWith(New Rectangle(x, y, 1, 1)) = False Then
                press.InBounds = False
            End If

            Exit Sub
        End If

        x = (e.X - Me.offsetPixelX) \ Me._cellSize + Me.offsetCellX
        y = (e.Y - Me.offsetPixelY) \ Me._cellSize + Me.offsetCellY

        'We want to make it so that they can scroll with mouse:
        If x <> press.X Then
            ' Moving left scrolls back only when columns are scrolled off; through hsb when it is
            ' visible, so its handler updates offsetCellX and repaints, otherwise directly.
            If x < press.X AndAlso Me.offsetCellX > 0 Then

                If hsb.Visible = True Then
                    hsb.Value = hsb.Value - 1
                Else
                    Me.offsetCellX = Me.offsetCellX - 1
                    Invalidate()
                End If

                ' After the view moves back one column, the same pointer position maps to the
                ' previous column. press.X is set to match, so the next scroll needs another cell's
                ' movement.
                press.X = x - 1
            ElseIf x > press.X AndAlso Me.offsetPixelX = 0 Then
                ' Moving right scrolls only when the grid is not centred. With the bar, Value +
                ' LargeChange <= Maximum keeps the view from running past the last column, and
                ' press.X moves one cell ahead so the next scroll needs another cell of movement.
                If hsb.Visible = True Then
                    If hsb.Value + hsb.LargeChange <= hsb.Maximum Then
                        press.X = x + 1
                        hsb.Value = hsb.Value + 1
                    End If
                ElseIf Me.offsetCellX + Me.horizontal_cells_displayed <= gridW Then
                    Me.offsetCellX = Me.offsetCellX + 1
                    press.X = x + 1
                    Invalidate()
                End If
            End If
        End If

        If y <> press.Y Then

            ' Vertical dragging follows the same rules as horizontal dragging.
            If y < press.Y AndAlso Me.offsetCellY > 0 Then
                If vsb.Visible = True Then
                    vsb.Value = vsb.Value - 1
                Else
                    Me.offsetCellY = Me.offsetCellY - 1
                    Invalidate()
                End If

                press.Y = y - 1
            ElseIf y > press.Y AndAlso Me.offsetPixelY = 0 Then
                If vsb.Visible = True Then
                    If vsb.Value + vsb.LargeChange <= vsb.Maximum Then
                        vsb.Value = vsb.Value + 1
                        press.Y = y + 1
                    End If
                ElseIf Me.offsetCellY + Me.vertical_cells_displayed <= gridH Then
                    Me.offsetCellY = Me.offsetCellY + 1
                    press.Y = y + 1
                    Invalidate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects on release only if the press never left its cell and the cell is a letter cell. A
    ''' click on the selected cell flips direction; a click in the highlighted word moves the
    ''' selection; otherwise the word in the current direction is tried first, then the other, and a
    ''' cell in no word is ignored.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If press.Clicked = False Then Exit Sub

        ' Cleared first, so later mouse moves are ignored even when this release selects nothing.
        press.Clicked = False
        If press.InBounds = False Then Exit Sub
        ' Black and Empty cells are never selected.
        If _cells(press.Index).CellType <= Common.CellType.Black Then Exit Sub

        If press.Index = Me._selectedCell Then
            ' a single click on the current selected cell changes direction
            Me.ChangeDirection()
        ElseIf _cells(press.Index).BackColor.Equals(Common.GameOptions.CurrentWordHighlight) Then
            ' a click within the current word moves the selected cell
            Me.DrawBlankAtSelectedCell(press.Index)
        ElseIf HighlightAcross = True Then
            ' try select across first
            Dim n As Int32 = Me.FindNumberAtAcross(press.Index)

            ' No across word through the cell, so the down word is used and the direction
            ' switches.
            If n = -1 Then
                n = Me.FindNumberAtDown(press.Index)
                If n = -1 Then Exit Sub

                ' The old highlight is restored before _selectedCell changes, since
                ' ResetSelectedCells walks the old word.
                Me.ResetSelectedCells()
                Me._selectedCell = press.Index
                Me.HighlightAcross = False
            Else
                Me.ResetSelectedCells()
                Me._selectedCell = press.Index
            End If

            ' Raise new clue event
            RaiseEvent NewClue(n, Me.HighlightAcross)

            ' Invalidate followed by Update repaints at once instead of waiting for the next paint
            ' message.
            Me.DoHighlightCells(n)
            Me.Invalidate()
            Me.Update()
        Else
            ' try select down first
            Dim n As Int32 = Me.FindNumberAtDown(press.Index)

            If n = -1 Then
                n = Me.FindNumberAtAcross(press.Index)
                If n = -1 Then Exit Sub

                Me.ResetSelectedCells()
                Me._selectedCell = press.Index
                Me.HighlightAcross = True
            Else
                Me.ResetSelectedCells()
                Me._selectedCell = press.Index
            End If

            ' Raise new clue event
            RaiseEvent NewClue(n, Me.HighlightAcross)

            Me.DoHighlightCells(n)
            Me.Invalidate()
            Me.Update()
        End If
    End Sub

    ''' <summary>
    ''' Restores the saved colours of the current word, pairing GetSelections' order with the order
    ''' DoHighlightCells saved them, and redraws those cells; HighlightClueNo and HighlightAcross
    ''' must still describe that word.
    ''' </summary>
    Private Sub ResetSelectedCells()
        Dim selections() As Int32 = Me.GetSelections
        Dim colorIndex As Int32 = 0

        Dim num As Int32

        For Each num In selections
            _cells(num).BackColor = highlightedColors(colorIndex)
            colorIndex = colorIndex + 1

            Me.DrawCell(num)
        Next
    End Sub

    ''' <summary>
    ''' Returns the clue number of the across word through index by stepping left to the word's
    ''' first cell, or -1 when the cell stands alone across. E.g. gridW 5 and index 7 with letter
    ''' cells 5 to 8 step back to 5 and return _cells(5).Number.
    ''' </summary>
    Private Function FindNumberAtAcross(ByVal index As Int32) As Int32
        Dim cellNo As Int32 = index

        ' First cell across
        While cellNo - 1 >= 0 AndAlso cellNo Mod Me.gridW <> 0
            ' A cell of type Black or lower on the left, or the start of the row, marks the first
            ' cell.
            If _cells(cellNo - 1).CellType <= Common.CellType.Black Then Exit While
            cellNo = cellNo - 1
        End While

        ' Only a cell that is already at the start needs the right-neighbour test: with no letter
        ' cell to its right in the same row, it begins no across word.
        If cellNo = index Then
            If cellNo + 1 >= _cells.Length OrElse (cellNo + 1) Mod Me.gridW = 0 OrElse _cells(cellNo + 1).CellType <= Common.CellType.Black Then
                Return -1
            End If
        End If

        Return _cells(cellNo).Number
    End Function

    ''' <summary>
    ''' The same search upward in steps of gridW; -1 when the cell has no letter cell above or below
    ''' it.
    ''' </summary>
    Private Function FindNumberAtDown(ByVal index As Int32) As Int32
        Dim cellNo As Int32

        ' First cell down
        cellNo = index

        ' cellNo - gridW >= 0 stops at the top row, e.g. with gridW 15, index 7 cannot step up.
        While cellNo - Me.gridW >= 0
            If _cells(cellNo - Me.gridW).CellType <= Common.CellType.Black Then Exit While
            cellNo = cellNo - Me.gridW
        End While

        If cellNo = index Then
            If cellNo + Me.gridW >= _cells.Length OrElse _cells(cellNo + Me.gridW).CellType <= Common.CellType.Black Then
                Return -1
            End If
        End If

        Return _cells(cellNo).Number
    End Function

#Region "viewing"

    ''' <summary>
    ''' Order matters. Old fonts are disposed before SetGridData creates new ones, and
    ''' MemoryBitmap is set to Nothing so that OnResize rebuilds the bitmap at the new cell size.
    ''' </summary>
    Public Sub Zoom()
        _letterFont.Dispose()
        _numberFont.Dispose()
        SetGridData()
        MemoryBitmap.Dispose()
        MemoryBitmap = Nothing
        g.Dispose()
        g = Nothing

        OnResize(Nothing)
    End Sub

    ''' <summary>
    ''' Sets cell size, marker size, fonts and letter offset from GameOptions.Zoom; only the values
    ''' 100, 75 and 50 are handled, giving cells of 24, 20 and 15 pixels.
    ''' </summary>
    Protected Overridable Sub SetGridData()
        ' sets the data depending upon zoom level
        Select Case Common.GameOptions.Zoom
            Case 100
                _cellSize = 24
                triangleSize = 8
                _letterFont = New Font("Tahoma", 12, FontStyle.Bold)
                _letterOffsetY = 6
                _numberFont = New Font("Tahoma", 7, FontStyle.Regular)
                _numberFontLocation = New Point(2, 0)

            Case 75
                _cellSize = 20
                triangleSize = 6
                _letterFont = New Font("Tahoma", 9, FontStyle.Bold)
                _letterOffsetY = 6
                _numberFont = New Font("Tahoma", 7, FontStyle.Regular)
                _numberFontLocation = New Point(2, 0)

            Case 50
                _cellSize = 15
                triangleSize = 5
                _letterFont = New Font("Tahoma", 8, FontStyle.Bold)
                _letterOffsetY = 2
                _numberFont = New Font("Tahoma", 1, FontStyle.Regular)
                _numberFontLocation = New Point(0, 0)
        End Select
    End Sub
#End Region
#End Region

#Region "key press"
    ''' <summary>
    ''' Typing a letter stores it upper case in the selected cell, refreshes both clue states,
    ''' records pen or pencil, moves on to the next free cell of the word, redraws and tests for
    ''' completion; non-letters and any key after the puzzle is finished are ignored.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        ' If letter (A-Z)
        If Char.IsLetter(e.KeyChar) = False Then Exit Sub
        If Me.finished = True Then Exit Sub
        If Not Me.InsertLetter(Me.SelectedCell, Char.ToUpper(e.KeyChar)) Then Exit Sub

        ' if across cell's word is solved then don't highlight rest of letters 
        Me.CheckIfClueIsCompleted(Me.SelectedCell, True)
        Me.CheckIfClueIsCompleted(Me.SelectedCell, False)

        ' num keeps the typed cell, because FindNextFreeCell may move SelectedCell.
        Dim num As Int32 = Me.SelectedCell

        _cells(num).Pen = Me.usePen

        ' Find next free cell
        If FindNextFreeCell(Me.SelectedCell, True) Then
            ' When the selection moved on, the typed cell drops from the letter highlight to the
            ' word highlight.
            _cells(num).BackColor = Common.GameOptions.CurrentWordHighlight
        End If

        ' redraw cell
        If Common.GameOptions.ShowIncorrect = True Then
            ' With ShowIncorrect on, CheckLetter marks and redraws a wrong cell itself, so only a
            ' correct cell is drawn here.
            If Me.CheckLetter(num) Then
                DrawCell(num)
            End If
        Else
            DrawCell(num)
        End If

        Invalidate()

        Me.CheckIfCompleted()
    End Sub

    ''' <summary>
    ''' Puts the letter in the cell and keeps the correct and empty counters in step; a space
    ''' empties the cell. Revealed cells and unchanged letters are left as they are, and every path
    ''' returns True.
    ''' </summary>
    Protected Function InsertLetter(ByVal cellIndex As Int32, ByVal letter As Char) As Boolean
        ' A revealed letter cannot be replaced
        If _cells(cellIndex).CellState = Common.CellState.Revealed Then Return True

        ' Unchanged letters return before any counting, so the counters are never changed twice
        ' for one letter.
        If _cells(cellIndex).Letter = letter Then Return True

        ' Update total correct first
        If _cells(cellIndex).Answer = " "c Then
            ' no answer exists for this cell

            ' Are we removing a letter or adding a letter?
            If _cells(cellIndex).Letter = " "c Then
                ' Without an answer any letter counts as correct, so filling the cell adds one and
                ' emptying it takes one.
                If letter <> " "c Then
                    ' User added a letter
                    Me._cellsCorrectTotal += 1
                End If
            Else
                If letter = " "c Then
                    ' User removed letter from grid
                    Me._cellsCorrectTotal -= 1
                End If
            End If
        Else
            ' an answer exists for this cell

            ' Are we removing a letter or adding a letter?
            If _cells(cellIndex).Letter = " "c Then
                ' Cell was empty so make sure we got the correct letter
                If letter = _cells(cellIndex).Answer Then
                    ' User added correct response
                    Me._cellsCorrectTotal += 1
                End If
            Else
                ' With an answer, e.g. answer A: a space to A adds one, A to B takes one, B to A
                ' adds one, and B to C leaves the count.
                If _cells(cellIndex).Letter = _cells(cellIndex).Answer Then
                    ' User replaced correct letter
                    Me._cellsCorrectTotal -= 1
                Else
                    ' User inserted correct letter over incorrect letter
                    If letter = _cells(cellIndex).Answer Then
                        Me._cellsCorrectTotal += 1
                    End If
                End If
            End If
        End If

        ' Update empty total
        If letter = " "c Then
            ' Empty cell set
            Me._cellsEmptyTotal += 1
        ElseIf _cells(cellIndex).Letter = " "c Then
            ' Empty cell removed
            Me._cellsEmptyTotal -= 1
        End If

        ' Add letter
        _cells(cellIndex).Letter = letter

        ' A changed letter is no longer marked as wrong
        If _cells(cellIndex).CellState = Common.CellState.Wrong Then
            _cells(cellIndex).CellState = Common.CellState.Checked
        End If

        Return True
    End Function

    ''' <summary>
    '''Selects the next free cell in the current word and marks the clue completed if all the cells in current word are filled
    '''</summary>
    Protected Function FindNextFreeCell(ByVal selectedCell As Int32, ByVal checkIfCompleted As Boolean) As Boolean
        ' Returns True when a new cell was selected. It walks forward from selectedCell, wrapping
        ' to the word's first cell, and stops at the first empty or Wrong cell, or at the very
        ' next cell when SkipToNextBlank is off; e.g. across cells 10 to 14, start 12 and cell 13
        ' filled stop at 14.
        Dim start As Int32 = selectedCell
        Dim added As Boolean = False

        If Me.HighlightAcross = True Then
            ' highlight across
            While True
                ' check if current cell is free
                If selectedCell <> start Then
                    ' Stop at an empty or wrong cell, or at any cell when not skipping to the next blank
                    If _cells(selectedCell).Letter = " "c OrElse _cells(selectedCell).CellState = Common.CellState.Wrong OrElse Common.GameOptions.SkipToNextBlank = False Then
                        ' The new cell is highlighted and drawn here; the previous cell's colour
                        ' is left for the caller to change.
                        Me._selectedCell = selectedCell

                        _cells(Me._selectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
                        Me.DrawCell(Me._selectedCell)

                        Me.EnsureViewable()

                        If checkIfCompleted = True AndAlso Common.GameOptions.SkipToNextBlank Then
                            ' Skipping stopped at a free cell, so the clue goes back to Uncompleted.
                            Me._cluesAcross.GetClue(Me.HighlightClueNo).ClueState = Common.ClueState.Uncompleted
                        End If

                        added = True
                        Exit While
                    End If
                End If

                ' The row test comes before the array read, so stepping past the last cell of the
                ' grid, whose index is a multiple of gridW, never reads _cells out of range.
                selectedCell = selectedCell + 1

                ' At the end of the word move the pointer to its first cell
                If (selectedCell <> 0 AndAlso selectedCell Mod gridW = 0) OrElse _cells(selectedCell).CellType <= Common.CellType.Black Then
                    selectedCell = DirectCast(Me._numberTable(Me.HighlightClueNo), Int32)
                End If

                ' If all cells in word are filled then select the cell after the first one
                If selectedCell = start Then
                    ' Back at start means every other cell is filled; the cell after start is
                    ' selected if it is a letter cell in the same row, and the clue is marked
                    ' Completed. E.g. cells 10 to 14 all filled, start 12: the walk visits 13, 14,
                    ' 10, 11, 12 and then selects 13.
                    If (selectedCell + 1) Mod gridW <> 0 AndAlso selectedCell + 1 < _cells.Length Then
                        If _cells(selectedCell + 1).CellType = Common.CellType.Blank Then
                            Me._selectedCell = selectedCell + 1

                            _cells(Me._selectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
                            Me.DrawCell(Me._selectedCell)

                            Me.EnsureViewable()

                            added = True
                        End If
                    End If

                    ' Set clue solved
                    Me._cluesAcross.GetClue(Me.HighlightClueNo).ClueState = Common.ClueState.Completed

                    Exit While
                End If
            End While
        Else
            ' highlight down
            While True
                ' check if current cell is free
                If selectedCell <> start Then
                    ' Stop at an empty or wrong cell, or at any cell when not skipping to the next blank
                    If _cells(selectedCell).Letter = " "c OrElse _cells(selectedCell).CellState = Common.CellState.Wrong OrElse Common.GameOptions.SkipToNextBlank = False Then
                        Me._selectedCell = selectedCell

                        _cells(Me._selectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
                        Me.DrawCell(Me._selectedCell)

                        Me.EnsureViewable()

                        If checkIfCompleted = True AndAlso Common.GameOptions.SkipToNextBlank Then
                            Me._cluesDown.GetClue(Me.HighlightClueNo).ClueState = Common.ClueState.Uncompleted
                        End If

                        added = True
                        Exit While
                    End If
                End If

                ' Down words step by gridW and wrap to the first cell below the last row or at a
                ' cell of type Black or lower.
                selectedCell = selectedCell + Me.gridW

                ' At the end of the word move the pointer to its first cell
                If selectedCell >= _cells.Length OrElse _cells(selectedCell).CellType <= Common.CellType.Black Then
                    selectedCell = DirectCast(Me._numberTable(Me.HighlightClueNo), Int32)
                End If

                ' If all cells in word are filled then select the cell after the first one
                If selectedCell = start Then
                    ' Here the cell below start is selected if it exists and is a letter cell.
                    If selectedCell + gridW < _cells.Length AndAlso _cells(selectedCell + gridW).CellType = Common.CellType.Blank Then
                        Me._selectedCell = selectedCell + gridW

                        _cells(Me._selectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
                        Me.DrawCell(Me._selectedCell)

                        Me.EnsureViewable()

                        added = True
                    End If

                    ' Set clue solved
                    Me._cluesDown.GetClue(Me.HighlightClueNo).ClueState = Common.ClueState.Completed

                    Exit While
                End If
            End While
        End If

        ' Last, the crossing word through start, in the other direction, has its state refreshed.
        If checkIfCompleted = True Then
            Me.CheckIfClueIsCompleted(start, Not Me.HighlightAcross)
        End If

        Return added
    End Function

    ''' <summary>
    ''' Sets the clue state of the word through cellNo in one direction. RefreshClueListView is
    ''' raised only when that state changes. Cells with no word in that direction return at once.
    ''' </summary>
    Protected Sub CheckIfClueIsCompleted(ByVal cellNo As Int32, ByVal directionAcross As Boolean)
        ' Walks the word from cellNo round to cellNo again, wrapping at its end to the first cell
        ' from _numberTable; the first empty or Wrong cell makes the clue Uncompleted, and a
        ' return to the start without one makes it Completed.
        Dim start As Int32 = cellNo
        Dim clueIndex As Int32

        If directionAcross = True Then

            clueIndex = Me.FindNumberAtAcross(cellNo)
            If clueIndex = -1 Then Exit Sub

            ' check across
            While True
                ' An empty or wrong cell leaves the clue uncompleted
                If _cells(cellNo).Letter = " "c OrElse _cells(cellNo).CellState = Common.CellState.Wrong Then
                    If Me._cluesAcross.GetClue(clueIndex).ClueState <> Common.ClueState.Uncompleted Then
                        Me._cluesAcross.GetClue(clueIndex).ClueState = Common.ClueState.Uncompleted
                        RaiseEvent RefreshClueListView(True)
                    End If

                    Exit While
                End If

                ' cellNo = _cells.Length is tested first, so the last cell of the grid never leads
                ' to an out-of-range read.
                cellNo = cellNo + 1

                ' At the end of the word move the pointer to its first cell
                If cellNo = _cells.Length OrElse (cellNo <> 0 AndAlso cellNo Mod gridW = 0) OrElse _cells(cellNo).CellType <= Common.CellType.Black Then
                    cellNo = DirectCast(Me._numberTable(clueIndex), Int32)
                End If

                ' All cells in word are filled
                If cellNo = start Then
                    ' After setting Completed the across walk goes round the word once more and
                    ' leaves when it reaches start with the state already Completed.
                    If Me._cluesAcross.GetClue(clueIndex).ClueState <> Common.ClueState.Completed Then
                        ' set clue as completed
                        Me._cluesAcross.GetClue(clueIndex).ClueState = Common.ClueState.Completed

                        RaiseEvent RefreshClueListView(True)
                    Else
                        Exit While
                    End If
                End If
            End While
        Else
            clueIndex = Me.FindNumberAtDown(cellNo)
            If clueIndex = -1 Then Exit Sub

            ' check down
            While True
                ' An empty or wrong cell leaves the clue uncompleted
                If _cells(cellNo).Letter = " "c OrElse _cells(cellNo).CellState = Common.CellState.Wrong Then
                    If Me._cluesDown.GetClue(clueIndex).ClueState <> Common.ClueState.Uncompleted Then
                        Me._cluesDown.GetClue(clueIndex).ClueState = Common.ClueState.Uncompleted
                        RaiseEvent RefreshClueListView(False)
                    End If

                    Exit While
                End If

                cellNo += gridW

                ' At the end of the word move the pointer to its first cell
                If cellNo >= _cells.Length OrElse _cells(cellNo).CellType <= Common.CellType.Black Then
                    cellNo = DirectCast(Me._numberTable(clueIndex), Int32)
                End If

                ' All cells in word are filled
                If cellNo = start Then
                    ' The down walk leaves on its first return to start.
                    If Me._cluesDown.GetClue(clueIndex).ClueState <> Common.ClueState.Completed Then
                        ' set clue as completed
                        Me._cluesDown.GetClue(clueIndex).ClueState = Common.ClueState.Completed
                        RaiseEvent RefreshClueListView(False)
                    End If

                    Exit While
                End If
            End While
        End If
    End Sub

    ''' <summary>
    '''Scrolls the grid so that the selected cell is near the centre of the view.
    '''</summary>
    Public Sub EnsureViewable()
        Dim newValue As Int32
        ' Column and row of the selected cell, e.g. index 37 with gridW 15 gives column 7 and row
        ' 2.
        Dim tx As Int32 = _selectedCell Mod gridW
        Dim ty As Int32 = _selectedCell \ gridW

        ' horizontal
        If tx <= offsetCellX + 1 OrElse tx >= offsetCellX + horizontal_cells_displayed - 2 Then
            ' Recentres when the column is within one cell of the left edge or two of the right
            ' edge. E.g. column 20, 10 columns shown and gridW 21: 20 - 5 = 15, at least 21 - 10 =
            ' 11, so it becomes 12; a negative result becomes 0.
            newValue = tx - horizontal_cells_displayed \ 2
            If newValue >= gridW - horizontal_cells_displayed Then newValue = gridW - horizontal_cells_displayed + 1
            If newValue < 0 Then newValue = 0

            ' Setting the bar value raises ValueChanged when it differs, which copies it into
            ' offsetCellX and repaints.
            hsb.Value = newValue
        End If

        ' vertical
        If ty <= offsetCellY + 1 OrElse ty >= offsetCellY + vertical_cells_displayed - 2 Then
            newValue = ty - vertical_cells_displayed \ 2
            If newValue >= gridH - vertical_cells_displayed Then newValue = gridH - vertical_cells_displayed + 1
            If newValue < 0 Then newValue = 0

            vsb.Value = newValue
        End If
    End Sub
#End Region

#Region "key down"
    ''' <summary>
    ''' Desktop Windows Forms moves the focus on the arrow keys unless the control takes them.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        ' Every key counts as input, including Enter, Tab and the bracket keys.
        Return True
    End Function

    ''' <summary>
    ''' Handles navigation and editing keys; letters arrive through OnKeyPress. Brackets move to the
    ''' previous or next clue, Back and Delete clear the selected cell, Enter changes direction,
    ''' Shift+Space flips pen and pencil and moves on, Ctrl+Q raises Close, and the arrows move the
    ''' selection.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        Select Case e.KeyCode

            Case Keys.OemOpenBrackets
                e.Handled = True
                Me.OemOpenBracketsKeyDown()

            Case Keys.OemCloseBrackets
                e.Handled = True
                Me.OemCloseBracketsKeyDown()

            Case Keys.Back
                ' Back clears the selected cell, then steps one cell back within the word if the
                ' previous cell is a letter cell; at the first cell of a word it only clears.
                Me.InsertLetter(Me.SelectedCell, " "c)

                If Me.HighlightAcross = True Then
                    ' if the selected cell is not the first cell in the current word 
                    If Me.SelectedCell Mod Me.gridW <> 0 AndAlso _cells(Me.SelectedCell - 1).CellType = Common.CellType.Blank Then
                        ' mark current selected cell as highlighted
                        _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentWordHighlight
                        ' The cleared cell takes the current pen setting and both its clue states
                        ' are refreshed before the selection moves.
                        _cells(Me.SelectedCell).Pen = Me.usePen
                        Me.DrawCell(Me.SelectedCell)

                        Me.CheckIfClueIsCompleted(Me.SelectedCell, True)
                        Me.CheckIfClueIsCompleted(Me.SelectedCell, False)

                        ' select on left
                        Me.SelectedCell = Me.SelectedCell - 1
                        _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
                    End If
                Else
                    If Me.SelectedCell - Me.gridW >= 0 AndAlso _cells(Me.SelectedCell - Me.gridW).CellType = Common.CellType.Blank Then
                        ' mark current selected cell as highlighted
                        _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentWordHighlight
                        _cells(Me.SelectedCell).Pen = Me.usePen

                        Me.DrawCell(Me.SelectedCell)

                        Me.CheckIfClueIsCompleted(Me.SelectedCell, True)
                        Me.CheckIfClueIsCompleted(Me.SelectedCell, False)

                        ' select above
                        Me.SelectedCell = Me.SelectedCell - Me.gridW
                        _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
                    End If
                End If

                ' The cell now selected is drawn in either case, and NewClue is raised even when
                ' the clue is unchanged.
                Me.DrawCell(Me.SelectedCell)

                Me.EnsureViewable()
                Me.Invalidate()

                RaiseEvent NewClue(Me.HighlightClueNo, Me.HighlightAcross)

            Case Keys.Enter
                Me.ChangeDirection()

            Case Keys.Space
                ' Shift+Space acts only on a filled, unrevealed cell: it flips pen and pencil and
                ' moves to the next cell of the word when that cell is a letter cell.
                If e.Shift = True AndAlso _cells(Me.SelectedCell).Letter <> " "c AndAlso _cells(Me.SelectedCell).CellState <> Common.CellState.Revealed Then
                    _cells(Me.SelectedCell).Pen = Not _cells(Me.SelectedCell).Pen
                    If Me.HighlightAcross = True Then
                        ' Mod gridW <> gridW - 1 keeps the step inside the row, e.g. with gridW
                        ' 15, column 14 has no cell to its right.
                        If Me.SelectedCell Mod Me.gridW <> Me.gridW - 1 AndAlso _cells(Me.SelectedCell + 1).CellType = Common.CellType.Blank Then
                            ' mark current selected cell as highlighted
                            _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentWordHighlight
                            Me.DrawCell(Me.SelectedCell)

                            ' select on right
                            Me.SelectedCell = Me.SelectedCell + 1
                            _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
                        End If
                    Else
                        If Me.SelectedCell + Me.gridW < _cells.Length AndAlso _cells(Me.SelectedCell + Me.gridW).CellType = Common.CellType.Blank Then
                            ' mark current selected cell as highlighted
                            _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentWordHighlight

                            Me.DrawCell(Me.SelectedCell)

                            Me.CheckIfClueIsCompleted(Me.SelectedCell, True)
                            Me.CheckIfClueIsCompleted(Me.SelectedCell, False)

                            ' select below
                            Me.SelectedCell = Me.SelectedCell + Me.gridW
                            _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
                        End If
                    End If
                    Me.DrawCell(Me.SelectedCell)
                    Me.Invalidate()
                End If

            ' InsertLetter with a space empties the cell and updates the counters; the selection
            ' stays where it is.
            Case Keys.Delete
                ' remove the letter at the selected cell
                If Me.InsertLetter(Me.SelectedCell, " "c) = True Then
                    Me.DrawCell(Me.SelectedCell)

                    Me.CheckIfClueIsCompleted(Me.SelectedCell, True)
                    Me.CheckIfClueIsCompleted(Me.SelectedCell, False)
                    Me.Invalidate()
                End If

            Case Keys.Q
                If e.Control = True Then
                    e.Handled = True
                    RaiseEvent Close()
                End If

            ' An arrow across the current direction first tries ChangeDirection at the selected
            ' cell, and the selection moves only if that fails; a move steps over black and empty
            ' cells to the next letter cell.
            Case Keys.Up
                e.Handled = True

                Dim n As Int32 = Me.SelectedCell

                ' if going against current direction change directions and exit
                If Me.HighlightAcross = True Then
                    If Me.ChangeDirection = True Then Exit Sub
                End If

                ' Stops at the top row; if no letter cell lies above, nothing changes.
                While n - Me.gridW >= 0
                    n -= Me.gridW

                    ' check for a blank cell
                    If _cells(n).CellType = Common.CellType.Blank Then

                        ' if cell is in current highlighted word
                        If _cells(n).BackColor.ToArgb = Common.GameOptions.CurrentWordHighlight.ToArgb Then
                            ' A target inside the highlighted word carries the word highlight
                            ' colour, so only the selection moves.
                            Me.DrawBlankAtSelectedCell(n)
                            Me.EnsureViewable()
                        Else
                            ' Reset current selected word 
                            Me.ResetSelectedCells()

                            ' clue is down only
                            Dim v As Int32 = Me.FindNumberAtDown(n)

                            ' Up and Down prefer the down word through the new cell and fall back
                            ' to across; Left and Right prefer across.
                            If v <> -1 Then
                                Me.HighlightAcross = False
                            Else
                                ' clue is across
                                v = Me.FindNumberAtAcross(n)
                                Me.HighlightAcross = True
                            End If

                            ' SelectedCell is set before DoHighlightCells so that the new cell
                            ' gets the letter highlight.
                            Me.SelectedCell = n
                            Me.DoHighlightCells(v)
                            Me.EnsureViewable()

                            RaiseEvent NewClue(v, Me.HighlightAcross)

                        End If

                        Me.Invalidate()
                        Exit While
                    End If
                End While
            Case Keys.Down
                e.Handled = True

                Dim n As Int32

                ' if going against current direction change directions and exit
                If Me.HighlightAcross = True Then
                    If Me.ChangeDirection = True Then Exit Sub
                End If

                n = Me.SelectedCell

                While n + Me.gridW < _cells.Length
                    n += Me.gridW

                    If _cells(n).CellType = Common.CellType.Blank Then
                        ' if cell is in current highlighted word
                        If _cells(n).BackColor.ToArgb = Common.GameOptions.CurrentWordHighlight.ToArgb Then
                            Me.DrawBlankAtSelectedCell(n)
                            Me.EnsureViewable()
                        Else
                            ' Reset current selected word 
                            Me.ResetSelectedCells()

                            ' clue is down only
                            Dim v As Int32 = Me.FindNumberAtDown(n)

                            If v <> -1 Then
                                Me.HighlightAcross = False
                            Else
                                ' clue is across
                                v = Me.FindNumberAtAcross(n)
                                Me.HighlightAcross = True
                            End If

                            Me.SelectedCell = n
                            Me.DoHighlightCells(v)
                            Me.EnsureViewable()

                            RaiseEvent NewClue(v, Me.HighlightAcross)

                        End If

                        Me.Invalidate()
                        Exit While
                    End If
                End While

            Case Keys.Left
                e.Handled = True

                ' if going against current direction change directions and exit
                If Me.HighlightAcross = False Then
                    If Me.ChangeDirection = True Then Exit Sub
                End If

                Dim n As Int32 = Me.SelectedCell

                ' Steps left until column 0, e.g. with gridW 15, from index 17 it can reach 16 and
                ' 15 but not 14.
                While n Mod Me.gridW <> 0
                    n -= 1

                    If _cells(n).CellType = Common.CellType.Blank Then
                        ' if cell is in current highlighted word
                        If _cells(n).BackColor.ToArgb = Common.GameOptions.CurrentWordHighlight.ToArgb Then
                            Me.DrawBlankAtSelectedCell(n)
                            Me.EnsureViewable()
                        Else
                            Me.ResetSelectedCells()

                            ' clue is across only
                            Dim v As Int32 = Me.FindNumberAtAcross(n)

                            If v <> -1 Then
                                Me.HighlightAcross = True
                            Else
                                ' clue is down
                                v = Me.FindNumberAtDown(n)
                                Me.HighlightAcross = False
                            End If

                            Me.SelectedCell = n
                            Me.DoHighlightCells(v)
                            Me.EnsureViewable()

                            RaiseEvent NewClue(v, Me.HighlightAcross)

                        End If

                        Me.Invalidate()
                        Exit While
                    End If
                End While

            Case Keys.Right
                Dim n As Int32 = Me.SelectedCell

                ' if going against current direction change directions and exit
                If Me.HighlightAcross = False Then
                    If Me.ChangeDirection = True Then Exit Sub
                End If

                ' (n + 1) Mod gridW <> 0 stops at the last column of the row.
                While (n + 1) Mod Me.gridW <> 0
                    n += 1

                    If _cells(n).CellType = Common.CellType.Blank Then
                        ' if cell is in current highlighted word
                        If _cells(n).BackColor.ToArgb = Common.GameOptions.CurrentWordHighlight.ToArgb Then
                            Me.DrawBlankAtSelectedCell(n)
                            Me.EnsureViewable()
                        Else
                            Me.ResetSelectedCells()

                            ' clue is across only
                            Dim v As Int32 = Me.FindNumberAtAcross(n)

                            If v <> -1 Then
                                Me.HighlightAcross = True
                            Else
                                ' clue is down
                                Me.HighlightAcross = False
                                v = Me.FindNumberAtDown(n)
                            End If

                            Me.SelectedCell = n
                            Me.DoHighlightCells(v)
                            Me.EnsureViewable()

                            RaiseEvent NewClue(v, Me.HighlightAcross)
                        End If

                        Me.Invalidate()
                        Exit While
                    End If
                End While

                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Moves to the clue NextClueNo returns in the current direction. It selects the first cell,
    ''' or the first free cell after it when SkipToNextBlank is on and the first cell is filled.
    ''' </summary>
    Private Sub OemCloseBracketsKeyDown()
        ' Select Next Clue
        Me.ResetSelectedCells()

        ' Find clue number
        Dim clueIndex As Int32

        If Me.HighlightAcross = True Then
            clueIndex = Me._cluesAcross.NextClueNo(Me.HighlightClueNo)
        Else
            clueIndex = Me._cluesDown.NextClueNo(Me.HighlightClueNo)
        End If

        ' HighlightClueNo is set before the first-cell lookup and the highlight so both use the
        ' new clue; the direction stays the same.
        Me.HighlightClueNo = clueIndex

        Dim firstCell As Int32 = DirectCast(Me._numberTable(Me.HighlightClueNo), Int32)

        DoHighlightCells(Me.HighlightClueNo)

        If _cells(firstCell).Letter = " "c OrElse _cells(firstCell).CellState = Common.CellState.Wrong OrElse Common.GameOptions.SkipToNextBlank = False Then
            Me.SelectedCell = firstCell
            Me._cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight

            ' draw current selected letter
            Me.DrawCell(Me.SelectedCell)

            ' Ensure cell is visible 
            EnsureViewable()
        Else
            ' With a filled first cell, FindNextFreeCell starts there with completion checks off
            ' and selects the next free cell.
            Me.FindNextFreeCell(firstCell, False)
        End If

        EnsureViewable()

        Invalidate()

        RaiseEvent NewClue(Me.HighlightClueNo, Me.HighlightAcross)
    End Sub

    ''' <summary>
    ''' Same as OemCloseBracketsKeyDown, but steps to the clue PreviousClueNo returns.
    ''' </summary>
    Private Sub OemOpenBracketsKeyDown()
        ' Select Previous Clue
        Me.ResetSelectedCells()

        Dim clueIndex As Int32

        If Me.HighlightAcross = True Then
            clueIndex = Me._cluesAcross.PreviousClueNo(Me.HighlightClueNo)
        Else
            clueIndex = Me._cluesDown.PreviousClueNo(Me.HighlightClueNo)
        End If

        Me.HighlightClueNo = clueIndex

        Dim firstCell As Int32 = DirectCast(Me._numberTable(Me.HighlightClueNo), Int32)

        DoHighlightCells(Me.HighlightClueNo)

        If _cells(firstCell).Letter = " "c OrElse _cells(firstCell).CellState = Common.CellState.Wrong OrElse Common.GameOptions.SkipToNextBlank = False Then
            Me.SelectedCell = firstCell
            Me._cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight

            ' draw current selected letter
            Me.DrawCell(Me.SelectedCell)

            ' Ensure cell is visible 
            EnsureViewable()
        Else
            Me.FindNextFreeCell(firstCell, False)
        End If

        EnsureViewable()

        Invalidate()

        RaiseEvent NewClue(Me.HighlightClueNo, Me.HighlightAcross)
    End Sub

    ''' <summary>
    ''' Moves the selection within the highlighted word: the old cell goes back to the word
    ''' highlight, the new one takes the letter highlight, and both are drawn and painted at once.
    ''' </summary>
    Private Sub DrawBlankAtSelectedCell(ByVal newSelectedCell As Int32)
        _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentWordHighlight
        Me.DrawCell(Me.SelectedCell)
        Me.SelectedCell = newSelectedCell
        _cells(Me.SelectedCell).BackColor = Common.GameOptions.CurrentLetterHighlight
        Me.DrawCell(Me.SelectedCell)
        Invalidate()
        Update()
    End Sub

    ''' <summary>
    ''' Switches to the word through the selected cell in the other direction, keeping the same
    ''' selected cell; returns False and changes nothing when that cell has no such word.
    ''' </summary>
    Private Function ChangeDirection() As Boolean
        ' find potential clue
        Dim num As Int32

        If Me.HighlightAcross = True Then
            num = Me.FindNumberAtDown(Me.SelectedCell)

            ' The old word is restored before the direction flips, since ResetSelectedCells walks
            ' it in the old direction.
            If num <> -1 Then
                ' selected cells as not highlighted
                ResetSelectedCells()
                Me.HighlightAcross = False
            Else
                ' cannot be changed
                Return False
            End If
        Else
            num = Me.FindNumberAtAcross(Me.SelectedCell)

            If num <> -1 Then
                ' selected cells as not highlighted
                Me.ResetSelectedCells()
                Me.HighlightAcross = True
            Else
                ' cannot be changed
                Return False
            End If
        End If

        ' set new clue
        Me.DoHighlightCells(num)
        Me.Invalidate()
        Me.Update()

        RaiseEvent NewClue(num, Me.HighlightAcross)

        Return True
    End Function


    ''' <summary>
    ''' Affects only letters typed later; cells already filled keep their own pen flag.
    ''' </summary>
    Public Property Pen() As Boolean
        Get
            Return usePen
        End Get
        Set(ByVal Value As Boolean)
            usePen = Value
        End Set
    End Property
#End Region

#Region "Puzzle Class - Crossword Solver Specific Methods"
    ''' <summary>
    ''' Empties every cell and state, redraws the whole grid, marks every clue Uncompleted and
    ''' resets the counters to a fresh grid: nothing correct, revealed or checked, and every letter
    ''' cell empty.
    ''' </summary>
    Public Sub Clear()
        ' Cell is a class, so changing c inside For Each changes the cells held in _cells.
        For Each c As Puzzle.Cell In Me._cells
            c.Letter = " "c
            c.CellState = Common.CellState.None
        Next

        Me.DrawGrid()

        For Each c As Common.Clue In Me._cluesAcross.GetAllClues
            c.ClueState = Common.ClueState.Uncompleted
        Next

        For Each c As Common.Clue In Me._cluesDown.GetAllClues
            c.ClueState = Common.ClueState.Uncompleted
        Next

        RaiseEvent RefreshClueListView(True)
        RaiseEvent RefreshClueListView(False)

        Me._cellsCorrectTotal = 0
        Me._cellsEmptyTotal = Me._cellsBlankTotal
        Me._cellsRevealedTotal = 0
        Me._cellsCheckedTotal = 0

        Me.finished = False
    End Sub

    '''<summary>
    '''Saves progress to the current filename
    '''</summary>
    Public Overloads Sub Save()
        Save(Me._filename)
    End Sub

    '''<summary>
    '''Saves progress to filename passed via string parameter
    '''</summary>
    Public Overloads Sub Save(ByVal filename As String)
        ' _filename is replaced first, so later Save() calls write to this path.
        Me._filename = filename

        Dim writer As XmlTextWriter = New XmlTextWriter(filename, System.Text.Encoding.Unicode)
        Dim sb As StringBuilder
        Dim gridCell As Puzzle.Cell
        Dim a As Common.Clue
        Dim d As Common.Clue

        With writer
            ' Root node / version
            .WriteStartElement("crossword")
            .WriteAttributeString("version", Common.Const.MCW_PUZZLE_VERSION.ToString)
            .WriteAttributeString("type", "standard")

            ' Tags
            If Me.puzzleTitle <> "" Then .WriteElementString("title", Me.puzzleTitle)
            If Me.puzzleAuthor <> "" Then .WriteElementString("author", Me.puzzleAuthor)
            If Me.puzzleDate <> "" Then .WriteElementString("date", Me.puzzleDate)
            If Me.puzzleCopyright <> "" Then .WriteElementString("copyright", Me.puzzleCopyright)
            If Me.puzzleEmail <> "" Then .WriteElementString("email", Me.Email)
            If Me.puzzleURL <> "" Then .WriteElementString("url", Me.puzzleURL)

            ' Grid sizes
            .WriteElementString("width", Me.gridW.ToString)
            .WriteElementString("height", Me.gridH.ToString)

            ' Add current grid state
            sb = New StringBuilder(Me.gridW * Me.gridH * 3)

            ' Three characters per cell, so the capacity gridW * gridH * 3 is exact: the letter
            ' (lower case for pencil), the answer, and a state digit, 0 none, 1 wrong, 2 checked,
            ' 3 revealed. E.g. pencil C with answer C unchecked gives cC0; non-letter cells give #
            ' and two spaces.
            For Each gridCell In Me._cells
                If gridCell.CellType = Common.CellType.Blank Then
                    If gridCell.Pen = True Then
                        sb.Append(gridCell.Letter)
                    Else
                        sb.Append(Char.ToLower(gridCell.Letter))
                    End If

                    Select Case gridCell.CellState
                        Case Common.CellState.None
                            sb.Append(gridCell.Answer & "0")
                        Case Common.CellState.Revealed
                            sb.Append(gridCell.Answer & "3")
                        Case Common.CellState.Checked
                            sb.Append(gridCell.Answer & "2")
                        Case Common.CellState.Wrong
                            sb.Append(gridCell.Answer & "1")
                    End Select
                Else
                    sb.Append("#  ")
                End If
            Next

            .WriteElementString("grid", sb.ToString)

            ' Across clue
            .WriteStartElement("across")

            For Each a In Me._cluesAcross.GetAllClues
                .WriteStartElement("clue")
                ' Clue state attribute: 0 completed, 1 uncompleted, 2 wrong.
                Select Case a.ClueState
                    Case Common.ClueState.Completed
                        .WriteAttributeString("s", "0")
                    Case Common.ClueState.Uncompleted
                        .WriteAttributeString("s", "1")
                    Case Common.ClueState.Wrong
                        .WriteAttributeString("s", "2")
                End Select
                .WriteString(a.Text)
                .WriteEndElement()
            Next

            .WriteEndElement()

            ' Down clue
            .WriteStartElement("down")

            For Each d In Me._cluesDown.GetAllClues
                .WriteStartElement("clue")
                Select Case d.ClueState
                    Case Common.ClueState.Completed
                        .WriteAttributeString("s", "0")
                    Case Common.ClueState.Uncompleted
                        .WriteAttributeString("s", "1")
                    Case Common.ClueState.Wrong
                        .WriteAttributeString("s", "2")
                End Select
                .WriteString(d.Text)
                .WriteEndElement()
            Next

            .WriteEndElement()

            ' Notes
            .WriteElementString("notes", Me.puzzleNotes)

            ' End
            .WriteEndElement()
            .Close()
        End With
    End Sub

    ''' <summary>
    ''' Empties every unrevealed cell of the highlighted word, rechecks each cleared cell's crossing
    ''' clue, then rechecks the word's own clue once at the selected cell and refreshes both clue
    ''' lists.
    ''' </summary>
    Public Sub ClearSelection()
        Dim selections() As Int32 = Me.GetSelections
        ' removeAcross names the crossing direction, the opposite of the highlighted word's.
        Dim removeAcross As Boolean = Not Me.HighlightAcross

        Dim num As Int32

        For Each num In selections
            If _cells(num).CellState <> Common.CellState.Revealed Then
                Me.InsertLetter(num, " "c)
                Me.DrawCell(num)

                Me.CheckIfClueIsCompleted(num, removeAcross)
            End If
        Next

        Me.CheckIfClueIsCompleted(Me.SelectedCell, Not removeAcross)

        Me.Invalidate()

        RaiseEvent RefreshClueListView(True)
        RaiseEvent RefreshClueListView(False)
    End Sub

    ''' <summary>
    ''' Spreads text over the highlighted word from its first cell, one character per cell: letters
    ''' go in upper case, other characters leave their cell untouched, and text beyond the word's
    ''' length is dropped. E.g. AB-D on a five-cell word fills cells 1, 2 and 4 and leaves 3 and 5.
    ''' </summary>
    Public Sub Paste(ByVal text As String)
        If text.Length = 0 Then Exit Sub
        text = text.ToUpper
        Dim selections() As Int32 = Me.GetSelections
        Dim removeAcross As Boolean = Not Me.HighlightAcross
        Dim i As Int32

        For i = 0 To text.Length - 1
            If Char.IsLetter(text.Chars(i)) = True Then
                If Me.InsertLetter(selections(i), text.Chars(i)) = True Then
                    DrawCell(selections(i))
                    Me.CheckIfClueIsCompleted(selections(i), removeAcross)
                End If
            End If

            ' Stops once the last cell of the word has been used, so text longer than the word
            ' never indexes past selections.
            If i = selections.Length - 1 Then Exit For
        Next

        Me.CheckIfClueIsCompleted(Me.SelectedCell, Not removeAcross)

        RaiseEvent RefreshClueListView(True)
        RaiseEvent RefreshClueListView(False)
        Invalidate()

        Me.CheckIfCompleted()
    End Sub

    ''' <summary>
    ''' Returns the letters of the highlighted word in order, with a space for each empty cell.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim selections() As Int32 = Me.GetSelections
        Dim s As String
        Dim num As Int32

        For Each num In selections
            s += _cells(num).Letter
        Next

        Return s
    End Function

    Public ReadOnly Property ClueNo() As Int32
        Get
            Return Me.HighlightClueNo
        End Get
    End Property

    Public ReadOnly Property DirectionAcross() As Boolean
        Get
            Return Me.HighlightAcross
        End Get
    End Property

    ''' <summary>Checks all letters against the correct answers, and marks the incorrect letters
    ''' as wrong.</summary>
    Public Sub CheckAll()
        ' Marks every filled cell whose letter differs from its answer as Wrong and redraws it;
        ' the checked counter rises only for cells not already Wrong or Checked, and a message
        ' appears when nothing is wrong.
        Dim foundOne As Boolean = False
        Dim num As Int32

        ' Check all letters
        For num = 0 To _cells.Length - 1

            ' Check that letter has been inserted
            If _cells(num).Letter <> " "c Then

                ' Check if wrong and redraw
                If _cells(num).Letter <> _cells(num).Answer Then

                    ' If marker is not already wrong or checked then increment total checked
                    If _cells(num).CellState <> Common.CellState.Wrong AndAlso _cells(num).CellState <> Common.CellState.Checked Then Me._cellsCheckedTotal += 1

                    _cells(num).CellState = Common.CellState.Wrong
                    DrawCell(num)
                    foundOne = True
                End If
            End If
        Next

        If foundOne = False Then
            MsgBox("No incorrect letters", MsgBoxStyle.Information, "Mobile Crossword")
            Me.Focus()
        Else
            Invalidate()
        End If
    End Sub

    ''' <summary>Checks the current letter at the selected cell against the solution.  If the letter is incorrect then the cell will be marked
    ''' as wrong.</summary>
    Public Sub CheckLetter()
        ' A True result covers empty, revealed and correct cells alike; only a wrong letter
        ' refreshes both clue states.
        If Me.CheckLetter(Me.SelectedCell) = True Then
            MsgBox("Letter is correct.", MsgBoxStyle.Information, "Mobile Crossword")
            Me.Focus()
        Else
            Me.CheckIfClueIsCompleted(Me.SelectedCell, True)
            Me.CheckIfClueIsCompleted(Me.SelectedCell, False)

            Invalidate()
        End If
    End Sub

    ''' <summary>
    '''This function compares the answer against the letter currently at the cell
    '''passed in index.  If the letter and answer aren't the same then the cell is
    '''marked and redrawn as wrong.
    '''</summary>
    Protected Function CheckLetter(ByVal index As Int32) As Boolean
        ' Empty and revealed cells count as correct and are left as they are.
        If _cells(index).Letter = " "c Then Return True
        If _cells(index).CellState = Common.CellState.Revealed Then Return True

        If _cells(index).Answer <> _cells(index).Letter Then
            ' If marker is not already wrong or checked then increment total checked
            If _cells(index).CellState <> Common.CellState.Wrong Then
                If _cells(index).CellState <> Common.CellState.Checked Then
                    Me._cellsCheckedTotal += 1
                End If
                _cells(index).CellState = Common.CellState.Wrong
            End If

            Me.DrawCell(index)
            Return False
        End If

        Return True
    End Function

    ''' <summary>Checks the letters of the current selection against the solution of the current word.
    ''' Any incorrect letters will be marked as wrong.</summary>
    Public Sub CheckCurrentSelection()
        ' go through current highlighted word and check all cells
        Dim i As Int32 = DirectCast(Me._numberTable(Me.HighlightClueNo), Int32)
        ' foundOne stays True only while every cell of the word checks as correct; any wrong cell
        ' turns it False.
        Dim foundOne As Boolean = True

        If Me.HighlightAcross = True Then
            'current highlighted word/clue is an across one 
            Do
                If CheckLetter(i) = False Then
                    'CheckLetter returns true if cell value is empty or is correct 
                    _cells(i).CellState = Common.CellState.Wrong
                    foundOne = False
                End If

                i = i + 1
            Loop While i Mod Me.gridW <> 0 AndAlso _cells(i).CellType > Common.CellType.Black
        Else
            Do
                If CheckLetter(i) = False Then
                    _cells(i).CellState = Common.CellState.Wrong
                    foundOne = False
                End If

                i = i + Me.gridW
            Loop While i < _cells.Length AndAlso _cells(i).CellType > Common.CellType.Black
        End If

        If foundOne = True Then
            MsgBox("Current selection is correct.", MsgBoxStyle.Information, "Mobile Crossword")
            Me.Focus()
        Else
            Invalidate()
        End If
    End Sub

    ''' <summary>
    '''If all letters are solved correctly, then the puzzle is completed and a complete event is raised.
    '''</summary>
    Protected Sub CheckIfCompleted()
        ' finished guards the event, so OnCompleted is raised once until Clear resets it.
        If Me.finished = False AndAlso _cellsCorrectTotal = _cellsBlankTotal Then
            Me.finished = True

            RaiseEvent OnCompleted()
        End If
    End Sub

    ''' <summary>
    ''' Same test as CheckIfCompleted, but it sets finished without raising OnCompleted.
    ''' </summary>
    Public Function IsCompleted() As Boolean
        If Me.finished = False AndAlso Me._cellsCorrectTotal = Me._cellsBlankTotal Then
            Me.finished = True
        End If

        Return finished
    End Function

    Public ReadOnly Property Completed() As Boolean
        Get
            Return Me.finished
        End Get
    End Property

    ''' <summary>
    ''' Reveals the selected cell; both clue states are refreshed only when the cell changed.
    ''' </summary>
    Public Sub RevealLetter()
        If Me.RevealLetter(Me.SelectedCell) = True Then
            Me.CheckIfClueIsCompleted(Me.SelectedCell, True)
            Me.CheckIfClueIsCompleted(Me.SelectedCell, False)

            Invalidate()
        End If
    End Sub

    ''' <summary>Replaces the letter at the given cell with the correct answer, and 
    ''' marks the cell as revealed.</summary>
    Private Function RevealLetter(ByVal index As Int32) As Boolean
        ' Returns False when the letter already matches the answer, which includes any cell
        ' revealed before. Otherwise the answer goes in through InsertLetter so the counters stay
        ' right, and the cell is marked Revealed and pen, counted, and tested for completion.
        If _cells(index).Answer = _cells(index).Letter Then Return False

        If Not Me.InsertLetter(index, _cells(index).Answer) Then Return False

        _cells(index).CellState = Common.CellState.Revealed
        _cells(index).Pen = True
        Me.DrawCell(index)

        Me._cellsRevealedTotal += 1

        ' Final check to see if puzzle is solved
        Me.CheckIfCompleted()
        Return True
    End Function

    ''' <summary>Replaces the letters of the current selection with the correct answer
    ''' and marks those cells as revealed.  If all the letters in the current selection
    ''' are already correct then no action is taken.  If any currently blank cells are
    ''' part of the selection, then those also have the solutions in.</summary>
    Public Sub RevealCurrentSelection()
        ' Reveal all letters in selection
        Dim i As Int32 = DirectCast(Me._numberTable(Me.HighlightClueNo), Int32)
        ' found records whether any cell changed. Each changed cell refreshes its crossing clue,
        ' and the word's own clue is set Completed whether or not anything changed.
        Dim found As Boolean = False

        If Me.HighlightAcross = True Then
            'reveal across word
            Do
                If RevealLetter(i) = True Then
                    Me.CheckIfClueIsCompleted(i, False)
                    found = True
                End If

                i = i + 1
            Loop While i Mod Me.gridW <> 0 AndAlso _cells(i).CellType > Common.CellType.Black

            If _cluesAcross.GetClue(Me.HighlightClueNo).ClueState <> Common.ClueState.Completed Then
                _cluesAcross.GetClue(Me.HighlightClueNo).ClueState = Common.ClueState.Completed
                RaiseEvent RefreshClueListView(True)
            End If
        Else
            Do
                If RevealLetter(i) = True Then
                    Me.CheckIfClueIsCompleted(i, True)
                    found = True
                End If

                i = i + Me.gridW
            Loop While i < _cells.Length AndAlso _cells(i).CellType > Common.CellType.Black
            If _cluesDown.GetClue(Me.HighlightClueNo).ClueState <> Common.ClueState.Completed Then
                _cluesDown.GetClue(Me.HighlightClueNo).ClueState = Common.ClueState.Completed
                RaiseEvent RefreshClueListView(False)
            End If
        End If

        If found = False Then
            MsgBox("Current selection is correct.", MsgBoxStyle.Information, "Mobile Crossword")
            Me.Focus()
        Else
            Invalidate()
        End If
    End Sub

    ''' <summary>
    '''Replaces all letters in the puzzle that are wrong with the solution to that cell, and marks those cells 
    '''as revealed.  This has the effect that after invoking this method, all letters in the grid will
    '''match the solutions. 
    '''</summary>
    Public Sub RevealIncorrectLetters()
        ' Only filled cells are passed to RevealLetter, which skips correct ones, so empty cells
        ' stay empty here.
        Dim foundOne As Boolean = False
        Dim num As Int32

        ' Check all letters
        For num = 0 To _cells.Length - 1

            ' Check that letter has been inserted
            If _cells(num).Letter <> " "c Then

                ' Check if wrong and redraw
                If RevealLetter(num) Then
                    foundOne = True
                End If
            End If
        Next

        If foundOne = False Then
            MsgBox("No incorrect letters", MsgBoxStyle.Information, "Mobile Crossword")
            Me.Focus()
        Else
            Invalidate()

            Me.CheckIfCompleted()
        End If
    End Sub

    ''' <summary>
    '''Replaces the letters of the whole grid with the answers, and the cells are marked as revealed.
    ''' If all the letters in the grid are correct then no action is taken.</summary>
    Public Sub RevealCompleteSolution()
        Dim foundOne As Boolean = False
        Dim i As Int32

        ' Reveal all letters
        For i = 0 To _cells.Length - 1
            ' AndAlso stops early, so InsertLetter runs only for letter cells whose letter differs
            ' from the answer, and only those cells are marked Revealed and counted.
            If _cells(i).CellType = Common.CellType.Blank AndAlso _cells(i).Letter <> _cells(i).Answer AndAlso InsertLetter(i, _cells(i).Answer) Then ' If letter has changed then...
                _cells(i).CellState = Common.CellState.Revealed
                _cells(i).Pen = True
                DrawCell(i)

                Me._cellsRevealedTotal += 1

                foundOne = True
            End If
        Next

        ' All clues are marked Completed even when no cell changed.
        For Each c As Common.Clue In _cluesAcross.GetAllClues
            c.ClueState = Common.ClueState.Completed
        Next

        For Each c As Common.Clue In _cluesDown.GetAllClues
            c.ClueState = Common.ClueState.Completed
        Next

        If foundOne = False Then
            MsgBox("No incorrect letters", MsgBoxStyle.Information, "Mobile Crossword")
            Me.Focus()
        Else
            Invalidate()

            ' Final check to see if puzzle is solved
            Me.CheckIfCompleted()

            RaiseEvent RefreshClueListView(True)
            RaiseEvent RefreshClueListView(False)
        End If
    End Sub

    Public Property CellsBlankTotal() As Int32
        Get
            Return _cellsBlankTotal
        End Get
        Set(ByVal Value As Int32)
            _cellsBlankTotal = Value
        End Set
    End Property

    Public Property CellsEmptyTotal() As Int32
        Get
            Return _cellsEmptyTotal
        End Get
        Set(ByVal Value As Int32)
            _cellsEmptyTotal = Value
        End Set
    End Property

    Public Property CellsCorrectTotal() As Int32
        Get
            Return _cellsCorrectTotal
        End Get
        Set(ByVal Value As Int32)
            Me._cellsCorrectTotal = Value
        End Set
    End Property

    Public Property CellsCheckedTotal() As Int32
        Get
            Return Me._cellsCheckedTotal
        End Get
        Set(ByVal Value As Int32)
            Me._cellsCheckedTotal = Value
        End Set
    End Property

    Public Property CellsRevealedTotal() As Int32
        Get
            Return Me._cellsRevealedTotal
        End Get
        Set(ByVal Value As Int32)
            Me._cellsRevealedTotal = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the indices of the highlighted word's cells in order from its first cell, by the
    ''' same walk as DoHighlightCells, e.g. an across word from 10 in a 15-wide row with black at 14
    ''' gives 10 to 13.
    ''' </summary>
    Private Function GetSelections() As Int32()
        Dim vals As ArrayList = New ArrayList
        Dim num As Int32 = DirectCast(Me._numberTable(Me.ClueNo), Int32)

        If Me.HighlightAcross = True Then
            Do
                vals.Add(num)
                num += 1
            Loop While num Mod Me.gridW <> 0 AndAlso _cells(num).CellType > Common.CellType.Black
        Else
            Do
                vals.Add(num)
                num = num + Me.gridW
            Loop While num < _cells.Length AndAlso _cells(num).CellType > Common.CellType.Black
        End If

        ' Using Count - 1 as the upper bound makes an array of exactly Count entries.
        Dim selections(vals.Count - 1) As Int32

        Array.Copy(vals.ToArray(), 0, selections, 0, vals.Count)

        Return selections
    End Function

    Public Function CanCheckLetter() As Boolean
        ' Each Can function returns False once the puzzle is finished or has no answers, and
        ' otherwise reports whether its command would find a cell to act on.
        If Me.Completed = True OrElse Me._hasAnswers = False Then Return False
        ' A cell that is empty, revealed or already Wrong has nothing left to check.
        If _cells(Me.SelectedCell).Letter = " "c OrElse _cells(Me.SelectedCell).CellState = Common.CellState.Revealed OrElse _cells(Me.SelectedCell).CellState = Common.CellState.Wrong Then
            Return False
        End If

        Return True
    End Function

    Public Function CanCheckSelection() As Boolean
        If Me.Completed = True OrElse Me._hasAnswers = False Then Return False
        Dim selections() As Int32 = Me.GetSelections
        Dim num As Int32

        For Each num In selections
            If _cells(num).Letter <> " "c AndAlso _cells(num).CellState <> Common.CellState.Revealed AndAlso _cells(num).CellState <> Common.CellState.Wrong Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Function CanCheckAllLetters() As Boolean
        If Me.Completed = True OrElse Me._hasAnswers = False Then Return False
        Dim c As Puzzle.Cell

        For Each c In _cells
            If c.Letter <> " "c AndAlso c.CellState <> Common.CellState.Revealed AndAlso c.CellState <> Common.CellState.Wrong Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Function CanRevealLetter() As Boolean
        If Me.Completed = True OrElse Me._hasAnswers = False Then Return False
        ' Any unrevealed cell can be revealed, whether empty or filled.
        If _cells(Me.SelectedCell).CellState = Common.CellState.Revealed Then Return False

        Return True
    End Function

    Public Function CanRevealSelection() As Boolean
        If Me.Completed = True OrElse Me._hasAnswers = False Then Return False
        Dim selections() As Int32 = Me.GetSelections
        Dim num As Int32

        For Each num In selections
            If _cells(num).CellState <> Common.CellState.Revealed Then Return True
        Next

        Return False
    End Function

    Public Function Loaded() As Boolean
        ' A grid counts as loaded once its width is above 0.
        Return (Me.gridW > 0)
    End Function

    ''' <summary>
    ''' Restores and re-highlights the current word, which moves the selection to the word's first
    ''' cell, then redraws the whole grid with freshly made brushes.
    ''' </summary>
    Public Sub RefreshGrid()
        Me.ResetSelectedCells()
        Me.HighLightClueCells(Me.HighlightClueNo, Me.HighlightAcross)
        Me.DrawGrid()
        Invalidate()
    End Sub
#End Region

#Region "Properties"
    Protected Property LetterFont() As Font
        Get
            Return _letterFont
        End Get
        Set(ByVal Value As Font)
            Me._letterFont = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter only stores the index; highlighting, drawing and scrolling are up to the caller.
    ''' </summary>
    Protected Property SelectedCell() As Int32
        Get
            Return _selectedCell
        End Get
        Set(ByVal Value As Int32)
            Me._selectedCell = Value
        End Set
    End Property

    Protected Property CellSize() As Int32
        Get
            Return _cellSize
        End Get
        Set(ByVal Value As Int32)
            Me._cellSize = Value
        End Set
    End Property

    Protected Property TriangleWidth() As Int32
        Get
            Return triangleSize
        End Get
        Set(ByVal Value As Int32)
            triangleSize = Value
        End Set
    End Property

    Protected Property LetterOffsetY() As Int32
        Get
            Return Me._letterOffsetY
        End Get
        Set(ByVal Value As Int32)
            Me._letterOffsetY = Value
        End Set
    End Property

    Protected Property NumberFont() As Font
        Get
            Return _numberFont
        End Get
        Set(ByVal Value As Font)
            _numberFont = Value
        End Set
    End Property

    Protected Property NumberFontLocation() As Point
        Get
            Return _numberFontLocation
        End Get
        Set(ByVal Value As Point)
            Me._numberFontLocation = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only; it turns the check and reveal commands on or off through the Can functions.
    ''' </summary>
    Protected WriteOnly Property HasAnswers() As Boolean
        Set(ByVal Value As Boolean)
            Me._hasAnswers = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' One grid square: shown letter, answer, marker state, pen or pencil, type, clue number and
    ''' background colour, which also carries the highlight.
    ''' </summary>
    Public Class Cell
#Region "Private fields"
        ''' <summary>
        ''' A space means the cell is empty; every emptiness test in Puzzle compares with a space.
        ''' </summary>
        Private letterCell As Char
        Private answerCell As Char

        Private cellStateCell As Common.CellState = Common.CellState.None
        Private cellPen As Boolean = True
        Private cellTypeCell As Common.CellType
        ''' <summary>
        ''' 0 means no clue number is drawn in the cell.
        ''' </summary>
        Private cellNumberCell As Integer
        ''' <summary>
        ''' White is the colour DoHighlightCells treats as unshaded when choosing the light or the
        ''' dark word highlight.
        ''' </summary>
        Private cellBackColor As Color = Color.White
#End Region

        ''' <summary>
        ''' Builds a letter cell from a stored letter; a lower-case letter means pencil and is kept
        ''' in upper case.
        ''' </summary>
        Friend Sub New(ByVal letter As Char)
            Me.cellTypeCell = Common.CellType.Blank

            ' Lower case letters are written in pencil
            If Char.IsLower(letter) Then
                Me.letterCell = Char.ToUpper(letter)
                Me.cellPen = False
            Else
                Me.letterCell = letter
                Me.answerCell = " "c
            End If
        End Sub

        ''' <summary>
        ''' A cell built without a letter is black.
        ''' </summary>
        Friend Sub New()
            Me.cellTypeCell = Common.CellType.Black
        End Sub

#Region "Object Properties (accessor methods)"
        Public Property Letter() As Char
            Get
                Return letterCell
            End Get
            Set(ByVal Value As Char)
                letterCell = Value
            End Set
        End Property

        Public Property Number() As Int32
            Get
                Return cellNumberCell
            End Get
            Set(ByVal Value As Int32)
                cellNumberCell = Value
            End Set
        End Property

        Public Property Answer() As Char
            Get
                Return answerCell
            End Get
            Set(ByVal Value As Char)
                answerCell = Value
            End Set
        End Property

        Friend Property CellState() As Common.CellState
            Get
                Return cellStateCell
            End Get
            Set(ByVal Value As Common.CellState)
                cellStateCell = Value
            End Set
        End Property

        Public Property Pen() As Boolean
            Get
                Return cellPen
            End Get
            Set(ByVal Value As Boolean)
                cellPen = Value
            End Set
        End Property

        Friend Property CellType() As Common.CellType
            Get
                Return cellTypeCell
            End Get
            Set(ByVal Value As Common.CellType)
                cellTypeCell = Value
            End Set
        End Property

        Public Property BackColor() As Color
            Get
                Return cellBackColor
            End Get
            Set(ByVal Value As Color)
                cellBackColor = Value
            End Set
        End Property
#End Region
    End Class
End Class
