''' <summary>
''' Plays a wave sound either from a file or from bytes in memory. A set fileName selects file mode.
''' </summary>
Public Structure Sound
    Private buffer() As Byte
    Private fileName As String
    Private flags As SoundFlag
    ''' <summary>
    ''' Asynchronous playback reads the bytes after PlaySound returns, so the last buffer played
    ''' stays pinned until the next one replaces it.
    ''' </summary>
    Private Shared pinnedBuffer As Runtime.InteropServices.GCHandle

    Private Enum SoundFlag
        SND_SYNC = &H0 ' play synchronously (default) 
        SND_ASYNC = &H1 ' play asynchronously 
        SND_NODEFAULT = &H2 ' silence (!default) if sound not found 
        SND_MEMORY = &H4 ' fszSound points to a memory file 
        SND_LOOP = &H8 ' loop the sound until next sndPlaySound 
        SND_NOSTOP = &H10 ' don't stop any currently playing sound 
        SND_NOWAIT = &H2000 ' don't wait if the driver is busy 
        SND_ALIAS = &H10000 ' name is a registry alias 
        SND_ALIAS_ID = &H110000 ' alias is a predefined ID 
        SND_FILENAME = &H20000 ' name is file name 
        SND_RESOURCE = &H40004 ' name is resource name or atom 
    End Enum

    Private Declare Function WCE_PlaySound Lib "CoreDll.dll" Alias "PlaySound" _
    (ByVal szSound As String, _
    ByVal hMod As IntPtr, _
    ByVal flags As Integer) As Integer

    Private Declare Function WCE_PlaySoundBytes Lib "CoreDll.dll" Alias "PlaySound" _
    (ByVal szSound() As Byte, _
    ByVal hMod As IntPtr, _
    ByVal flags As Integer) As Integer

    Public Sub New(ByVal fileName As String, Optional ByVal playSynchronously As Boolean = False)
        ' ".wav" is appended here, so callers pass the name without extension, e.g. "win" plays
        ' "win.wav".
        Me.fileName = fileName & ".wav"
        If playSynchronously Then Me.flags = SoundFlag.SND_SYNC Else Me.flags = SoundFlag.SND_ASYNC
    End Sub

    Public Sub New(ByVal b() As Byte, Optional ByVal playSynchronously As Boolean = False)
        buffer = b
        If playSynchronously Then Me.flags = SoundFlag.SND_SYNC Else Me.flags = SoundFlag.SND_ASYNC
    End Sub

    ''' <summary>
    ''' This constructor leaves flags at zero, which is SND_SYNC, so Play blocks until the sound
    ''' ends. ReDim gives Length + 1 bytes.
    ''' </summary>
    Public Sub New(ByVal stream As System.IO.Stream)
        ReDim buffer(CInt(stream.Length))
        stream.Read(buffer, 0, CInt(stream.Length))
    End Sub

    ''' <summary>
    ''' fileName takes precedence over buffer. The sync or async flag is combined with SND_FILENAME
    ''' or SND_MEMORY to tell PlaySound what szSound holds.
    ''' </summary>
    Public Sub Play()
        If fileName IsNot Nothing Then
            WCE_PlaySound(fileName, IntPtr.Zero, Me.flags Or SoundFlag.SND_FILENAME)
        Else
            Dim previous As Runtime.InteropServices.GCHandle = pinnedBuffer
            pinnedBuffer = Runtime.InteropServices.GCHandle.Alloc(Me.buffer, Runtime.InteropServices.GCHandleType.Pinned)
            WCE_PlaySoundBytes(Me.buffer, IntPtr.Zero, Me.flags Or SoundFlag.SND_MEMORY)
            If previous.IsAllocated Then previous.Free()
        End If
    End Sub
End Structure
