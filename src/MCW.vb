' Holds application-wide constants, the puzzle enumerations, the Clue type and shared helpers,
' together with the coredll calls those helpers need. The Const class derives its paths from the
' running assembly's name and folder and from the user's documents folder. Those values are
' therefore fixed once the class is first used. GameOptions, BFR and RC4Crypto are module-level
' state created with the module and shared by all callers.
Imports System.IO
Imports System.Reflection
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Module MCW
    Public Class [Const]
        Public Shared ReadOnly APP_NAME As String = Assembly.GetExecutingAssembly.GetName().Name
        ''' <summary>
        ''' CodeBase is a URI, so Uri.LocalPath turns it into a file path before GetDirectoryName
        ''' drops the file name; an assembly at \Program Files\App\App.exe yields \Program
        ''' Files\App.
        ''' </summary>
        Public Shared ReadOnly STARTUP_PATH As String = Path.GetDirectoryName(New Uri(Assembly.GetExecutingAssembly.GetName().CodeBase).LocalPath)
        Public Shared ReadOnly HELP_FILE As String = "\Windows\" & APP_NAME & ".htm"
        Public Shared ReadOnly REG_FILE As String = STARTUP_PATH & "\" & APP_NAME & ".reg"
        Public Shared ReadOnly MCW_PUZZLE_VERSION As Integer = 100
        ''' <summary>
        ''' Calls GetSpecialFolderPath during static initialization and appends a subfolder named
        ''' after the assembly.
        ''' </summary>
        Public Shared ReadOnly DOCUMENT_FOLDER As String = GetSpecialFolderPath() & "\" & APP_NAME
        Public Shared ReadOnly ACROSSLITE_EXTENSION As String = "puz"
    End Class

#Region " Enumerations "

    Public Enum CellType
        [Empty]
        Black
        Blank
        Image
    End Enum

    Public Enum CellState
        None
        Wrong
        Checked
        Revealed
    End Enum

    Public Enum ClueState
        Uncompleted
        Completed
        Wrong
    End Enum

    ''' <summary>
    ''' CSIDL_PERSONAL is the shell identifier for the user's documents folder.
    ''' </summary>
    Private Enum SpecialDirectories As Integer
        CSIDL_PERSONAL = 5
    End Enum
#End Region

#Region " Classes "

    ''' <summary>
    ''' A clue's number and text are fixed at construction. Only its state changes, starting at
    ''' Uncompleted and settable only inside this assembly because the setter is Friend.
    ''' </summary>
    Public Class Clue
        Private _clueNo As Integer
        Private _text As String
        Private _state As ClueState
        Private _isHidden As Boolean = False

        Public Sub New(ByVal clueNo As Integer, ByVal text As String)
            _clueNo = clueNo
            _text = text
            _state = ClueState.Uncompleted
        End Sub

        Public ReadOnly Property ClueNo() As Integer
            Get
                Return _clueNo
            End Get
        End Property

        Public ReadOnly Property Text() As String
            Get
                Return _text
            End Get
        End Property

        Friend Property ClueState() As ClueState
            Get
                Return _state
            End Get
            Set(ByVal Value As ClueState)
                _state = Value
            End Set
        End Property

    End Class

#End Region

#Region " Public Methods "

    Public GameOptions As New Options

    ''' <summary>
    ''' Finds a public static field with exactly this name and returns its value boxed, so
    ''' EnumParse("Black", GetType(CellType)) returns CellType.Black as Object. An unknown name
    ''' returns Nothing instead of throwing.
    ''' </summary>
    Public Function EnumParse(ByVal enumName As String, ByVal type As Type) As Object
        Dim objField As System.Reflection.FieldInfo = type.GetField(enumName, System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
        If objField IsNot Nothing Then
            Return objField.GetValue(Nothing)
        End If
        Return Nothing
    End Function

    Public BFR As Integer = 0

    ''' <summary>
    ''' Matches a top-level window by exact title with any class and brings it to the front; when no
    ''' window matches, nothing happens.
    ''' </summary>
    Public Sub Activate(ByVal formTitle As String)
        Dim ptr As IntPtr
        ptr = FindWindow(Nothing, formTitle)
        If Not ptr.Equals(IntPtr.Zero) Then
            SetForegroundWindow(ptr)
        End If
    End Sub

    Public RC4Crypto As New OwnerKeyCipher

    Private Function GetSpecialFolderPath() As String
        ' The native call writes the path into this 255-character buffer in place. The path ends
        ' at the first null character, which is where the trimming below cuts it.
        Dim specialDirectoryPath As String = (New String(" "c, 255))
        SHGetSpecialFolderPath(0, specialDirectoryPath, SpecialDirectories.CSIDL_PERSONAL, False)
        Dim terminatorPos As Integer = specialDirectoryPath.IndexOf(Microsoft.VisualBasic.Chr(0))
        If terminatorPos > -1 Then
            specialDirectoryPath = specialDirectoryPath.Substring(0, terminatorPos)
        End If
        Return (specialDirectoryPath)
    End Function

#Region "Win API Functions"
    ''' <summary>
    ''' Unicode marshaling passes the buffer as UTF-16, matching the coredll wide-character API.
    ''' </summary>
    <DllImport("coredll.dll", CharSet:=CharSet.Unicode)> _
    Private Function SHGetSpecialFolderPath(ByVal hwndOwner As Integer, ByVal lpszPath As String, ByVal nFolder As SpecialDirectories, ByVal fCreate As Boolean) As Boolean
    End Function

    ' Not a Declare: Mono cannot pass a Nothing class name as the string reference a Declare makes.
    <DllImport("CoreDll.dll")> _
    Private Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    Private Declare Function SetForegroundWindow Lib "CoreDll.dll" (ByVal hWnd As IntPtr) As Boolean

#End Region

#End Region

End Module
