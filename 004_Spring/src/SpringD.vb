' Defines springs that push objects downward. A shared base class handles contact and a
' three-frame compress-and-launch cycle, and two subclasses differ only in animation file and
' launch speed. Hit runs on contact: it pins the touching object to the spring's lower edge and
' starts compression. Act runs each update: it moves the spring from compressing to launching
' after two updates, then back to rest on the next one. While the spring is clicked, Act drags it
' with the cursor instead of animating.
Imports WindowsZoneAPI
Imports WindowsZoneAPI.Module1
Imports WindowsZoneAPI.Animation
Public MustInherit Class SpringD
    Inherits GameObject
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        X = xPos
        Y = yPos
    End Sub
    Public MustOverride ReadOnly Property Speed() As Decimal
    Public Overrides Function Hit(ObjectHit As WindowsZoneAPI.GameObject, Side As WindowsZoneAPI.Module1.Side) As Module1.CollisionType
        ' animnum 0 is at rest, 1 is compressing and 2 is launching. Contact on any side other
        ' than Bottom or Middle falls through to None.
        Select Case animnum
            Case 0
                If Side = Module1.Side.Bottom Or Side = Module1.Side.Middle Then
                    ChangeAnimation(1)
                    ObjectHit.Top = Bottom
                    Return Module1.CollisionType.None
                End If
            Case 1
                If Side = Module1.Side.Bottom Or Side = Module1.Side.Middle Then
                    ObjectHit.Top = Bottom
                    Return Module1.CollisionType.None
                End If
            Case 2
                If Side = Module1.Side.Bottom Or Side = Module1.Side.Middle Then
                    ObjectHit.Top = Bottom
                    ' Only a contact during the launch frame receives Speed as vertical speed, so
                    ' a red spring gives 24 and a yellow one 15; this is also the only frame that
                    ' reports Solid.
                    ObjectHit.yspeed = Speed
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
                    ' Starting from 0, the first Act in frame 1 makes tick 1 and the second makes
                    ' it 2, so compression lasts two updates.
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
            ' Adds only the cursor's movement since the previous update, so a cursor going from
            ' 100 to 110 moves the spring 10 units. Storing Cursor in lastmouse stops the same
            ' movement being applied twice.
            X += Cursor.X - lastmouse.X
            Y += Cursor.Y - lastmouse.Y
            lastmouse = Cursor
        End If
    End Sub
End Class
<DebugEntry("Down-facing Spring (Red)", "objects\Spring\dr.ini", 0, 0, False)> _
Public Class SpringDR
    Inherits SpringD
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        MyBase.New(xPos, yPos, facingRight)
        animationset = FromINI("objects\Spring\dr.ini")
        ' Runs after the animation loads because ImageBounds depends on it; with a 32-high image,
        ' Y drops by 16.
        Y -= ImageBounds.Height / 2
    End Sub
    Public Overrides ReadOnly Property Speed() As Decimal
        Get
            Return 24
        End Get
    End Property
End Class
<DebugEntry("Down-facing Spring (Yellow)", "objects\Spring\dy.ini", 0, 0, False)> _
Public Class SpringDY
    Inherits SpringD
    Sub New(ByVal xPos As Decimal, ByVal yPos As Decimal, ByVal facingRight As Boolean)
        MyBase.New(xPos, yPos, facingRight)
        animationset = FromINI("objects\Spring\dy.ini")
        Y -= ImageBounds.Height / 2
    End Sub
    Public Overrides ReadOnly Property Speed() As Decimal
        Get
            Return 15
        End Get
    End Property
End Class
