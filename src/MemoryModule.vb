''' <summary>
''' Typed reads and writes in the memory of the running game, the process named "Midtown2", whether
''' Form1 started it or it was started by hand. A failed read or write throws, so the error reaches
''' the caller's message box. The last argument of both members is False for ANSI strings and True for
''' UTF-16 ones; it does not matter for the other types.
''' </summary>
Public Module MemoryModule

    Private Const PROCESS_ALL_ACCESS As Integer = &H1F0FFF

    ''' <summary>
    ''' The game found by the last call, and the handle opened on it; both are renewed once it exits.
    ''' </summary>
    Private Game As Process
    Private GameHandle As IntPtr

#Region " API-Functions"

    Private Declare Function OpenProcess Lib "kernel32.dll" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Boolean, ByVal dwProcessId As Integer) As IntPtr
    Private Declare Function ReadProcessMemory Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal lpBaseAddress As IntPtr, ByVal lpBuffer As Byte(), ByVal nSize As Integer, ByVal lpNumberOfBytesRead As IntPtr) As Boolean
    Private Declare Function WriteProcessMemory Lib "kernel32.dll" (ByVal hProcess As IntPtr, ByVal lpBaseAddress As IntPtr, ByVal lpBuffer As Byte(), ByVal nSize As Integer, ByVal lpNumberOfBytesWritten As IntPtr) As Boolean

#End Region

    ''' <summary>
    ''' Opens the running game once and keeps the handle while it runs; with no game running, the
    ''' empty process list throws IndexOutOfRangeException.
    ''' </summary>
    Private Function OpenGame() As IntPtr
        If Game Is Nothing OrElse Game.HasExited Then
            Game = Process.GetProcessesByName("Midtown2")(0)
            GameHandle = OpenProcess(PROCESS_ALL_ACCESS, False, Game.Id)
        End If
        Return GameHandle
    End Function

    ''' <summary>
    ''' Reads Size bytes at Address and returns them as T: a Byte, a little-endian Integer or Single,
    ''' or a String holding all Size characters, NULs included.
    ''' </summary>
    Public Function ReadMemory(Of T)(ByVal Address As Integer, ByVal Size As Integer, ByVal Unicode As Boolean) As T
        Dim buffer(Size - 1) As Byte
        If Not ReadProcessMemory(OpenGame(), New IntPtr(Address), buffer, Size, IntPtr.Zero) Then Throw New ComponentModel.Win32Exception()

        Dim value As Object
        If GetType(T) Is GetType(String) Then
            value = If(Unicode, Text.Encoding.Unicode, Text.Encoding.Default).GetString(buffer)
        ElseIf GetType(T) Is GetType(Byte) Then
            value = buffer(0)
        ElseIf GetType(T) Is GetType(Integer) Then
            value = BitConverter.ToInt32(buffer, 0)
        Else
            value = BitConverter.ToSingle(buffer, 0)
        End If
        Return CType(value, T)
    End Function

    ''' <summary>
    ''' Writes a Byte, an Integer or a Single in 1, 4 or 4 bytes, a Byte array as given, and a String
    ''' followed by a NUL, so that a shorter name written over a longer one keeps none of its tail.
    ''' </summary>
    Public Sub WriteMemory(ByVal Address As Integer, ByVal Value As Object, ByVal Unicode As Boolean)
        Dim buffer As Byte()
        If TypeOf Value Is String Then
            buffer = If(Unicode, Text.Encoding.Unicode, Text.Encoding.Default).GetBytes(Value & ChrW(0))
        ElseIf TypeOf Value Is Byte() Then
            buffer = Value
        ElseIf TypeOf Value Is Byte Then
            buffer = New Byte() {Value}
        ElseIf TypeOf Value Is Integer Then
            buffer = BitConverter.GetBytes(CInt(Value))
        Else
            buffer = BitConverter.GetBytes(CSng(Value))
        End If
        If Not WriteProcessMemory(OpenGame(), New IntPtr(Address), buffer, buffer.Length, IntPtr.Zero) Then Throw New ComponentModel.Win32Exception()
    End Sub

End Module
