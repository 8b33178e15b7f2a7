Imports System.Runtime.InteropServices
''' <summary>
''' Reads whether a key is held down anywhere on the desktop, whatever window has the focus. The
''' desktop here is an X server, so the keyboard state comes from XQueryKeymap through libX11.
''' </summary>
Public Class MyComputer
    Private Shared display As IntPtr
    Public Shared Function isKeyPressed(ByVal key As Keys) As Boolean
        If display = IntPtr.Zero Then display = XOpenDisplay(IntPtr.Zero)
        Dim keysym As Integer
        Select Case key
            Case Keys.Left To Keys.Down
                ' XK_Left, XK_Up, XK_Right and XK_Down follow the same order as Keys.
                keysym = &HFF51 + (key - Keys.Left)
            Case Keys.Space
                keysym = &H20
            Case Keys.A To Keys.Z, Keys.D0 To Keys.D9
                ' Letters and digits are their lower-case character keysyms.
                keysym = AscW(Char.ToLowerInvariant(ChrW(key)))
            Case Else
                Return False
        End Select
        Dim keycode As Integer = XKeysymToKeycode(display, New IntPtr(keysym))
        If keycode = 0 Then Return False
        Dim keymap(31) As Byte
        XQueryKeymap(display, keymap)
        Return (keymap(keycode \ 8) And (1 << (keycode Mod 8))) <> 0
    End Function
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (ByVal display As IntPtr, ByVal keysym As IntPtr) As Byte
    Private Declare Function XQueryKeymap Lib "libX11.so.6" (ByVal display As IntPtr, <Out()> ByVal keys As Byte()) As Integer
End Class
