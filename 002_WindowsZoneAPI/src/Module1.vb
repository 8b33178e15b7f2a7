' Shared game state and helpers used by every object. It holds events that let the host play
' sounds, draw HUD text and close the app, plus screen and window bounds, collision enums, the
' object lists, input settings and conversions between screen and window coordinates. Objects
' report contacts as CollisionInfo, which pairs a Side with a flag set of CollisionType.
' screenbounds is the origin that the Adjust helpers subtract and the UnAdjust helpers add back.
Imports System.Windows.Forms
Imports System.Drawing

Public Module Module1

    Public Event CloseApp()
    Public Event Sound(ByVal name As String)
    Public Event DrawHUD(ByVal X As Integer, ByVal Y As Integer, ByVal str As String)
    Public playsounds As Boolean = True
    Public Sub PlaySound(ByVal name As String)
        ' Sound requests are dropped, not queued, while playsounds is False.
        If playsounds Then RaiseEvent Sound(name)
    End Sub
    Public Sub DrawHUDStr(ByVal X As Integer, ByVal Y As Integer, ByVal str As String)
        RaiseEvent DrawHUD(X, Y, str)
    End Sub
    Public hwnds As New Collections.ObjectModel.Collection(Of Window)
    Public showdebug As Boolean
    ''' <summary>
    ''' A Windows Forms timer; once enabled, it raises CloseApp on each tick, every 10,000 ms.
    ''' </summary>
    Public WithEvents gameover As New Timer With {.Interval = 10000}
    Private Sub GameOver_Tick() Handles gameover.Tick
        RaiseEvent CloseApp()
    End Sub
    Public screenbounds As Rectangle
    Public leftsolid As Boolean = True
    Public inleftsolid As Boolean = True
    Public rightsolid As Boolean = True
    Public inrightsolid As Boolean = True
    Public topsolid As Boolean = True
    Public intopsolid As Boolean = True
    Public bottomsolid As Boolean = True
    Public inbottomsolid As Boolean = True
    ''' <summary>
    ''' Compared against the ScreenWindow values in each mover's Act.
    ''' </summary>
    Public screenboundmode As Integer
    ''' <summary>
    ''' Names of screenboundmode's values: 0 wraps around, 2 stays on-screen (1 does nothing).
    ''' </summary>
    Public Enum ScreenWindow
        NonConstantHScrolling = 0
        ConstantHVScrolling = 2
    End Enum
    ''' <summary>
    ''' When True, movers use the bottom of the monitor they are on as ground; when False they are
    ''' deleted after falling below it.
    ''' </summary>
    Public standonscreenbottom As Boolean
    Public Enum Side
        Left
        Top
        Right
        Bottom
        ''' <summary>
        ''' Middle means the contact has no side yet; movers replace it based on their speed.
        ''' </summary>
        Middle
    End Enum
    Public Class CollisionInfo
        Public ObjectHit As GameObject
        Public CollisionSide As Side
        Public CollisionType As CollisionType
        Public Sub New(ByVal Hit As GameObject, ByVal Side As Side, ByVal Type As CollisionType)
            Me.ObjectHit = Hit
            Me.CollisionSide = Side
            Me.CollisionType = Type
        End Sub
    End Class
    ''' <summary>
    ''' Flags, so a single contact can combine kinds, e.g. Solid Or Rebound = 5.
    ''' </summary>
    <Flags()> Public Enum CollisionType As UInteger
        None = 0
        Solid = 1
        Hurt = 2
        Rebound = 4
    End Enum
    Public objects As New Collections.ObjectModel.Collection(Of GameObject)
    Public newobjects As New Collections.ObjectModel.Collection(Of GameObject)
    ''' <summary>
    ''' New objects are queued in newobjects rather than objects, so code that runs while objects is
    ''' being iterated, such as Hit or Act, does not change that list directly.
    ''' </summary>
    Public Sub CreateObject(ByVal obj As GameObject)
        newobjects.Add(obj)
    End Sub
    Public rings As Integer
    Public lives As Integer = 3
    ''' <summary>
    ''' True only when every bit of flags is present in value: value 5 with flags 1 gives 5 And 1 =
    ''' 1, so True. Flags 0 gives True for any value.
    ''' </summary>
    Public Function isSet(ByVal value As UInteger, ByVal flags As UInteger) As Boolean
        Return (value And flags) = flags
    End Function
    ''' <summary>
    ''' CInt rounds halves to even, so a width of 5 gives an offset of 2 and a width of 7 gives 4.
    ''' </summary>
    Public Function Center(ByVal a As Rectangle) As Point
        Return New Point(a.Left + CInt(a.Width / 2), a.Top + CInt(a.Height / 2))
    End Function
    Public randomgen As New Random
    ''' <summary>
    ''' Screen to window-relative: with screenbounds.X 100, X 150 becomes 50; UnAdjustH reverses it.
    ''' </summary>
    Public Function AdjustH(ByVal X As Integer) As Integer
        Return X - screenbounds.X
    End Function
    Public Function AdjustV(ByVal Y As Integer) As Integer
        Return Y - screenbounds.Y
    End Function
    Public Function AdjustPoint(ByVal Point As Point) As Point
        Return New Point(AdjustH(Point.X), AdjustV(Point.Y))
    End Function
    Public Function AdjustRect(ByVal rect As Rectangle) As Rectangle
        Return New Rectangle(AdjustH(rect.X), AdjustV(rect.Y), rect.Width, rect.Height)
    End Function
    Public Function UnAdjustH(ByVal X As Integer) As Integer
        Return X + screenbounds.X
    End Function
    Public Function UnAdjustV(ByVal Y As Integer) As Integer
        Return Y + screenbounds.Y
    End Function
    Public Function UnAdjustPoint(ByVal Point As Point) As Point
        Return New Point(UnAdjustH(Point.X), UnAdjustV(Point.Y))
    End Function
    Public Function UnAdjustRect(ByVal rect As Rectangle) As Rectangle
        Return New Rectangle(UnAdjustH(rect.X), UnAdjustV(rect.Y), rect.Width, rect.Height)
    End Function
    Public infinitelives As Boolean
    Public placeableobjects As New List(Of Type)
    Public playerrestart As Point
    Public ctldev As Microsoft.DirectX.DirectInput.Device
    Public randommode As Boolean
    Public randomtime As Integer = 1
    Public maxrandtime As Integer = 100
    Public randkeys As Integer
    Public inputmode As Integer
    Public Enum inputmodes
        keyboard
        controller
        random
        AI
    End Enum
    Public Enum dirmodes
        pov
        stick
        buttons
    End Enum
    Public controllerjumpbutton As Integer
    Public controllerdebugbutton As Integer
    Public controllerdebugnextbutton As Integer
    Public controllerupbutton As Integer
    Public controllerdownbutton As Integer
    Public controllerleftbutton As Integer
    Public controllerrightbutton As Integer
    Public controllerdirmode As Integer
    Public controllerreadfails As Integer
    ''' <summary>
    ''' Screen.FromPoint returns the monitor containing the point, or the nearest one if none does.
    ''' </summary>
    Public ReadOnly Property CurrentScreenBounds(ByVal point As Point) As Rectangle
        Get
            Return Screen.FromPoint(point).Bounds
        End Get
    End Property
    ''' <summary>
    ''' Rounds to the nearest integer point before looking up the monitor.
    ''' </summary>
    Public ReadOnly Property CurrentScreenBounds(ByVal point As PointF) As Rectangle
        Get
            Return CurrentScreenBounds(System.Drawing.Point.Round(point))
        End Get
    End Property
    Public upkey As Keys
    Public leftkey As Keys
    Public rightkey As Keys
    Public downkey As Keys
    Public jumpkey As Keys
    Public debugkey As Keys
    Public debugnextkey As Keys
End Module
