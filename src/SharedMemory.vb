' Declares native functions from SharedMemory.dll, all called with the C calling convention, which
' take ANSI file names, integer handles and byte arrays with explicit lengths. Each empty body is
' never run; calls go to the export named in EntryPoint.
Imports System.Runtime.InteropServices

Module SharedMemory

    ''' <summary>
    ''' Because result is ByRef, the native side receives its address and can write a value back.
    ''' </summary>
    <DllImport("SharedMemory.dll", EntryPoint:="SharedMemory_StartSharingA", CallingConvention:=CallingConvention.Cdecl)>
    Public Function StartSharing(<MarshalAs(UnmanagedType.LPStr)> ByVal filename As String, ByVal length As Integer, ByRef result As Integer) As Integer
    End Function
    ''' <summary>
    ''' Only a pointer to the first byte crosses over, so length must not exceed the array's size.
    ''' </summary>
    <DllImport("SharedMemory.dll", EntryPoint:="SharedMemory_ShareToHandle", CallingConvention:=CallingConvention.Cdecl)>
    Public Function ShareToHandle(ByVal hMapFile As Integer, ByVal contents As Byte(), ByVal length As Integer) As Integer
    End Function
    <DllImport("SharedMemory.dll", EntryPoint:="SharedMemory_StopSharing", CallingConvention:=CallingConvention.Cdecl)>
    Public Function StopSharing(ByVal hMapFile As Integer) As Integer
    End Function

    <DllImport("SharedMemory.dll", EntryPoint:="SharedMemory_ShareA", CallingConvention:=CallingConvention.Cdecl)>
    Public Function Share(<MarshalAs(UnmanagedType.LPStr)> ByVal filename As String, ByVal contents As Byte(), ByVal length As Integer) As Integer
    End Function
    ''' <summary>
    ''' Byte arrays are blittable, so buffer is pinned rather than copied, and bytes written
    ''' natively are visible to the caller afterwards.
    ''' </summary>
    <DllImport("SharedMemory.dll", EntryPoint:="SharedMemory_ReadA", CallingConvention:=CallingConvention.Cdecl)>
    Public Function Read(<MarshalAs(UnmanagedType.LPStr)> ByVal filename As String, ByVal buffer As Byte(), ByVal length As Integer) As Integer
    End Function

    <DllImport("SharedMemory.dll", EntryPoint:="SharedMemory_GetHandleA", CallingConvention:=CallingConvention.Cdecl)>
    Public Function GetHandle(<MarshalAs(UnmanagedType.LPStr)> ByVal filename As String) As Integer
    End Function

End Module
