' Defines springs that push objects to the right. A shared base class handles contact and the
' compress-and-launch cycle, and two subclasses set the animation file and a positive launch
' speed. Hit runs when an object touches the right face or middle: it pins the object to the
' spring's right edge and reports Solid in every frame. Act runs each update: it drives the frames
' from compressing to launching after two updates, then back to rest. While the spring is clicked,
' Act drags it with the cursor.
Imports WindowsZoneAPI
Imports WindowsZoneAPI.Module1
Imports WindowsZoneAPI.Animation
Public MustInherit Class SpringR
    Inherits GameObject
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        X = xPos
        Y = yPos
    End Sub
    Public MustOverride ReadOnly Property Speed() As Decimal
    Public Overrides Function Hit(ObjectHit As WindowsZoneAPI.GameObject, Side As WindowsZoneAPI.Module1.Side) As Module1.CollisionType
        ' animnum 0 is at rest, 1 is compressing and 2 is launching. Only Right or Middle contacts
        ' are handled.
        Select Case animnum
            Case 0
                If Side = Module1.Side.Right Or Side = Module1.Side.Middle Then
                    ChangeAnimation(1)
                    ' Aligning the object's left edge with the spring's right edge stops it from
                    ' overlapping the spring, and switching to frame 1 starts the two-update
                    ' countdown in Act.
                    ObjectHit.Left = Right
                    Return Module1.CollisionType.Solid
                End If
            Case 1
                If Side = Module1.Side.Right Or Side = Module1.Side.Middle Then
                    ObjectHit.Left = Right
                    Return Module1.CollisionType.Solid
                End If
            Case 2
                If Side = Module1.Side.Right Or Side = Module1.Side.Middle Then
                    ObjectHit.Left = Right
                    ' A positive Speed pushes the object right: 24 for red, 15 for yellow. It
                    ' applies only while animnum is 2, which lasts one Act call.
                    ObjectHit.xspeed = Speed
                    Return Module1.CollisionType.Solid
                End If
        End Select
        Return Module1.CollisionType.None
    End Function
    Dim tick As Integer
    Public Overrides Sub Act()
        If Not clicked Then
            Select Case animnum
                Case 1
                    tick += 1
                    ' Two updates in frame 1 pass before launch; tick then returns to 0 for the
                    ' next compression.
                    If tick = 2 Then
                        lastpos = Bounds
                        ChangeAnimation(2)
                        tick = 0
                    End If
                Case 2
                    ' The sound plays once per launch, because the same call returns the spring to
                    ' rest.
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
<DebugEntry("Right-facing Spring (Red)", "objects\Spring\rr.ini", 0, 0, False)> _
Public Class SpringRR
    Inherits SpringR
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        MyBase.New(xPos, yPos, facingRight)
        animationset = FromINI("objects\Spring\rr.ini")
        ' Subtracts half the image width once the animation is loaded; a 32-wide image shifts X by
        ' 16.
        X -= ImageBounds.Width / 2
    End Sub
    Public Overrides ReadOnly Property Speed() As Decimal
        Get
            Return 24
        End Get
    End Property
End Class
<DebugEntry("Right-facing Spring (Yellow)", "objects\Spring\ry.ini", 0, 0, False)> _
Public Class SpringRY
    Inherits SpringR
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        MyBase.New(xPos, yPos, facingRight)
        animationset = FromINI("objects\Spring\ry.ini")
        X -= ImageBounds.Width / 2
    End Sub
    Public Overrides ReadOnly Property Speed() As Decimal
        Get
            Return 15
        End Get
    End Property
End Class
