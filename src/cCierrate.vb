' Closes another program's top-level window, found by its exact title, as its own Close command
' would. CloseApp looks the window up, does nothing if none has that title, brings it to the front
' and then sends it the system Close command.
Imports System

Public Class cCierrate
    Const WM_SYSCOMMAND As Integer = 274
    Const SC_CLOSE As Integer = 61536

    ' A Declare passes a String as VB's by-reference string, which Mono cannot marshal from Nothing.
    Public Declare Function FindWindow Lib "coredll.dll" (<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPStr)> ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

    Public Declare Function SetForegroundWindow Lib "coredll.dll" (ByVal hWnd As IntPtr) As Boolean

    Public Declare Function SendMessage Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Sub CloseApp(ByVal title As String)
        Dim hWnd As IntPtr = FindWindow(Nothing, title)
        If hWnd.Equals(IntPtr.Zero) Then
            Exit Sub
        End If

        SetForegroundWindow(hWnd)
        ' SendMessage waits until the window has handled the command; whether it actually closes
        ' is up to that program.
        SendMessage(hWnd, WM_SYSCOMMAND, SC_CLOSE, 0)
    End Sub
End Class
