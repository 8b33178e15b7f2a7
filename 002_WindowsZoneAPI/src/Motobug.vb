''' <summary>
''' An enemy that walks back and forth, pausing and turning when it meets a wall, a platform edge or
''' a screen limit, and that can be dragged with the mouse. Act either runs the walking physics or,
''' while clicked, follows the cursor and takes its speeds from the drag so it keeps moving when
''' released. waittime links these steps: each blocked move sets it to 10, it counts down while
''' animation 0 plays, and at zero the facing flips. Hit lets a rolling player destroy it.
''' </summary>
<DebugEntry("Motobug", "motobug.ini", 0, 0, True)> _
Public Class Motobug
    Inherits GameObject

    ''' <summary>
    ''' Pause length in ticks; zero means walking, so a new Motobug starts moving on its first tick.
    ''' </summary>
    Private waittime As Integer

    Public Overrides ReadOnly Property isEnemy() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        Me.X = x
        Me.Y = y
        Me.animationset = Animation.FromINI("motobug.ini")
        facingright = right
    End Sub

    ''' <summary>
    ''' A rolling player destroys it and spawns an ExplosionFlicky; any other player is hurt.
    ''' Another enemy counts as solid, so enemies block each other.
    ''' </summary>
    Public Overrides Function Hit(ByVal ObjectHit As GameObject, ByVal Side As Side) As CollisionType
        If ObjectHit.isPlayer Then
            Dim p As Player = CType(ObjectHit, Player)
            If p.rolling Then
                CreateObject(New ExplosionFlicky(X, Y))
                delete = True
                Return CollisionType.Rebound
            Else
                Return CollisionType.Hurt
            End If
        ElseIf ObjectHit.isEnemy Then
            Return CollisionType.Solid
        End If
    End Function

    Public Overrides Sub Act()
        If Not clicked Then
            Dim newground As Boolean

            If waittime = 0 Then
                ' Speed is raised to 4 only when below it, so a faster speed left by a drag
                ' release is kept and slowed by the step below.
                If Math.Abs(xspeed) < 4 Then
                    xspeed = 4 * DirectionMultiplier
                End If
                ChangeAnimation(1)
            Else
                waittime -= 1

                ChangeAnimation(0)

                ' Turning on the last pause tick means the next tick's 4 * DirectionMultiplier
                ' uses the new facing.
                If waittime = 0 Then
                    facingright = Not facingright
                End If
            End If

            If Not Me.ground Then yspeed += CDec(7 / 8)
            ' Any speed beyond 4 is changed by 7/8 per tick until the walking speed takes over.
            If Math.Abs(xspeed) > 4 Then xspeed += DirectionMultiplier * CDec(-7 / 8)

            ' Facing follows the actual motion, so a thrown Motobug faces its direction of travel;
            ' zero speed keeps the current facing.
            Select Case Math.Sign(xspeed)
                Case 1 : facingright = True
                Case -1 : facingright = False
            End Select

            X += xspeed
            Y += yspeed

            ' Riding an object: it moves by as much as that object moved since its last position
            ' and stays on its top, so it is carried along.
            If Me.ground And objectstand IsNot Nothing Then
                X += objectstand.Left - objectstand.lastpos.Left
                Bottom = objectstand.Top

                ' Reaching either end of the support clamps it there, removes speed toward the
                ' edge and starts a 10-tick pause, so it turns instead of walking off.
                If Right >= objectstand.Right Then
                    Right = objectstand.Right
                    If xspeed > 0 Then waittime = 10
                    xspeed = Math.Min(xspeed, 0)
                End If
                If Left <= objectstand.Left Then
                    Left = objectstand.Left
                    If xspeed < 0 Then waittime = 10
                    xspeed = Math.Max(xspeed, 0)
                End If
            End If

            For Each info In CheckCollision()
                If Not isSet(info.CollisionType, CollisionType.Solid) Then Continue For
                ' A Middle overlap gives no side, so the faster axis picks one: with xspeed 3 and
                ' yspeed 1 it is treated as hitting the object's Left side. Equal speeds use the
                ' vertical branch, and zero speed on the chosen axis leaves Middle, which no case
                ' below handles.
                If info.CollisionSide = Side.Middle Then
                    If Math.Abs(xspeed) > Math.Abs(yspeed) Then
                        Select Case Math.Sign(xspeed)
                            Case -1 : info.CollisionSide = Side.Right
                            Case 1 : info.CollisionSide = Side.Left
                        End Select
                    Else
                        Select Case Math.Sign(yspeed)
                            Case -1 : info.CollisionSide = Side.Bottom
                            Case 1 : info.CollisionSide = Side.Top
                        End Select
                    End If
                End If

                ' Each push-out removes only the velocity into the surface, and a side block also
                ' starts a pause.
                Select Case info.CollisionSide
                    Case Side.Top
                        Bottom = info.ObjectHit.Top
                        newground = True
                        objectstand = info.ObjectHit
                        yspeed = Math.Min(yspeed, 0)
                    Case Side.Bottom
                        Top = info.ObjectHit.Bottom
                        yspeed = Math.Max(yspeed, 0)
                    Case Side.Left
                        Right = info.ObjectHit.Left
                        If xspeed > 0 Then waittime = 10
                        xspeed = Math.Min(xspeed, 0)
                    Case Side.Right
                        Left = info.ObjectHit.Right
                        If xspeed < 0 Then waittime = 10
                        xspeed = Math.Max(xspeed, 0)
                End Select
            Next

            ' Without standonscreenbottom it is deleted once its top passes the bottom of the
            ' screen under it; with it, that bottom acts as a floor.
            If Not standonscreenbottom Then
                If Top >= CurrentScreenBounds(Point.Round(Position)).Bottom Then delete = True
            Else
                If Bottom >= CurrentScreenBounds(Point.Round(Position)).Bottom Then
                    Bottom = CurrentScreenBounds(Point.Round(Position)).Bottom
                    newground = True
                    objectstand = Nothing
                End If
            End If

            ' ground is rebuilt every tick from this tick's contacts, so leaving a support makes
            ' gravity apply on the next tick.
            Me.ground = newground

            If Me.ground = False Then
                objectstand = Nothing
            End If

            Select Case screenboundmode
                Case ScreenWindow.NonConstantHScrolling
                    ' Leaving one side moves it a full screen width to the other, and lastpos
                    ' shifts by the same amount so X minus lastpos is unchanged by the wrap.
                    If Left > screenbounds.Right Then
                        Left = UnAdjustH(AdjustH(Left) - screenbounds.Width)
                        lastpos.X = UnAdjustH(AdjustH(lastpos.X) - screenbounds.Width)
                    ElseIf Right < screenbounds.Left Then
                        Right = UnAdjustH(AdjustH(Right) + screenbounds.Width)
                        lastpos.X = UnAdjustH(AdjustH(lastpos.Right) + screenbounds.Width) - lastpos.Width
                    End If
                Case ScreenWindow.ConstantHVScrolling
                    ' Here the screen edges act as walls, with the same stop and 10-tick pause.
                    If Right >= screenbounds.Right And xspeed > 0 Then
                        Right = screenbounds.Right
                        xspeed = 0
                        waittime = 10
                    ElseIf Left <= screenbounds.Left And xspeed < 0 Then
                        Left = screenbounds.Left
                        xspeed = 0
                        waittime = 10
                    End If
            End Select
        Else
            ' It follows the cursor's movement since lastmouse, and the speeds become the distance
            ' moved since lastpos, so releasing it throws it with that motion.
            X += Cursor.X - lastmouse.X
            Y += Cursor.Y - lastmouse.Y
            lastmouse = Cursor
            xspeed = Left - lastpos.Left
            yspeed = Top - lastpos.Top
        End If

        ' Animation advances in both modes, after any ChangeAnimation above.
        Me.Animate()
    End Sub
End Class
