''' <summary>
''' A boss version of the inherited walker that patrols back and forth and needs five rolling hits
''' to destroy. Act runs once per frame: it picks a speed from the waittime and hurttime counters,
''' applies gravity, moves, snaps to the object it stands on, resolves solid collisions and screen
''' edges, then animates. Hit runs when something touches it and starts the hurttime countdown that
''' Act uses to freeze movement. Reaching a wall, a platform end or a window edge sets waittime, so
''' Act pauses and then turns around. While clicked, Act lets the mouse drag it instead.
''' </summary>
<DebugEntry("MegaMoto", "megamoto.ini", 0, 0, True)> _
Public Class MegaMoto
    Inherits Motobug
    ''' <summary>
    ''' Rolling-player hits taken so far; reaching 5 explodes and deletes the boss.
    ''' </summary>
    Dim hitcount As Integer
    ''' <summary>
    ''' Frames left to stand still before turning around; set to 10 whenever movement toward a wall,
    ''' platform end or window edge is stopped.
    ''' </summary>
    Dim waittime As Integer
    ''' <summary>
    ''' Frames of invulnerability after a hit; while above zero, Act holds xspeed at 0 and Hit
    ''' ignores further damage.
    ''' </summary>
    Dim hurttime As Integer
    Public Overrides ReadOnly Property isBoss() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        MyBase.New(x, y, right)
        Me.animationset = Animation.FromINI("megamoto.ini")
    End Sub
    ''' <summary>
    ''' Only a rolling player damages it, at most once per 30-frame hurttime window, and that player
    ''' bounces off even while the boss is invulnerable; a non-rolling player is hurt instead.
    ''' Objects that are neither player nor enemy fall through to the function's default value,
    ''' CollisionType.None.
    ''' </summary>
    Public Overrides Function Hit(ByVal ObjectHit As GameObject, ByVal Side As Side) As CollisionType
        If ObjectHit.isPlayer Then
            Dim p As Player = ObjectHit
            If p.rolling Then
                If Me.hurttime = 0 Then
                    Me.hitcount += 1
                    Me.hurttime = 30
                    Me.ChangeAnimation(2)
                    PlaySound("bosshit.wav")
                    ' Checking for equality is enough because hitcount grows by one per accepted
                    ' hit.
                    If Me.hitcount = 5 Then
                        CreateObject(New Explosion(Me.X, Me.Y, 5))
                        Me.delete = True
                    End If
                End If
                Return CollisionType.Rebound
            Else
                Return CollisionType.Hurt
            End If
        ElseIf ObjectHit.isEnemy Then
            Return CollisionType.Solid
        End If
    End Function
    Public Overrides Sub Act()
        Dim newground As Boolean
        If Not Me.clicked Then
            ' Running state: raise the speed to at least 4 in the facing direction; speeds above 4
            ' are left for the decay further down.
            If Me.waittime = 0 And Me.hurttime = 0 Then
                If Math.Abs(xspeed) < 4 Then
                    Me.xspeed = 4 * Me.DirectionMultiplier
                End If
                Me.ChangeAnimation(1)
            ElseIf Me.hurttime = 0 Then
                Me.waittime -= 1
                Me.ChangeAnimation(0)
                If Me.waittime = 0 Then
                    Me.facingright = Not Me.facingright
                End If
            End If
            ' Example: a hit sets hurttime to 30, so for 30 frames xspeed stays 0, then the idle
            ' animation returns and the running branch resumes.
            If Me.hurttime > 0 Then
                Me.hurttime -= 1
                Me.xspeed = 0
                If Me.hurttime = 0 Then
                    Me.ChangeAnimation(0)
                End If

            End If

            If Not Me.ground Then
                Me.yspeed += 7D / 8D
            End If
            ' Speeds above 4, for example after a mouse throw, lose 7/8 per frame, scaled by
            ' DirectionMultiplier, until back near cruising speed.
            If Math.Abs(xspeed) > 4 Then
                xspeed += Me.DirectionMultiplier * -(7D / 8D)
            End If
            ' Facing follows the sign of xspeed; at 0 it keeps the previous facing, which
            ' preserves the flip made when waittime ends.
            Select Case Math.Sign(xspeed)
                Case 1
                    facingright = True
                Case -1
                    facingright = False
            End Select
            Me.X += Me.xspeed
            Me.Y += Me.yspeed
            ' Move with the platform by its horizontal shift since its last frame, and stop at
            ' either end of it, starting the wait before turning.
            If Me.ground And Me.objectstand IsNot Nothing Then
                Me.X += Me.objectstand.Left - Me.objectstand.lastpos.Left
                Bottom = Me.objectstand.Top
                If Me.Right >= Me.objectstand.Right Then
                    Me.Right = Me.objectstand.Right
                    If Me.xspeed > 0 Then
                        Me.waittime = 10
                    End If
                    Me.xspeed = Math.Min(Me.xspeed, 0)
                End If
                If Me.Left <= Me.objectstand.Left Then
                    Me.Left = Me.objectstand.Left
                    If Me.xspeed < 0 Then
                        Me.waittime = 10
                    End If
                    Me.xspeed = Math.Max(Me.xspeed, 0)
                End If
            End If
            For Each info In Me.CheckCollision()
                If isSet(info.CollisionType, CollisionType.Solid) Then
                    ' A Middle contact has no side, so one is picked from the larger speed
                    ' component: xspeed 3 and yspeed 1 gives Left, pinning Right to the obstacle's
                    ' Left. With both speeds 0 it stays Middle and no case below applies.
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
                            If Me.xspeed > 0 Then
                                Me.waittime = 10
                            End If
                            Me.xspeed = Math.Min(Me.xspeed, 0)
                        Case Side.Right
                            Me.Left = info.ObjectHit.Right
                            If Me.xspeed < 0 Then
                                Me.waittime = 10
                            End If
                            Me.xspeed = Math.Max(Me.xspeed, 0)
                    End Select
                End If
            Next
            ' Without a floor at the screen bottom, it is deleted once its top passes the bottom
            ' of the monitor it is on; otherwise that bottom edge acts as ground with no object to
            ' follow.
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
            ' ground is true only when this frame found a top contact or the screen bottom.
            Me.ground = newground
            If Not Me.ground Then
                Me.objectstand = Nothing
            End If
            Select Case screenboundmode
                Case ScreenWindow.NonConstantHScrolling
                    ' Wrap by one window width: with screenbounds X 100 and width 800, Left 905
                    ' becomes 105. lastpos moves too, so the next movement delta doesn't span the
                    ' whole window.
                    If Me.Left > screenbounds.Right Then
                        Me.Left = UnAdjustH(AdjustH(Me.Left) - screenbounds.Width)
                        Me.lastpos.X = UnAdjustH(AdjustH(Me.lastpos.X) - screenbounds.Width)
                    ElseIf Me.Right < screenbounds.Left Then
                        Me.Right = UnAdjustH(AdjustH(Me.Right) + screenbounds.Width)
                        Me.lastpos.X = UnAdjustH(AdjustH(Me.lastpos.Right) + screenbounds.Width) - Me.lastpos.Width
                    End If
                Case ScreenWindow.ConstantHVScrolling
                    ' In this mode the window edges act as walls, stopping it and starting the
                    ' wait-and-turn.
                    If Me.Right >= screenbounds.Right And Me.xspeed > 0 Then
                        Me.Right = screenbounds.Right
                        Me.xspeed = 0
                        Me.waittime = 10
                    ElseIf Me.Left <= screenbounds.Left And Me.xspeed < 0 Then
                        Me.Left = screenbounds.Left
                        Me.xspeed = 0
                        Me.waittime = 10
                    End If
            End Select
        Else
            ' Dragged: follow the cursor's movement, and take the displacement since the last
            ' frame as speed so it keeps moving when released.
            Me.X += Cursor.X - Me.lastmouse.X
            Me.Y += Cursor.Y - Me.lastmouse.Y
            Me.lastmouse = Cursor
            Me.xspeed = Me.Left - Me.lastpos.Left
            Me.yspeed = Me.Top - Me.lastpos.Top
        End If
        Me.Animate()
    End Sub
End Class
