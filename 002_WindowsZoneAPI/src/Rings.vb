' Ring pickups, plus the monitors that grant rings or a shield. A Ring is counted once: Hit moves
' it from Spin to Collect, and AnimationEnded flags it for deletion only after Collect has played.
' ScatteredRing keeps Ring's animations but runs its own physics each frame, with gravity, damped
' bounces and a 512-frame lifetime, and it can be dragged with the cursor. Each monitor sets its
' item image and overrides Powerup to act on objkilled. Shield is a drawable that appears on
' alternate frames.
Imports System.Drawing
<DebugEntry("Ring", "Ring.ini", 0, 0, False)> _
Public Class Ring
    Inherits GameObject
    Enum Animations
        Spin = 0
        Collect = 1
    End Enum
    Public Sub New(ByVal xpos As Decimal, ByVal ypos As Decimal)
        animationset = Animation.FromINI("Ring.ini")
        X = xpos
        Y = ypos
        ' lastpos starts at the spawn bounds, so the previous-position rectangle is valid from the
        ' first frame.
        lastpos = Bounds
    End Sub
    ''' <summary>
    ''' The facing flag is accepted and ignored, which gives Ring the same (x, y, right) constructor
    ''' shape as the monitor classes.
    ''' </summary>
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        Me.New(x, y)
    End Sub
    Public Overrides Function Hit(ByVal ObjectHit As WindowsZoneAPI.GameObject, ByVal Side As WindowsZoneAPI.Side) As WindowsZoneAPI.CollisionType
        ' Requiring the Spin animation means a ring already playing Collect cannot be counted
        ' again while the player keeps overlapping it.
        If TypeOf ObjectHit Is Player And animnum = Animations.Spin Then
            ChangeAnimation(Animations.Collect)
            PlaySound("ring.wav")
            DirectCast(ObjectHit, Player).AddRings(1)
        End If
    End Function
    Public Overrides Sub AnimationEnded(ByVal anim As Integer)
        ' Deletion waits for the Collect animation to finish rather than happening at the moment
        ' of contact.
        If animnum = Animations.Collect Then
            delete = True
        End If
    End Sub
End Class

<DebugEntry("Ring Monitor", "ringitem.png", False)> _
Public Class RingMonitor
    Inherits MonitorBase
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        MyBase.New(x, y, right)
        image = New Bitmap("ringitem.png")
    End Sub
    Public Overrides Sub Powerup()
        ' Each monitor awards ten rings to objkilled, against one for a single ring pickup.
        objkilled.AddRings(10)
        PlaySound("ring.wav")
    End Sub
End Class
Public Class ScatteredRing
    Inherits Ring
    ''' <summary>
    ''' Remaining lifetime in frames. It counts down only while the ring moves freely and is not
    ''' collecting, and reaching zero deletes the ring.
    ''' </summary>
    Dim framesleft As Integer = 512
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal)
        MyBase.New(x, y)
    End Sub
    ''' <summary>
    ''' Each frame either simulates the ring or, while it is clicked, moves it with the cursor.
    ''' Animate runs in both cases.
    ''' </summary>
    Public Overrides Sub Act()
        If Not clicked Then
            If animnum <> Animations.Collect Then
                ' Gravity of 0.375 is added before moving, so a ring thrown with yspeed -3 reaches
                ' zero vertical speed after 8 frames.
                yspeed += 0.375@
                X += xspeed
                Y += yspeed
                For Each c As CollisionInfo In CheckCollision()
                    If isSet(c.CollisionType, CollisionType.Solid) Then
                        ' A Middle contact has no side, so one is inferred from the dominant axis
                        ' of motion: moving left faster than vertically (xspeed -3, yspeed 1)
                        ' counts as hitting the obstacle's Right side. If both speeds are zero it
                        ' stays Middle, and no bounce case below applies.
                        If c.CollisionSide = Side.Middle Then
                            If Math.Abs(xspeed) > Math.Abs(yspeed) Then
                                Select Case Math.Sign(xspeed)
                                    Case -1
                                        c.CollisionSide = Side.Right
                                    Case 1
                                        c.CollisionSide = Side.Left
                                End Select
                            Else
                                Select Case Math.Sign(yspeed)
                                    Case -1
                                        c.CollisionSide = Side.Bottom
                                    Case 1
                                        c.CollisionSide = Side.Top
                                End Select
                            End If
                        End If
                        Select Case c.CollisionSide
                            ' Landing reverses the vertical speed and keeps 75% of it (yspeed 4
                            ' becomes -3), then snaps the ring onto the surface.
                            Case Side.Top
                                yspeed *= -0.75@
                                Bottom = c.ObjectHit.Top
                            Case Side.Right
                                ' Side hits reverse the horizontal speed and keep a quarter of it:
                                ' xspeed 2 becomes -0.5.
                                xspeed *= -0.25@
                                Left = c.ObjectHit.Right
                            Case Side.Left
                                xspeed *= -0.25@
                                Right = c.ObjectHit.Left
                            Case Side.Bottom
                                ' Hitting something from below only stops upward motion; a ring
                                ' that is already falling keeps its speed and position.
                                If yspeed < 0 Then
                                    yspeed = 0
                                    Top = c.ObjectHit.Bottom
                                End If
                        End Select
                    End If
                Next
                ' Without standonscreenbottom, the ring is deleted once its top passes the bottom
                ' of the current screen. With it, the screen bottom acts as a floor with the same
                ' 0.75 bounce.
                If Not standonscreenbottom Then
                    If Top >= CurrentScreenBounds(Position).Bottom Then delete = True
                Else
                    If Bottom >= CurrentScreenBounds(Position).Bottom Then
                        yspeed *= -0.75@
                        Bottom = CurrentScreenBounds(Position).Bottom
                    End If
                End If
                Select Case screenboundmode
                    ' In wrap-around mode, a ring leaving one horizontal edge reappears at the
                    ' other by shifting a full screen width. lastpos is shifted the same way, so
                    ' its offset from the current position is unchanged by the wrap.
                    Case ScreenWindow.NonConstantHScrolling
                        If Left > screenbounds.Right Then
                            Left = UnAdjustH(AdjustH(Left) - screenbounds.Width)
                            lastpos.X = UnAdjustH(AdjustH(lastpos.X) - screenbounds.Width)
                        ElseIf Right < screenbounds.Left Then
                            Right = UnAdjustH(AdjustH(Right) + screenbounds.Width)
                            lastpos.X = UnAdjustH(AdjustH(lastpos.Right) + screenbounds.Width) - lastpos.Width
                        End If
                    Case ScreenWindow.ConstantHVScrolling
                        ' In this mode the edges act as walls. They bounce only a ring moving
                        ' outward, with the same quarter-speed damping as solid side hits.
                        If Right >= screenbounds.Right And xspeed > 0 Then
                            Right = screenbounds.Right
                            xspeed *= -0.25@
                        ElseIf Left <= screenbounds.Left And xspeed < 0 Then
                            Left = screenbounds.Left
                            xspeed *= -0.25@
                        End If
                End Select
                framesleft -= 1
                If framesleft = 0 Then delete = True
            End If
        Else
            ' While clicked, the ring follows the cursor's movement. Its speed is rebuilt from the
            ' move since lastpos, so on release it keeps moving at the drag speed.
            X += Cursor.X - lastmouse.X
            Y += Cursor.Y - lastmouse.Y
            lastmouse = Cursor
            xspeed = Left - lastpos.Left
            yspeed = Top - lastpos.Top
        End If
        Animate()
    End Sub
    Public Overrides Function Hit(ByVal ObjectHit As WindowsZoneAPI.GameObject, ByVal Side As WindowsZoneAPI.Side) As WindowsZoneAPI.CollisionType
        ' The framesleft <= 448 check blocks pickup for the first 64 frames, so freshly scattered
        ' rings are not caught again at once.
        If TypeOf ObjectHit Is Player And animnum = Animations.Spin And framesleft <= 448 Then
            ChangeAnimation(Animations.Collect)
            PlaySound("ring.wav")
            DirectCast(ObjectHit, Player).AddRings(1)
        End If
    End Function
    Public Overrides Sub Draw(ByVal gfx As System.Drawing.Graphics)
        ' During the last 64 frames the ring is drawn only on even framesleft, which makes it
        ' flicker before vanishing.
        If framesleft > 64 Or framesleft Mod 2 < 1 Then MyBase.Draw(gfx)
    End Sub
End Class
Public Class Shield
    Inherits GameObject
    Public Sub New()
        animationset = Animation.FromINI("shield\shield.ini")
    End Sub
    Public Overrides Sub Draw(ByVal gfx As System.Drawing.Graphics)
        ' Animate is called from Draw, and the shield is drawn only when framecount is even, so it
        ' shows on alternate frames.
        Animate()
        If framecount Mod 2 = 0 Then MyBase.Draw(gfx)
    End Sub
End Class
<DebugEntry("Shield Monitor", "shielditem.png", False)> _
Public Class ShieldMonitor
    Inherits MonitorBase
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        MyBase.New(x, y, right)
        image = New Bitmap("shielditem.png")
    End Sub
    Public Overrides Sub Powerup()
        objkilled.shielded = True
        PlaySound("shield.wav")
    End Sub
End Class
