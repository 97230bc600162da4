''' <summary>
''' Holds the program's display and input settings and keeps them in a .config XML file in the
''' startup folder. The constructor reads that file if it exists and falls back to fixed defaults
''' when it is missing or a read fails; in the second case Read has already deleted it. Read and
''' Write match attributes by position rather than by name, so their two lists must stay in the same
''' order. The properties only get and set fields, and nothing reaches disk until Write is called.
''' </summary>
Public Class Options

    ''' <summary>
    ''' Compared with the version attribute on read; any other value makes Read fail, delete the
    ''' file and leave the defaults in place.
    ''' </summary>
    Private Const NODE_VERSION As Single = 1.0F
    Private ReadOnly cfgFilename As String

    ' Declare private variables that hold the values of the settings
    Private showVsb_v As Boolean
    Private showHsb_v As Boolean
    Private lastPuzzle_v As String
    Private zoom_v As Integer
    Private skipTNB_v As Boolean
    Private showIncorrect_v As Boolean
    Private displayLV_v As Integer
    Private deleteAfterConversion_v As Boolean
    Private curLetterHighlight_v As Color
    Private curWordHighlight_v As Color
    ''' <summary>
    ''' Neither read nor written in the file, so it is YellowGreen after every construction.
    ''' </summary>
    Private CurrentWordHighlightDark_v As Color
    Private penColor_v As Color
    Private pencilColor_v As Color
    Private numbersColor_v As Color
    Private clueboxAlignTop_v As Boolean

    Sub New()
        ' The path is fixed here and shared by Read, Write and the delete on a failed read.
        cfgFilename = [Const].STARTUP_PATH & "\" & [Const].APP_NAME & ".config"

        ' -------------------------------------------------------------------------------->
        ' CONFIG FILE VERSIONING WARNING
        ' -------------------------------------------------------------------------------->
        ' Bump up NODE_VERSION if you decide to add or remove configurable options!
        ' When NODE_VERSION is higher than the version of the .config file, it will be
        ' rewritten with default values.
        ' -------------------------------------------------------------------------------->

        ' Define the default .config file settings
        CurrentWordHighlightDark_v = Color.YellowGreen

        ' Read in settings
        Dim readOk As Boolean
        ' A missing file and a failed read lead to the same defaults below.
        If IO.File.Exists(cfgFilename) Then
            readOk = Read()
        Else
            readOk = False
        End If

        If readOk = False Then
            ' any problems reading config: reset defaults
            showVsb_v = True
            showHsb_v = True
            lastPuzzle_v = ""
            ' 75 is one of the three zoom values Read accepts: 50, 75 and 100.
            zoom_v = 75
            skipTNB_v = True
            showIncorrect_v = False
            ' 0 lies within the 0 to 2 range Read accepts for this field.
            displayLV_v = 0
            deleteAfterConversion_v = False

            curLetterHighlight_v = Color.LightPink
            curWordHighlight_v = Color.Yellow
            CurrentWordHighlightDark_v = Color.YellowGreen
            penColor_v = Color.Black
            pencilColor_v = Color.Gray
            numbersColor_v = Color.Purple

            clueboxAlignTop_v = True
        End If
    End Sub

    Private Function Read() As Boolean
        ' XmlTextReader opens the file by name; both exit paths close it, and the error path
        ' deletes the file only after closing it.
        Dim xmlReader As New Xml.XmlTextReader(cfgFilename)
        xmlReader.XmlResolver = Nothing
        xmlReader.WhitespaceHandling = Xml.WhitespaceHandling.None
        Try
            ' Retrieve the values of settings from the .config file
            While xmlReader.Read()
                ' Only the appSettings element is used. Its values are taken by attribute
                ' position, and only the last attribute's name is checked.
                Select Case xmlReader.Name
                    Case "appSettings"
                        xmlReader.MoveToFirstAttribute()
                        ' The first attribute must equal NODE_VERSION: Write stores CStr(1.0F),
                        ' which is "1", and Convert.ToSingle reads it back as 1.0.
                        If Convert.ToSingle(xmlReader.Value) <> NODE_VERSION Then
                            Throw New Exception
                        Else
                            xmlReader.MoveToNextAttribute()
                            lastPuzzle_v = xmlReader.Value
                            xmlReader.MoveToNextAttribute()
                            ' Flags are stored as 0 or 1: Convert.ToInt16("1") gives 1, which
                            ' Convert.ToBoolean turns into True.
                            showVsb_v = Convert.ToBoolean(Convert.ToInt16(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            showHsb_v = Convert.ToBoolean(Convert.ToInt16(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            zoom_v = Convert.ToInt16(xmlReader.Value)
                            ' Any zoom other than 50, 75 or 100 aborts the read, which deletes the
                            ' file and restores the defaults.
                            If zoom_v <> 50 AndAlso zoom_v <> 75 AndAlso zoom_v <> 100 Then Throw New ApplicationException
                            xmlReader.MoveToNextAttribute()
                            skipTNB_v = Convert.ToBoolean(Convert.ToInt16(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            showIncorrect_v = Convert.ToBoolean(Convert.ToInt16(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            displayLV_v = Convert.ToInt16(xmlReader.Value)
                            ' displayInListView must be 0, 1 or 2.
                            If displayLV_v < 0 OrElse displayLV_v > 2 Then Throw New ApplicationException
                            xmlReader.MoveToNextAttribute()
                            deleteAfterConversion_v = Convert.ToBoolean(Convert.ToInt16(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            ' Colours are signed ARGB integers: Color.Black is written as
                            ' -16777216, which Integer.Parse accepts and FromArgb turns back into
                            ' opaque black.
                            curLetterHighlight_v = Color.FromArgb(Integer.Parse(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            curWordHighlight_v = Color.FromArgb(Integer.Parse(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            penColor_v = Color.FromArgb(Integer.Parse(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            pencilColor_v = Color.FromArgb(Integer.Parse(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            numbersColor_v = Color.FromArgb(Integer.Parse(xmlReader.Value))
                            xmlReader.MoveToNextAttribute()
                            ' Unlike the other flags, clueboxAlignTop is stored as the text True
                            ' or False, because Write applies CStr to the Boolean.
                            clueboxAlignTop_v = Convert.ToBoolean(xmlReader.Value)
                            ' Checking the last attribute's name catches a list whose positions
                            ' have shifted.
                            If xmlReader.Name <> "clueboxAlignTop" Then Throw New ApplicationException
                        End If
                End Select
            End While
        Catch ex As Exception
            ' If there are any problems remove the .config file
            xmlReader.Close()
            ' Any exception removes the config, so the next start begins from defaults.
            IO.File.Delete(cfgFilename)
            Return False
        End Try
        xmlReader.Close()
        Return True
    End Function

    ''' <summary>
    ''' Overwrites the file with XML built by concatenation. The attribute order here must match the
    ''' positional reads in Read. Returns True once the file is written.
    ''' </summary>
    Public Function Write() As Boolean
        ' File.CreateText creates or truncates the file, so every setting is rewritten on each
        ' call.
        Dim myFile As IO.StreamWriter = IO.File.CreateText(cfgFilename)
        With myFile
            .WriteLine("<configuration>")

            ' Store the values in the .config file
            .WriteLine("<appSettings version=""" & CStr(NODE_VERSION) & """")
            ' The path is escaped, as &, " and < are ordinary in file names but not in XML.
            .WriteLine(" lastPuzzle=""" & Security.SecurityElement.Escape(lastPuzzle_v) & """")
            .WriteLine(" vsb=""" & CStr(Convert.ToInt16(showVsb_v)) & """")
            .WriteLine(" hsb=""" & CStr(Convert.ToInt16(showHsb_v)) & """")
            .WriteLine(" zoom=""" & CStr(Convert.ToInt16(zoom_v)) & """")
            ' This value comes from GameOptions.SkipToNextBlank, not from this instance's
            ' skipTNB_v field.
            .WriteLine(" skipToNextBlank=""" & CStr(Convert.ToInt16(GameOptions.SkipToNextBlank)) & """")
            .WriteLine(" ShowIncorrect=""" & CStr(Convert.ToInt16(showIncorrect_v)) & """")
            ' Written as plain digits, matching the Int16 parse in Read.
            .WriteLine(" displayInListView=""" & displayLV_v.ToString & """")
            .WriteLine(" deleteAfterConversion=""" & CStr(Convert.ToInt16(deleteAfterConversion_v)) & """")
            ' ToArgb gives the signed 32-bit value that Read passes to Integer.Parse.
            .WriteLine(" currentLetterHightlight=""" & CStr(curLetterHighlight_v.ToArgb) & """")
            .WriteLine(" currentWordHightlight=""" & CStr(curWordHighlight_v.ToArgb) & """")
            .WriteLine(" penColor=""" & CStr(penColor_v.ToArgb) & """")
            .WriteLine(" pencilColor=""" & CStr(pencilColor_v.ToArgb) & """")
            .WriteLine(" numbersColor=""" & CStr(numbersColor_v.ToArgb) & """")
            ' CStr on a Boolean writes True or False, the text Convert.ToBoolean reads back.
            .WriteLine(" clueboxAlignTop=""" & CStr(clueboxAlignTop_v) & """")
            .WriteLine("/>")

            .WriteLine("</configuration>")
            .Flush()
            .Close()
        End With
        ' An I/O failure reaches the caller as an exception, never as False.
        Return True
    End Function

    ' ======================================================================
    ' PROPERTIES
    ' ======================================================================
    Public Property LastPuzzle() As String
        Get
            Return lastPuzzle_v
        End Get
        Set(ByVal Value As String)
            lastPuzzle_v = Value
        End Set
    End Property

    Public Property ShowVsb() As Boolean
        Get
            Return showVsb_v
        End Get
        Set(ByVal Value As Boolean)
            showVsb_v = Value
        End Set
    End Property

    Public Property ShowHsb() As Boolean
        Get
            Return showHsb_v
        End Get
        Set(ByVal Value As Boolean)
            showHsb_v = Value
        End Set
    End Property

    ''' <summary>
    ''' No range check here; a value other than 50, 75 or 100 is saved by Write but rejected by Read
    ''' at the next start, which resets every setting.
    ''' </summary>
    Public Property Zoom() As Integer
        Get
            Return zoom_v
        End Get
        Set(ByVal Value As Integer)
            zoom_v = Value
        End Set
    End Property

    ''' <summary>
    ''' Write stores GameOptions.SkipToNextBlank for this setting, not this property's field.
    ''' </summary>
    Public Property SkipToNextBlank() As Boolean
        Get
            Return skipTNB_v
        End Get
        Set(ByVal Value As Boolean)
            skipTNB_v = Value
        End Set
    End Property

    Public Property ShowIncorrect() As Boolean
        Get
            Return showIncorrect_v
        End Get
        Set(ByVal Value As Boolean)
            showIncorrect_v = Value
        End Set
    End Property

    ''' <summary>
    ''' Read accepts only 0 to 2, so any other value set here resets every setting at the next
    ''' start.
    ''' </summary>
    Public Property DisplayInListView() As Integer
        Get
            Return displayLV_v
        End Get
        Set(ByVal Value As Integer)
            displayLV_v = Value
        End Set
    End Property

    ''' <summary>
    ''' The plain-text loader checks GameOptions.DeleteAfterConversion to decide whether to save the
    ''' converted puzzle and delete its source.
    ''' </summary>
    Public Property DeleteAfterConversion() As Boolean
        Get
            Return deleteAfterConversion_v
        End Get
        Set(ByVal Value As Boolean)
            deleteAfterConversion_v = Value
        End Set
    End Property

    Public Property CurrentLetterHighlight() As Color
        Get
            Return curLetterHighlight_v
        End Get
        Set(ByVal Value As Color)
            curLetterHighlight_v = Value
        End Set
    End Property

    Public Property CurrentWordHighlight() As Color
        Get
            Return curWordHighlight_v
        End Get
        Set(ByVal Value As Color)
            curWordHighlight_v = Value
        End Set
    End Property

    ''' <summary>
    ''' Not stored by Write, so a value set here lasts only until the program restarts.
    ''' </summary>
    Public Property CurrentWordHighlightDark() As Color
        Get
            Return CurrentWordHighlightDark_v
        End Get
        Set(ByVal Value As Color)
            CurrentWordHighlightDark_v = Value
        End Set
    End Property

    Public Property PenColor() As Color
        Get
            Return penColor_v
        End Get
        Set(ByVal Value As Color)
            penColor_v = Value
        End Set
    End Property

    Public Property PencilColor() As Color
        Get
            Return pencilColor_v
        End Get
        Set(ByVal Value As Color)
            pencilColor_v = Value
        End Set
    End Property

    Public Property NumbersColor() As Color
        Get
            Return numbersColor_v
        End Get
        Set(ByVal Value As Color)
            numbersColor_v = Value
        End Set
    End Property

    Public Property ClueboxAlignTop() As Boolean
        Get
            Return clueboxAlignTop_v
        End Get
        Set(ByVal Value As Boolean)
            clueboxAlignTop_v = Value
        End Set
    End Property

End Class
