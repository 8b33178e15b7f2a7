' Stand-in for ManagedWinapi's SystemWindow (ManagedWinapi.Windows), which no registry serves and
' which calls user32. It keeps only the members the program calls and does their work against this
' machine's desktop, the X server, through libX11: the top-level windows are the root window's
' children, and HWnd is the X window id.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Global.ManagedWinapi.Windows
    Public Structure RECT
        Public Left, Top, Right, Bottom As Integer

        Public Function ToRectangle() As Rectangle
            Return Rectangle.FromLTRB(Left, Top, Right, Bottom)
        End Function
    End Structure

    Public Class SystemWindow
        Private ReadOnly window As IntPtr

        Public Sub New(ByVal HWnd As IntPtr)
            window = HWnd
        End Sub

        Public ReadOnly Property HWnd() As IntPtr
            Get
                Return window
            End Get
        End Property

        Public Shared Function AllToplevelWindows() As SystemWindow()
            Dim root, parent, children As IntPtr
            Dim count As Integer
            Dim list As New List(Of SystemWindow)
            ' XQueryTree lists the root's children in stacking order, bottom-most first.
            ' ManagedWinapi enumerates through EnumWindows from the top of the Z order, so this
            ' array runs the other way.
            If XQueryTree(Display, XDefaultRootWindow(Display), root, parent, children, count) <> 0 Then
                For i As Integer = 0 To count - 1
                    list.Add(New SystemWindow(Marshal.ReadIntPtr(children, i * IntPtr.Size)))
                Next
                If children <> IntPtr.Zero Then XFree(children)
            End If
            Return list.ToArray()
        End Function

        ''' <summary>
        ''' WM_NAME, or an empty string when the window has none (or is gone).
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                Dim name As IntPtr
                If XFetchName(Display, window, name) = 0 OrElse name = IntPtr.Zero Then Return ""
                Title = Marshal.PtrToStringAnsi(name)
                XFree(name)
            End Get
        End Property

        ''' <summary>
        ''' The class part of WM_CLASS, or an empty string.
        ''' </summary>
        Public ReadOnly Property ClassName() As String
            Get
                Dim hint As New XClassHint
                If XGetClassHint(Display, window, hint) = 0 Then Return ""
                ClassName = If(hint.res_class = IntPtr.Zero, "", Marshal.PtrToStringAnsi(hint.res_class))
                If hint.res_name <> IntPtr.Zero Then XFree(hint.res_name)
                If hint.res_class <> IntPtr.Zero Then XFree(hint.res_class)
            End Get
        End Property

        ''' <summary>
        ''' The window's rectangle in root coordinates, its border included.
        ''' </summary>
        Public ReadOnly Property Rectangle() As RECT
            Get
                Dim attr As XWindowAttributes = Attributes()
                Dim x, y As Integer
                Dim child As IntPtr
                XTranslateCoordinates(Display, window, XDefaultRootWindow(Display), -attr.border_width, -attr.border_width, x, y, child)
                Return New RECT With {.Left = x, .Top = y, .Right = x + attr.width + 2 * attr.border_width, .Bottom = y + attr.height + 2 * attr.border_width}
            End Get
        End Property

        ''' <summary>
        ''' Setting it moves the real window.
        ''' </summary>
        Public Property Location() As Point
            Get
                Return Rectangle.ToRectangle().Location
            End Get
            Set(ByVal value As Point)
                XMoveWindow(Display, window, value.X, value.Y)
                XFlush(Display)
            End Set
        End Property

        ''' <summary>
        ''' Override-redirect windows (menus, tooltips) are placed by their owners, not moved.
        ''' </summary>
        Public ReadOnly Property Movable() As Boolean
            Get
                Return Attributes().override_redirect = 0
            End Get
        End Property

        Public ReadOnly Property Visible() As Boolean
            Get
                ' Under X an iconified window is unmapped, so a minimized window reads as not
                ' visible here. In ManagedWinapi a minimized window that keeps WS_VISIBLE still
                ' counts as visible.
                Return Attributes().map_state = IsViewable
            End Get
        End Property

        ''' <summary>
        ''' Minimized when the ICCCM WM_STATE is Iconic, else Normal.
        ''' </summary>
        Public ReadOnly Property WindowState() As FormWindowState
            Get
                Dim state As IntPtr = XInternAtom(Display, "WM_STATE", False)
                Dim actualType, items, after, prop As IntPtr
                Dim format As Integer
                ' This stub only ever gives Normal or Minimized, while ManagedWinapi reads the
                ' window placement and can also report Maximized.
                Dim result As FormWindowState = FormWindowState.Normal
                If XGetWindowProperty(Display, window, state, IntPtr.Zero, New IntPtr(1), False, state, actualType, format, items, after, prop) = 0 AndAlso prop <> IntPtr.Zero Then
                    If items.ToInt64() > 0 AndAlso Marshal.ReadIntPtr(prop).ToInt64() = IconicState Then result = FormWindowState.Minimized
                    XFree(prop)
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' A window that is gone gives zeroed attributes: not viewable, nothing to collide with.
        ''' </summary>
        Private Function Attributes() As XWindowAttributes
            Dim attr As New XWindowAttributes
            XGetWindowAttributes(Display, window, attr)
            Return attr
        End Function

        Private Const IsViewable As Integer = 2
        Private Const IconicState As Integer = 3

        ' One connection for all windows. Errors (a window closed since the list was read) are
        ' ignored instead of ending the process, which is Xlib's default.
        Private Delegate Function XErrorHandler(ByVal display As IntPtr, ByVal errorEvent As IntPtr) As Integer
        Private Shared ReadOnly ignoreErrors As XErrorHandler = Function(d, e) 0
        Private Shared connection As IntPtr

        Private Shared ReadOnly Property Display() As IntPtr
            Get
                If connection = IntPtr.Zero Then
                    XSetErrorHandler(ignoreErrors)
                    connection = XOpenDisplay(IntPtr.Zero)
                End If
                Return connection
            End Get
        End Property

        <StructLayout(LayoutKind.Sequential)>
        Private Structure XClassHint
            Public res_name As IntPtr
            Public res_class As IntPtr
        End Structure

        <StructLayout(LayoutKind.Sequential)>
        Private Structure XWindowAttributes
            Public x, y, width, height, border_width, depth As Integer
            Public visual, root As IntPtr
            Public [class], bit_gravity, win_gravity, backing_store As Integer
            Public backing_planes, backing_pixel As IntPtr
            Public save_under As Integer
            Public colormap As IntPtr
            Public map_installed, map_state As Integer
            Public all_event_masks, your_event_mask, do_not_propagate_mask As IntPtr
            Public override_redirect As Integer
            Public screen As IntPtr
        End Structure

        Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
        Private Declare Function XSetErrorHandler Lib "libX11.so.6" (ByVal handler As XErrorHandler) As IntPtr
        Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal display As IntPtr) As IntPtr
        Private Declare Function XQueryTree Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef root As IntPtr, ByRef parent As IntPtr, ByRef children As IntPtr, ByRef count As Integer) As Integer
        Private Declare Function XFetchName Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef name As IntPtr) As Integer
        Private Declare Function XGetClassHint Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef hint As XClassHint) As Integer
        Private Declare Function XGetWindowAttributes Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByRef attributes As XWindowAttributes) As Integer
        Private Declare Function XTranslateCoordinates Lib "libX11.so.6" (ByVal display As IntPtr, ByVal source As IntPtr, ByVal destination As IntPtr, ByVal x As Integer, ByVal y As Integer, ByRef destX As Integer, ByRef destY As Integer, ByRef child As IntPtr) As Integer
        Private Declare Function XInternAtom Lib "libX11.so.6" (ByVal display As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByVal name As String, ByVal onlyIfExists As Boolean) As IntPtr
        Private Declare Function XGetWindowProperty Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal [property] As IntPtr, ByVal offset As IntPtr, ByVal length As IntPtr, ByVal delete As Boolean, ByVal requestedType As IntPtr, ByRef actualType As IntPtr, ByRef actualFormat As Integer, ByRef items As IntPtr, ByRef bytesAfter As IntPtr, ByRef prop As IntPtr) As Integer
        Private Declare Function XMoveWindow Lib "libX11.so.6" (ByVal display As IntPtr, ByVal window As IntPtr, ByVal x As Integer, ByVal y As Integer) As Integer
        Private Declare Function XFlush Lib "libX11.so.6" (ByVal display As IntPtr) As Integer
        Private Declare Function XFree Lib "libX11.so.6" (ByVal data As IntPtr) As Integer
    End Class
End Namespace
