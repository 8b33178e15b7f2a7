' A crab enemy walks left, pauses, throws, walks right, pauses and throws again, with each step
' timed by a frame count. It also applies gravity, rides on objects it stands on and resolves
' solid collisions. Hitting a wall, a platform edge or a screen edge sends the cycle straight to
' the matching pause step, so the crab throws and then turns around. Each throw spawns two nested
' Projectile objects that arc upward in opposite directions and hurt on contact. While clicked,
' the crab and its projectiles follow the mouse instead, and their speeds come from the drag so
' they keep moving when released.
Imports System.Drawing
Imports WindowsZoneAPI
<DebugEntry("Crabmeat", "objects\Crabmeat\Crabmeat.ini", 0, 0, True)> Public Class Crabmeat
    Inherits GameObject
    ''' <summary>
    ''' mode is the patrol step, kept in 0..5, and timer counts frames within that step; every step
    ''' change resets timer to 0 along with it.
    ''' </summary>
    Private mode%, timer%
    Public Overrides ReadOnly Property isEnemy As Boolean
        Get
            Return True
        End Get
    End Property

    Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        Me.X = x
        Me.Y = y
        Me.animationset = Animation.FromINI("objects\Crabmeat\Crabmeat.ini")
        Me.facingright = right
    End Sub
    ''' <summary>
    ''' A rolling player destroys the crab and rebounds, a non-rolling player is hurt, and another
    ''' enemy is solid; for any other object the function returns CollisionType's default value.
    ''' </summary>
    Overrides Function Hit(ByVal ObjectHit As GameObject, ByVal Side As Side) As CollisionType
        If ObjectHit.isPlayer Then
            Dim playerHit As Player = CType(ObjectHit, Player)
            If playerHit.rolling Then
                CreateObject(New ExplosionFlicky(X, Y))
                delete = True
                Hit = CollisionType.Rebound
            Else
                Hit = CollisionType.Hurt
            End If
        ElseIf ObjectHit.isEnemy Then
            Hit = CollisionType.Solid
        End If
    End Function
    Overrides Sub Act()
        Dim onGround As Boolean 'make sure you declare ground variable
        If Not clicked Then
            Select Case mode
                Case 0 'walk left
                    ChangeAnimation(1)
                    ' Speed is forced to at least 2 leftward, and any excess decays by 0.875 per
                    ' frame: a speed of -4 moves -3.125, then -2.25, then -1.375, then settles at
                    ' -2.
                    xspeed = Math.Min(-2, xspeed)
                    If xspeed < -2 Then xspeed += 0.875D
                    timer += 1 'Timer system for this goes: walk left wait walk right wait...
                    ' Walking lasts 40 frames and the pauses and throws that follow last 10 each.
                    If timer = 40 Then
                        timer = 0
                        mode += 1
                    End If
                Case 1 'walk left wait
                    ChangeAnimation(0)
                    xspeed = 0
                    timer += 1
                    If timer = 10 Then
                        timer = 0
                        mode += 1
                    End If
                Case 2 'throw left
                    ChangeAnimation(3)
                    xspeed = 0
                    timer += 1
                    ' timer is already 1 on the first throw frame, so the projectiles are spawned
                    ' exactly once per throw step.
                    If timer = 1 Then
                        ' One projectile goes 16 left heading left and one 16 right heading right,
                        ' so both throw steps fire in both directions.
                        CreateObject(New Projectile(X - 16, Y + 4, False))
                        CreateObject(New Projectile(X + 16, Y + 4, True))
                    End If
                    If timer = 10 Then
                        timer = 0
                        mode += 1
                    End If
                Case 3 'walk right
                    ChangeAnimation(2)
                    xspeed = Math.Max(2, xspeed)
                    If xspeed > 2 Then xspeed -= 0.875D
                    timer += 1
                    If timer = 40 Then
                        timer = 0
                        mode += 1
                    End If
                Case 4 'walk right wait
                    ChangeAnimation(0)
                    xspeed = 0
                    timer += 1
                    If timer = 10 Then
                        timer = 0
                        mode += 1
                    End If
                Case 5 'throw right
                    ChangeAnimation(3)
                    xspeed = 0
                    timer += 1
                    If timer = 1 Then
                        CreateObject(New Projectile(X - 16, Y + 4, False))
                        CreateObject(New Projectile(X + 16, Y + 4, True))
                    End If
                    If timer = 10 Then
                        timer = 0
                        mode += 1
                    End If
            End Select
            ' Step 5 advancing to 6 wraps back to 0, restarting the walk left.
            mode = mode Mod 6
            ' Gravity checks ground as it was left last frame, because ground is only reassigned
            ' further down.
            If Not ground Then yspeed += 0.875D
            X += xspeed
            Y += yspeed

            ' While riding, the crab moves by the platform's horizontal movement since its last
            ' frame and stays snapped to its top. Reaching either edge of the platform acts like a
            ' wall, which keeps the crab from walking off.
            If ground And objectstand IsNot Nothing Then 'if on an object
                X += objectstand.Left - objectstand.lastpos.Left
                Bottom = objectstand.Top
                If Right >= objectstand.Right Then 'detect bumping into object's sides
                    Right = objectstand.Right
                    ' Not applies to the whole comparison here, so the check is mode <> 4; it
                    ' keeps an ongoing pause from restarting its timer.
                    If xspeed > 0 And Not mode = 4 Then
                        timer = 0
                        mode = 4
                    End If
                    xspeed = Math.Min(xspeed, 0)
                End If
                If Left <= objectstand.Left Then
                    Left = objectstand.Left
                    If xspeed < 0 And Not mode = 1 Then
                        timer = 0
                        mode = 1
                    End If
                    xspeed = Math.Max(xspeed, 0)
                End If
            End If

            For Each collision As CollisionInfo In CheckCollision()
                If isSet(collision.CollisionType, CollisionType.Solid) Then
                    ' With no side reported, the side is inferred from the larger speed: moving
                    ' left means the crab hit the object's right side. If both speeds are zero,
                    ' the side stays Middle and nothing below applies.
                    If collision.CollisionSide = Side.Middle Then
                        ' Both-zero speeds fall into the vertical branch, where sign 0 matches no
                        ' case.
                        If Math.Abs(xspeed) > Math.Abs(yspeed) Then
                            Select Case Math.Sign(xspeed)
                                Case -1
                                    collision.CollisionSide = Side.Right
                                Case 0, 1
                                    collision.CollisionSide = Side.Left
                            End Select
                        Else
                            Select Case Math.Sign(yspeed)
                                Case -1
                                    collision.CollisionSide = Side.Bottom
                                Case 1
                                    collision.CollisionSide = Side.Top
                            End Select
                        End If
                    End If
                    Select Case collision.CollisionSide
                        ' Landing on top records the object as objectstand, so the riding step
                        ' above follows it next frame. Speed is clamped rather than zeroed, so
                        ' upward motion survives.
                        Case Side.Top
                            Bottom = collision.ObjectHit.Top
                            onGround = True
                            objectstand = collision.ObjectHit
                            yspeed = Math.Min(yspeed, 0)
                        Case Side.Bottom
                            Top = collision.ObjectHit.Bottom
                            yspeed = Math.Max(yspeed, 0)
                        Case Side.Left
                            Right = collision.ObjectHit.Left
                            ' Running into an object's left side while moving right jumps to the
                            ' right-walk pause, so the crab throws and then heads left; the Right
                            ' case mirrors this with step 1.
                            If xspeed > 0 And Not mode = 4 Then
                                timer = 0
                                mode = 4
                            End If
                            xspeed = Math.Min(xspeed, 0)
                        Case Side.Right
                            Left = collision.ObjectHit.Right
                            If xspeed < 0 And Not mode = 1 Then
                                timer = 0
                                mode = 1
                            End If
                            xspeed = Math.Max(xspeed, 0)
                    End Select
                End If
            Next
            ' Without a floor at the screen bottom, the crab is deleted once its top passes the
            ' bottom of the screen it is on; otherwise that bottom acts as ground.
            If Not standonscreenbottom Then 'delete object when off screen
                If Top >= CurrentScreenBounds(Point.Round(Position)).Bottom Then
                    delete = True
                End If
            Else 'or land on the screen boundary
                If Bottom >= CurrentScreenBounds(Point.Round(Position)).Bottom Then
                    Bottom = CurrentScreenBounds(Point.Round(Position)).Bottom
                    onGround = True
                    objectstand = Nothing
                End If
            End If
            'Always need this here so that it changes back to false when the object moves
            'off its standing object
            Me.ground = onGround
            ' objectstand is cleared when airborne, so the riding step does not pull a falling
            ' crab along with its old platform.
            If Not ground Then objectstand = Nothing
            Select Case screenboundmode 'screen bounds collision
                ' Leaving one side wraps the crab by one screen width to the other side. lastpos
                ' is shifted by the same amount, so anything measured against lastpos, such as
                ' riding or drag speed, sees no jump.
                Case ScreenWindow.NonConstantHScrolling 'wrap
                    If Left > screenbounds.Right Then
                        Left = UnAdjustH(AdjustH(Left) - screenbounds.Width)
                        lastpos.X = UnAdjustH(AdjustH(lastpos.X) - screenbounds.Width)
                    ElseIf Right < screenbounds.Left Then
                        Right = UnAdjustH(AdjustH(Right) + screenbounds.Width)
                        lastpos.X = UnAdjustH(AdjustH(lastpos.Right) + screenbounds.Width) - lastpos.Width
                    End If
                Case 1
                    'we actually do nothing here
                Case ScreenWindow.ConstantHVScrolling
                    ' In this mode the screen edges behave like walls and send the crab to the
                    ' same pause steps as a solid object would.
                    If Right >= screenbounds.Right And xspeed > 0 Then
                        Right = screenbounds.Right
                        xspeed = 0
                        If Not mode = 4 Then
                            timer = 0
                            mode = 4
                        End If
                    ElseIf Left <= screenbounds.Left And xspeed < 0 Then
                        Left = screenbounds.Left
                        xspeed = 0
                        If Not mode = 1 Then
                            timer = 0
                            mode = 1
                        End If
                    End If
            End Select
        Else
            ' While dragged, the crab moves by the cursor's change since last frame. Its speed
            ' becomes the displacement from lastpos, so releasing it keeps that motion.
            X += Cursor.X - lastmouse.X
            Y += Cursor.Y - lastmouse.Y
            lastmouse = Cursor
            xspeed = Left - lastpos.Left
            yspeed = Top - lastpos.Top
        End If
        ' Animate runs whether or not the object is being dragged.
        Animate()
    End Sub
    ''' <summary>
    ''' Thrown by Crabmeat, this object never checks collisions itself; it only reports Hurt to
    ''' whatever touches it and falls until it leaves the screen.
    ''' </summary>
    Public Class Projectile
        Inherits GameObject
        Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
            Me.X = x
            Me.Y = y
            Me.animationset = Animation.FromINI("objects\Crabmeat\Crabmeat.ini")
            Me.ChangeAnimation(4)
            ' Launched upward at 8, with gravity of 0.875 added before each move: after n frames
            ' yspeed is -8 + 0.875n, so the tenth frame is the first that moves downward.
            Me.yspeed = -8
            Me.facingright = right
        End Sub
        Overrides Function Hit(ByVal ObjectHit As GameObject, ByVal Side As Side) As CollisionType
            Hit = CollisionType.Hurt
        End Function
        Overrides Sub Act()
            If Not clicked Then
                yspeed += 0.875D
                ' Horizontal speed is kept at least 2 in the facing direction, and any excess
                ' beyond 2 is reduced by 0.875 per frame.
                If facingright Then
                    xspeed = Math.Max(xspeed, 2)
                Else
                    xspeed = Math.Min(xspeed, -2)
                End If
                If Math.Abs(xspeed) > 2 Then xspeed += DirectionMultiplier * (-0.875D)
                X += xspeed
                Y += yspeed
                ' Projectiles pass through everything, so one is removed once its top passes the
                ' bottom of the screen it is on.
                If Top >= CurrentScreenBounds(Point.Round(Position)).Bottom Then delete = True
                ' Only the wrapping mode is handled, so in other modes a projectile can pass
                ' beyond the side edges.
                Select Case screenboundmode 'screen bounds collision
                    Case ScreenWindow.NonConstantHScrolling 'wrap
                        If Left > screenbounds.Right Then
                            Left = UnAdjustH(AdjustH(Left) - screenbounds.Width)
                            lastpos.X = UnAdjustH(AdjustH(lastpos.X) - screenbounds.Width)
                        ElseIf Right < screenbounds.Left Then
                            Right = UnAdjustH(AdjustH(Right) + screenbounds.Width)
                            lastpos.X = UnAdjustH(AdjustH(lastpos.Right) + screenbounds.Width) - lastpos.Width
                        End If
                End Select
            Else
                X += Cursor.X - lastmouse.X
                Y += Cursor.Y - lastmouse.Y
                lastmouse = Cursor
                xspeed = Left - lastpos.Left
                yspeed = Top - lastpos.Top
            End If
            Animate()
        End Sub
    End Class
End Class
