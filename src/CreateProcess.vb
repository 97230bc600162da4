Public Class CreateProcess
    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)> Private Class PROCESS_INFORMATION
        Public hProcess As IntPtr
        Public hThread As IntPtr
        Public ProcessId As Integer
        Public ThreadId As Integer
    End Class

    Private Declare Function NativeCreateProcess Lib "CoreDll.dll" Alias "CreateProcess" (ByVal imageName As String, _
     ByVal cmdLine As String, _
     ByVal lpProcessAttributes As IntPtr, _
     ByVal lpThreadAttributes As IntPtr, _
     ByVal boolInheritHandles As Integer, _
     ByVal dwCreationFlags As Integer, _
     ByVal lpEnvironment As IntPtr, _
     ByVal lpszCurrentDir As IntPtr, _
     ByVal si() As Byte, _
     ByVal pi As PROCESS_INFORMATION) As Integer

    Private Declare Function CloseHandle Lib "CoreDll.dll" (ByVal hObject As IntPtr) As Integer

    ''' <summary>
    ''' Starts ExeName with CmdLine and returns at once, without waiting for the new process to run
    ''' or end. The handles of a started process are closed, as nothing waits on them.
    ''' </summary>
    Public Shared Sub [Call](ByVal ExeName As String, ByVal CmdLine As String)
        Dim pi As New PROCESS_INFORMATION
        ' si is a zero-filled 129-byte buffer passed in the startup-info position.
        Dim si(128) As Byte
        If NativeCreateProcess(ExeName, CmdLine, IntPtr.Zero, IntPtr.Zero, 0, 0, IntPtr.Zero, IntPtr.Zero, si, pi) <> 0 Then
            CloseHandle(pi.hProcess)
            CloseHandle(pi.hThread)
        End If
    End Sub
End Class
