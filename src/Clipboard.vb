''' <summary>
''' Wraps the coredll clipboard calls for Unicode text, and forwards edit commands to whichever
''' window has focus. SetData and GetData each open the clipboard with no owner window, work only on
''' the CF_UNICODETEXT format and close it again before returning, so callers must not hold the
''' clipboard open around them. The TextBox methods send standard edit messages to the GetFocus
''' handle. They therefore act on the focused control rather than a chosen one. A failed interop
''' call becomes -1 or False rather than an exception.
''' </summary>
Public Module Clipboard
    ''' <summary>
    ''' Standard clipboard format number for null-terminated UTF-16 text, the only format this
    ''' module reads or writes.
    ''' </summary>
    Public Const CF_UNICODETEXT = 13

    ''' <summary>
    ''' Standard edit-control messages; the receiving control performs the cut, copy or paste itself
    ''' through the system clipboard, not through SetData or GetData.
    ''' </summary>
    Private Const WM_CUT As Integer = &H300
    Private Const WM_COPY As Integer = &H301
    Private Const WM_PASTE As Integer = &H302
    Private Const WM_CLEAR As Integer = &H303
    Private Const WM_UNDO As Integer = &H304
    Private Const EM_CANUNDO As Integer = &HC6

    Public Declare Function GetFocus Lib "Coredll" () As IntPtr

    Private Declare Function SendMessage Lib "Coredll" (ByVal hWnd As IntPtr, _
                                                        ByVal wMsg As Integer, _
                                                        ByVal wParam As Int32, _
                                                        ByVal lParam As Int32) As IntPtr

    Private Declare Function OpenClipboard Lib "Coredll" (ByVal hWndNewOwner As IntPtr) As Boolean

    Private Declare Function CloseClipboard Lib "Coredll" () As Boolean

    Private Declare Function EmptyClipboard Lib "Coredll" () As Boolean

    Private Declare Function IsClipboardFormatAvailable Lib "Coredll" (ByVal format As Integer) As Boolean

    Private Declare Function GetClipboardData Lib "Coredll" (ByVal format As Integer) As IntPtr

    Private Declare Function SetClipboardData Lib "Coredll" (ByVal format As Integer, ByVal hMem As IntPtr) As IntPtr

    Private Declare Function LocalAlloc Lib "Coredll" (ByVal flags As Integer, ByVal bytes As Integer) As IntPtr

    Private Declare Function LocalFree Lib "Coredll" (ByVal hMem As IntPtr) As IntPtr

    Public ReadOnly Property IsDataAvailable() As Boolean
        Get
            ' Only checks for the format without opening the clipboard, so GetData still has to
            ' handle a failed open afterwards.
            Return IsClipboardFormatAvailable(CF_UNICODETEXT)
        End Get
    End Property

    ''' <summary>
    ''' Copies strText to the clipboard as CF_UNICODETEXT. Returns False when the clipboard cannot
    ''' be opened, the memory cannot be allocated or the data cannot be set.
    ''' </summary>
    Public Function SetData(ByVal strText As String) As Boolean
        Dim hMem As IntPtr

        ' If another window holds the clipboard open this fails, and nothing has been allocated or
        ' changed yet.
        If OpenClipboard(IntPtr.Zero) = False Then
            Return False
        End If
        ' The stored block must be null-terminated for readers such as GetData; for example "abc"
        ' becomes 4 characters, so 8 bytes are allocated below.
        strText &= Chr(0)
        ' Flag 0 requests fixed memory, so the returned handle is a direct pointer that
        ' Marshal.Copy can write to.
        hMem = LocalAlloc(0, 2 * strText.Length)
        If hMem.Equals(IntPtr.Zero) Then
            CloseClipboard()
            Return False
        End If

        ' Copies every character including the terminator, two bytes each, filling the allocation
        ' exactly.
        Runtime.InteropServices.Marshal.Copy(strText.ToCharArray, 0, hMem, strText.Length)
        ' Emptying between open and set removes every other format, so the new text fully replaces
        ' the old clipboard contents.
        EmptyClipboard()
        ' On success the system takes ownership of hMem, which is why it is freed below only when
        ' this call returns zero.
        Dim hResult As IntPtr = SetClipboardData(CF_UNICODETEXT, hMem)
        CloseClipboard()
        If hResult.Equals(IntPtr.Zero) Then
            LocalFree(hMem)
        End If
        Return Not hResult.Equals(IntPtr.Zero)
    End Function

    Public Function GetData() As String
        Dim hMem As IntPtr
        Dim sText As String

        If Not IsDataAvailable Then
            Return Nothing
        End If
        If OpenClipboard(IntPtr.Zero) = False Then
            Return Nothing
        End If

        hMem = GetClipboardData(CF_UNICODETEXT)
        If IntPtr.Size = 0.0 Then
            GetData = ""
            Exit Function
        End If

        ' Reads up to the first null character, which is the terminator SetData appends.
        sText = Runtime.InteropServices.Marshal.PtrToStringUni(hMem)

        ' Closing only after the string is copied matters, because the handle from
        ' GetClipboardData belongs to the clipboard and is only meant to be read while it is open.
        CloseClipboard()
        GetData = sText
    End Function

    ''' <summary>
    ''' Returns whatever the focused window answers to the message. The result is -1 when the call
    ''' throws; the message goes to any focused window, text box or not.
    ''' </summary>
    Public Function TextBoxCut() As IntPtr
        Try
            Dim ctrl As IntPtr = GetFocus()
            Return SendMessage(ctrl, WM_CUT, 0, 0)
        Catch ex As Exception
            Return New IntPtr(-1)
        End Try
    End Function

    Public Function TextBoxCopy() As IntPtr
        Try
            Dim ctrl As IntPtr = GetFocus()
            Return SendMessage(ctrl, WM_COPY, 0, 0)
        Catch ex As Exception
            Return New IntPtr(-1)
        End Try
    End Function

    Public Function TextBoxPaste() As IntPtr
        Try
            Dim ctrl As IntPtr = GetFocus()
            Return SendMessage(ctrl, WM_PASTE, 0, 0)
        Catch ex As Exception
            Return New IntPtr(-1)
        End Try
    End Function

    Public Function TextBoxClear() As IntPtr
        Try
            Dim ctrl As IntPtr = GetFocus()
            Return SendMessage(ctrl, WM_CLEAR, 0, 0)
        Catch ex As Exception
            Return New IntPtr(-1)
        End Try
    End Function

    Public Function TextBoxUndo() As IntPtr
        Try
            Dim ctrl As IntPtr = GetFocus()
            Return SendMessage(ctrl, WM_UNDO, 0, 0)
        Catch ex As Exception
            Return New IntPtr(-1)
        End Try
    End Function

    ''' <summary>
    ''' True only when the focused control answers EM_CANUNDO with a nonzero value; an exception
    ''' yields False.
    ''' </summary>
    Public Function TextBoxCanUndo() As Boolean
        Try
            Dim ctrl As IntPtr = GetFocus()
            Dim can As IntPtr = SendMessage(ctrl, EM_CANUNDO, 0, 0)
            Return can <> IntPtr.Zero
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
