' An abstract breakable item box: players break it by rolling into it, and subclasses supply the
' Powerup effect and the icon image. Hit uses the player's state to decide whether to pop the box,
' bounce the player or act as a wall. Pop marks the box destroyed, spawns an explosion and a
' MonitorImage whose ReachedTop event calls Powerup, and stores the player in objkilled for
' Powerup to use. Act moves it only while it has speed, such as after being knocked from below,
' and after destruction counts frames until deletion. Draw shows the box with a blinking icon, or
' the broken base once destroyed.
Imports System.Drawing

Public MustInherit Class MonitorBase
    Inherits GameObject
    Public destroyed As Boolean
    ''' <summary>
    ''' Shared by all monitors and loaded from files relative to the working directory the first
    ''' time the class is used.
    ''' </summary>
    Public Shared monimg As New Bitmap("Monitor.png")
    Public Shared brokeimg As New Bitmap("Monbroke.png")
    ''' <summary>
    ''' The icon set by the subclass; drawn inside the box and passed to the MonitorImage on Pop.
    ''' </summary>
    Public image As Bitmap
    Public Overrides ReadOnly Property Bounds() As Rectangle
        Get
            ' A 32 by 32 box centered on X, Y.
            Return New Rectangle(Me.X - 16, Me.Y - 16, 32, 32)
        End Get
    End Property
    Public Overrides Property Left() As Integer
        Get
            Return MyBase.Left
        End Get
        Set(ByVal value As Integer)
            ' Keeps the center-based position consistent with Bounds: setting Left to 100 puts X
            ' at 116.
            X = value + 16
        End Set
    End Property
    Public Overrides Property Top() As Integer
        Get
            Return MyBase.Top
        End Get
        Set(ByVal value As Integer)
            Y = value + 16
        End Set
    End Property

    Public Sub New(ByVal X As Decimal, ByVal Y As Decimal, ByVal right As Boolean)
        Me.X = X
        Me.Y = Y
    End Sub
    Public MustOverride Sub Powerup()
    ''' <summary>
    ''' The player that broke it, stored in Pop before Powerup can run.
    ''' </summary>
    Public objkilled As Player
    Public Overrides Function Hit(ByVal ObjectHit As GameObject, ByVal Side As Module1.Side) As Module1.CollisionType
        ' Once destroyed it no longer collides with anything.
        If Me.destroyed Then Return CollisionType.None
        If ObjectHit.isPlayer Then
            Dim p As Player = ObjectHit
            ' A grounded rolling player pops it and passes through (None); any other grounded
            ' player meets a wall.
            If p.ground Then
                If p.rolling Then
                    Me.Pop(p)
                    Return CollisionType.None
                Else
                    Return CollisionType.Solid
                End If
            Else
                If p.rolling Then
                    ' Airborne rolling: falling onto it during a jump pops it and bounces the
                    ' player, while falling without a jump is solid. Rising or level from below
                    ' knocks it upward at speed -4, which starts Act's physics.
                    If p.yspeed > 0 Then
                        If p.jumping Then
                            Me.Pop(p)
                            Return CollisionType.Rebound
                        Else
                            Return CollisionType.Solid
                        End If
                    Else
                        If p.Y > Me.Y Then
                            Me.yspeed = -4
                        End If
                        Return CollisionType.Solid
                    End If
                Else
                    Return CollisionType.Solid
                End If
            End If
        Else
            Return CollisionType.Solid
        End If
    End Function
    Public Sub Pop(ByVal ObjectHit As Player)
        ' destroyed is set first so that later Hit calls return None and Draw switches to the
        ' broken image.
        Me.destroyed = True
        CreateObject(New Explosion(Me.X, Me.Y))
        Dim obj As New MonitorImage(Me.X, Me.Y, Me.image)
        ' Powerup runs when the MonitorImage raises ReachedTop, not at the moment of popping.
        AddHandler obj.ReachedTop, AddressOf Powerup
        CreateObject(obj)
        Me.objkilled = ObjectHit
    End Sub

    Public Overrides Sub Act()
        Dim newground As Boolean
        If Not Me.clicked Then
            ' Physics run only while it has speed and isn't destroyed, so a resting monitor stays
            ' exactly where it was placed, even in mid-air.
            If (Me.xspeed <> 0 Or Me.yspeed <> 0) And Not Me.destroyed Then
                If Not Me.ground Then
                    Me.yspeed += 7D / 8D
                End If
                ' Friction of 7/8 in the air and 9/10 on the ground; Math.Min stops speed at
                ' exactly 0, so 0.5 on the ground drops by 0.5, not 0.9.
                If Me.xspeed <> 0 Then
                    If Not Me.ground Then
                        Me.xspeed -= Math.Sign(xspeed) * Math.Min(7D / 8D, Math.Abs(xspeed))
                    Else
                        Me.xspeed -= Math.Sign(xspeed) * Math.Min(9D / 10D, Math.Abs(xspeed))
                    End If
                End If
                Select Case Math.Sign(xspeed)
                    Case 1
                        facingright = True
                    Case -1
                        facingright = False
                End Select
                Me.X += Me.xspeed
                Me.Y += Me.yspeed
                ' Moves with a platform it rests on by that platform's horizontal shift since its
                ' last frame.
                If Me.ground And Me.objectstand IsNot Nothing Then
                    Me.X += Me.objectstand.Left - Me.objectstand.lastpos.Left
                    Bottom = Me.objectstand.Top
                End If
                For Each info In Me.CheckCollision()
                    If isSet(info.CollisionType, CollisionType.Solid) Then
                        ' A Middle contact gets a side from the larger speed component, and stays
                        ' Middle (ignored below) when both speeds are 0.
                        If info.CollisionSide = Side.Middle Then
                            If Math.Abs(Me.xspeed) > Math.Abs(Me.yspeed) Then
                                Select Case Math.Sign(Me.xspeed)
                                    Case -1
                                        info.CollisionSide = Side.Right
                                    Case 0, 1
                                        info.CollisionSide = Side.Left
                                End Select
                            Else
                                Select Case Math.Sign(Me.yspeed)
                                    Case -1
                                        info.CollisionSide = Side.Bottom
                                    Case 1
                                        info.CollisionSide = Side.Top
                                End Select
                            End If
                        End If
                        Select Case info.CollisionSide
                            Case Side.Top
                                Bottom = info.ObjectHit.Top
                                newground = True
                                Me.objectstand = info.ObjectHit
                                Me.yspeed = Math.Min(Me.yspeed, 0)
                            Case Side.Bottom
                                Me.Top = info.ObjectHit.Bottom
                                Me.yspeed = Math.Max(Me.yspeed, 0)
                            Case Side.Left
                                Me.Right = info.ObjectHit.Left
                                Me.xspeed = Math.Min(Me.xspeed, 0)
                            Case Side.Right
                                Me.Left = info.ObjectHit.Right
                                Me.xspeed = Math.Max(Me.xspeed, 0)
                        End Select
                    End If
                Next
                ' Without a screen-bottom floor it is deleted when its top passes the monitor's
                ' bottom edge; otherwise that edge becomes ground.
                If Not standonscreenbottom Then
                    If Me.Top >= CurrentScreenBounds(Point.Round(Me.Position)).Bottom Then
                        Me.delete = True
                    End If
                Else
                    If Me.Bottom >= CurrentScreenBounds(Point.Round(Me.Position)).Bottom Then
                        Me.Bottom = CurrentScreenBounds(Point.Round(Me.Position)).Bottom
                        newground = True
                        Me.objectstand = Nothing
                    End If
                End If
                Me.ground = newground
                If Not Me.ground Then
                    Me.objectstand = Nothing
                End If
                Select Case screenboundmode
                    Case ScreenWindow.NonConstantHScrolling
                        ' Wraps by one window width, moving lastpos too so the movement delta
                        ' doesn't span the window.
                        If Me.Left > screenbounds.Right Then
                            Me.Left = UnAdjustH(AdjustH(Me.Left) - screenbounds.Width)
                            Me.lastpos.X = UnAdjustH(AdjustH(Me.lastpos.X) - screenbounds.Width)
                        ElseIf Me.Right < screenbounds.Left Then
                            Me.Right = UnAdjustH(AdjustH(Me.Right) + screenbounds.Width)
                            Me.lastpos.X = UnAdjustH(AdjustH(Me.lastpos.Right) + screenbounds.Width) - Me.lastpos.Width
                        End If
                    Case ScreenWindow.ConstantHVScrolling
                        ' In this mode the window edges stop it dead, with no bounce.
                        If Me.Right >= screenbounds.Right And Me.xspeed > 0 Then
                            Me.Right = screenbounds.Right
                            Me.xspeed = 0
                        ElseIf Me.Left <= screenbounds.Left And Me.xspeed < 0 Then
                            Me.Left = screenbounds.Left
                            Me.xspeed = 0
                        End If
                End Select
            End If
        Else
            ' Mouse drag: follows the cursor, and the displacement since the last frame becomes
            ' its speed.
            Me.X += Cursor.X - Me.lastmouse.X
            Me.Y += Cursor.Y - Me.lastmouse.Y
            Me.lastmouse = Cursor
            Me.xspeed = Me.Left - Me.lastpos.Left
            Me.yspeed = Me.Top - Me.lastpos.Top
        End If
        ' While intact, framecount alternates between 0 and 1, which makes the icon blink. Once
        ' destroyed it counts upward until 200, so the broken box is deleted about 200 frames
        ' after the pop.
        Me.framecount += 1
        If Not destroyed Then Me.framecount = Me.framecount Mod 2
        If Me.framecount = 200 Then Me.delete = True
    End Sub
    Public Overrides Sub Draw(ByVal gfx As Graphics)
        If Not Me.destroyed Then
            gfx.DrawImage(monimg, AdjustRect(Me.Bounds))
            ' The icon is drawn only when framecount is 0, which is every other frame.
            If framecount = 0 Then gfx.DrawImage(Me.image, AdjustH(Me.X - 8), AdjustV(Me.Y - 10), 16, 16)
            If showdebug Then
                gfx.DrawRectangle(Pens.Yellow, AdjustRect(Me.lastpos))
                gfx.DrawRectangle(Pens.Green, AdjustRect(Me.Bounds))
            End If
        Else
            ' The broken image covers only the lower half of the box, from Y down 16 pixels.
            gfx.DrawImage(brokeimg, AdjustH(Me.X - 16), AdjustV(Me.Y), 32, 16)
        End If
    End Sub
End Class
