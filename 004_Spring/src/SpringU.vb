' Defines springs that push objects upward. A shared base class handles contact and the
' compress-and-launch cycle, and two subclasses set the animation file and a negative vertical
' launch speed. Hit runs on contact from the top or middle: it sets the object's bottom to the
' spring's top and starts compression from rest. Act runs each update: it advances to the launch
' frame after two updates in compression and returns to rest on the following update. While the
' spring is clicked, Act moves it with the cursor instead.
Imports WindowsZoneAPI
Imports WindowsZoneAPI.Module1
Imports WindowsZoneAPI.Animation
Public MustInherit Class SpringU
    Inherits GameObject
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        X = xPos
        Y = yPos
    End Sub
    Public MustOverride ReadOnly Property Speed() As Decimal
    Public Overrides Function Hit(ObjectHit As WindowsZoneAPI.GameObject, Side As WindowsZoneAPI.Module1.Side) As Module1.CollisionType
        ' animnum 0 is at rest, 1 is compressing and 2 is launching. Frames 0 and 1 return
        ' None, and only frame 2 returns Solid.
        Select Case animnum
            Case 0
                If Side = Module1.Side.Top Or Side = Module1.Side.Middle Then
                    ChangeAnimation(1)
                    ' Keeping the object's bottom on the spring's top holds it above the spring
                    ' during the frames that report None.
                    ObjectHit.Bottom = Top
                    Return Module1.CollisionType.None
                End If
            Case 1
                If Side = Module1.Side.Top Or Side = Module1.Side.Middle Then
                    ObjectHit.Bottom = Top
                    Return Module1.CollisionType.None
                End If
            Case 2
                If Side = Module1.Side.Top Or Side = Module1.Side.Middle Then
                    ObjectHit.Bottom = Top
                    ' A negative Speed sends the object up: -24 for red, -15 for yellow. Only
                    ' objects touching during the one-update launch frame receive it.
                    ObjectHit.yspeed = Speed
                    Return Module1.CollisionType.Solid
                End If
        End Select
        Return Module1.CollisionType.None
    End Function
    ''' <summary>
    ''' Counts updates in the compressing frame and is cleared only when it reaches 2.
    ''' </summary>
    Dim tick As Integer
    Public Overrides Sub Act()
        If Not clicked Then
            Select Case animnum
                Case 1
                    tick += 1
                    If tick = 2 Then
                        lastpos = Bounds
                        ChangeAnimation(2)
                        tick = 0
                    End If
                Case 2
                    PlaySound("objects\Spring\Spring.wav")
                    ChangeAnimation(0)
            End Select
        Else
            ' Moves the spring by the cursor's change since the last update, so a 5-unit cursor
            ' move shifts the spring 5 units.
            X += Cursor.X - lastmouse.X
            Y += Cursor.Y - lastmouse.Y
            lastmouse = Cursor
        End If
    End Sub
End Class
<DebugEntry("Up-facing Spring (Red)", "objects\Spring\ur.ini", 0, 0, False)> _
Public Class SpringUR
    Inherits SpringU
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        MyBase.New(xPos, yPos, facingRight)
        animationset = FromINI("objects\Spring\ur.ini")
        ' Adds half the image height once the animation is loaded; a 32-high image raises Y by 16.
        Y += ImageBounds.Height / 2
    End Sub
    Public Overrides ReadOnly Property Speed() As Decimal
        Get
            Return -24
        End Get
    End Property
End Class
<DebugEntry("Up-facing Spring (Yellow)", "objects\Spring\uy.ini", 0, 0, False)> _
Public Class SpringUY
    Inherits SpringU
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        MyBase.New(xPos, yPos, facingRight)
        animationset = FromINI("objects\Spring\uy.ini")
        Y += ImageBounds.Height / 2
    End Sub
    Public Overrides ReadOnly Property Speed() As Decimal
        Get
            Return -15
        End Get
    End Property
End Class
