' Defines springs that push objects to the left. A shared base class handles contact and the
' compress-and-launch cycle, and two subclasses set the animation file and a negative launch
' speed. Hit runs on contact: it pins the touching object against the spring's left edge and
' starts compression from rest. Act runs each update: it counts two updates in the compressing
' frame, then switches to launch, plays the sound and returns to rest one update later. While the
' spring is clicked, Act instead follows the cursor.
Imports WindowsZoneAPI
Imports WindowsZoneAPI.Module1
Imports WindowsZoneAPI.Animation
Public MustInherit Class SpringL
    Inherits GameObject
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        X = xPos
        Y = yPos
    End Sub
    Public MustOverride ReadOnly Property Speed() As Decimal
    Public Overrides Function Hit(ObjectHit As WindowsZoneAPI.GameObject, Side As WindowsZoneAPI.Module1.Side) As Module1.CollisionType
        ' animnum 0 is at rest, 1 is compressing and 2 is launching. Unlike the vertical springs,
        ' a left-face contact returns Solid in every frame.
        Select Case animnum
            Case 0
                If Side = Module1.Side.Left Or Side = Module1.Side.Middle Then
                    ChangeAnimation(1)
                    ' Setting the object's right edge to the spring's left edge keeps it outside
                    ' the spring while it compresses.
                    ObjectHit.Right = Left
                    Return Module1.CollisionType.Solid
                End If
            Case 1
                If Side = Module1.Side.Left Or Side = Module1.Side.Middle Then
                    ObjectHit.Right = Left
                    Return Module1.CollisionType.Solid
                End If
            Case 2
                If Side = Module1.Side.Left Or Side = Module1.Side.Middle Then
                    ObjectHit.Right = Left
                    ' A negative Speed sends the object left: -24 for red, -15 for yellow. It is
                    ' given only to objects touching during the single launch update.
                    ObjectHit.xspeed = Speed
                    Return Module1.CollisionType.Solid
                End If
        End Select
        Return Module1.CollisionType.None
    End Function
    ''' <summary>
    ''' Counts Act calls in the compressing frame and is cleared only when it reaches 2.
    ''' </summary>
    Dim tick As Integer
    Public Overrides Sub Act()
        If Not clicked Then
            Select Case animnum
                Case 1
                    tick += 1
                    If tick = 2 Then
                        ' Saves the spring's bounds just before the launch frame begins.
                        lastpos = Bounds
                        ChangeAnimation(2)
                        tick = 0
                    End If
                Case 2
                    PlaySound("objects\Spring\Spring.wav")
                    ChangeAnimation(0)
            End Select
        Else
            X += Cursor.X - lastmouse.X
            Y += Cursor.Y - lastmouse.Y
            lastmouse = Cursor
        End If
    End Sub
End Class
<DebugEntry("Left-facing Spring (Red)", "objects\Spring\lr.ini", 0, 0, False)> _
Public Class SpringLR
    Inherits SpringL
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        MyBase.New(xPos, yPos, facingRight)
        animationset = FromINI("objects\Spring\lr.ini")
        ' Adds half the image width after the animation loads, so a 32-wide image moves the spring
        ' 16 units along X.
        X += ImageBounds.Width / 2
    End Sub
    Public Overrides ReadOnly Property Speed() As Decimal
        Get
            Return -24
        End Get
    End Property
End Class
<DebugEntry("Left-facing Spring (Yellow)", "objects\Spring\ly.ini", 0, 0, False)> _
Public Class SpringLY
    Inherits SpringL
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        MyBase.New(xPos, yPos, facingRight)
        animationset = FromINI("objects\Spring\ly.ini")
        X += ImageBounds.Width / 2
    End Sub
    Public Overrides ReadOnly Property Speed() As Decimal
        Get
            Return -15
        End Get
    End Property
End Class
