''' <summary>
''' Spike hazards that are solid on every side and add Hurt on the pointed side: Bottom for SpikesD,
''' Top for SpikesU, and Right or Left for SpikesH depending on facingright. All orientations load
''' spikes.ini and report hurtsPlayer as True. They differ in animnum (SpikesD sets 2, SpikesU sets
''' 1, SpikesH leaves it unset) and in which side Hit flags. SpikesP is an upward spike that is also
''' pushable and runs its own gravity, friction, platform-riding and collision handling each frame.
''' </summary>
<DebugEntry("Spikes (Down)", "spikes.ini", 2, 0, False)> _
Public Class SpikesD
    Inherits GameObject
    Public Overrides ReadOnly Property hurtsPlayer() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Sub New(ByVal xpos As Decimal, ByVal ypos As Decimal)
        animationset = Animation.FromINI("spikes.ini")
        X = xpos
        Y = ypos
        animnum = 2
        lastpos = Bounds
    End Sub
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        Me.New(x, y)
    End Sub
    Public Overrides Function Hit(ByVal ObjectHit As WindowsZoneAPI.GameObject, ByVal Side As WindowsZoneAPI.Side) As WindowsZoneAPI.CollisionType
        Dim t As CollisionType = CollisionType.Solid
        If Side = Module1.Side.Bottom Then t = t Or CollisionType.Hurt
        Return t
    End Function
End Class
''' <summary>
''' The facing flag from the three-argument constructor decides which side is sharp; the
''' two-argument form leaves facingright at its default.
''' </summary>
<DebugEntry("Spikes (Horizontal)", "spikes.ini", 0, 0, True)> _
Public Class SpikesH
    Inherits GameObject
    Public Overrides ReadOnly Property hurtsPlayer() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Sub New(ByVal xpos As Decimal, ByVal ypos As Decimal)
        animationset = Animation.FromINI("spikes.ini")
        X = xpos
        Y = ypos
        lastpos = Bounds
    End Sub
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        Me.New(x, y)
        facingright = right
    End Sub
    Public Overrides Function Hit(ByVal ObjectHit As WindowsZoneAPI.GameObject, ByVal Side As WindowsZoneAPI.Side) As WindowsZoneAPI.CollisionType
        Dim t As CollisionType = CollisionType.Solid
        ' Facing right makes the Right side hurt; otherwise the Left side does. Every other side,
        ' including Middle, returns Solid alone.
        If facingright Then
            If Side = Module1.Side.Right Then t = t Or CollisionType.Hurt
        Else
            If Side = Module1.Side.Left Then t = t Or CollisionType.Hurt
        End If
        Return t
    End Function
End Class
<DebugEntry("Spikes (Up + Physics)", "spikes.ini", 1, 0, False)> _
Public Class SpikesP
    Inherits SpikesU
    Public Overrides ReadOnly Property Pushable() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Sub New(ByVal X As Decimal, ByVal Y As Decimal)
        MyBase.New(X, Y)
    End Sub
    Public Sub New(ByVal X As Decimal, ByVal Y As Decimal, ByVal right As Boolean)
        MyBase.New(X, Y, right)
    End Sub
    Public Overrides Sub Act()
        ' Stays False unless a top contact or the screen floor sets it this frame. It then becomes
        ' ground, so ground is recomputed every frame rather than carried over.
        Dim standingnow As Boolean
        If Not clicked Then
            ' Gravity of 0.4375 per frame applies only while airborne.
            If Not ground Then yspeed += 0.4375@
            ' Friction slows horizontal motion toward zero, by 0.4375 per frame in the air and
            ' 0.09 on the ground. Math.Min keeps it from overshooting: on the ground, xspeed 0.05
            ' becomes 0, not -0.04.
            If xspeed <> 0 Then
                If Not ground Then
                    xspeed -= Math.Sign(xspeed) * (Math.Min(0.4375@, Math.Abs(xspeed)))
                Else
                    xspeed -= Math.Sign(xspeed) * (Math.Min(0.09@, Math.Abs(xspeed)))
                End If
            End If
            ' Facing changes only while moving; at zero speed the last direction is kept.
            Select Case Math.Sign(xspeed)
                Case 1
                    facingright = True
                Case -1
                    facingright = False
            End Select
            X += xspeed
            Y += yspeed
            ' While standing on an object, the spike is carried by that object's horizontal move
            ' since its last position and kept on its top, so it rides moving platforms.
            If ground And objectstand IsNot Nothing Then
                X += objectstand.Left - objectstand.lastpos.Left
                Bottom = objectstand.Top
            End If
            For Each c As CollisionInfo In CheckCollision()
                If isSet(c.CollisionType, CollisionType.Solid) Then
                    ' Middle contacts get a side from the dominant axis of motion, as in
                    ' ScatteredRing.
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
                    ' Each solid side stops only motion into the obstacle. Landing clamps yspeed
                    ' to zero or less and records the object stood on, and a head hit clamps it to
                    ' zero or more. Side hits zero xspeed only when the spike is moving toward the
                    ' wall.
                    Select Case c.CollisionSide
                        Case Side.Top
                            Bottom = c.ObjectHit.Top
                            standingnow = True
                            objectstand = c.ObjectHit
                            yspeed = Math.Min(yspeed, 0)
                        Case Side.Bottom
                            Top = c.ObjectHit.Bottom
                            yspeed = Math.Max(yspeed, 0)
                        Case Side.Left
                            Right = c.ObjectHit.Left
                            xspeed = Math.Min(xspeed, 0)
                        Case Side.Right
                            Left = c.ObjectHit.Right
                            xspeed = Math.Max(xspeed, 0)
                    End Select
                End If
            Next
            ' Falling below the screen deletes the spike unless standonscreenbottom makes the
            ' screen bottom a floor. Standing there clears objectstand, so no platform carry
            ' applies.
            If Not standonscreenbottom Then
                If Top >= CurrentScreenBounds(Position).Bottom Then
                    delete = True
                End If
            Else
                If Bottom >= CurrentScreenBounds(Position).Bottom Then
                    Bottom = CurrentScreenBounds(Position).Bottom
                    standingnow = True
                    yspeed = Math.Min(yspeed, 0)
                    objectstand = Nothing
                End If
            End If
            ' ground and objectstand are settled only after all contacts, so leaving a platform
            ' clears both in the same frame.
            ground = standingnow
            If Not ground Then objectstand = Nothing
            ' Horizontal wrap works as for ScatteredRing. In the constant-scrolling mode the edges
            ' stop the spike instead of bouncing it.
            Select Case screenboundmode
                Case ScreenWindow.NonConstantHScrolling
                    If Left > screenbounds.Right Then
                        Left = UnAdjustH(AdjustH(Left) - screenbounds.Width)
                        lastpos.X = UnAdjustH(AdjustH(lastpos.X) - screenbounds.Width)
                    ElseIf Right < screenbounds.Left Then
                        Right = UnAdjustH(AdjustH(Right) + screenbounds.Width)
                        lastpos.X = UnAdjustH(AdjustH(lastpos.Right) + screenbounds.Width) - lastpos.Width
                    End If
                Case ScreenWindow.ConstantHVScrolling
                    If Right >= screenbounds.Right And xspeed > 0 Then
                        Right = screenbounds.Right
                        xspeed = 0
                    ElseIf Left <= screenbounds.Left And xspeed < 0 Then
                        Left = screenbounds.Left
                        xspeed = 0
                    End If
            End Select
        Else
            ' While clicked, the spike follows the cursor and takes its speed from the move since
            ' lastpos, so it keeps that motion on release.
            X += Cursor.X - lastmouse.X
            Y += Cursor.Y - lastmouse.Y
            lastmouse = Cursor
            xspeed = Left - lastpos.Left
            yspeed = Top - lastpos.Top
        End If
        Animate()
    End Sub
End Class
<DebugEntry("Spikes (Up)", "spikes.ini", 1, 0, False)> _
Public Class SpikesU
    Inherits GameObject
    Public Overrides ReadOnly Property hurtsPlayer() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Sub New(ByVal xpos As Decimal, ByVal ypos As Decimal)
        animationset = Animation.FromINI("spikes.ini")
        X = xpos
        Y = ypos
        animnum = 1
        lastpos = Bounds
    End Sub
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        Me.New(x, y)
    End Sub
    Public Overrides Function Hit(ByVal ObjectHit As WindowsZoneAPI.GameObject, ByVal Side As WindowsZoneAPI.Side) As WindowsZoneAPI.CollisionType
        Dim t As CollisionType = CollisionType.Solid
        ' Only a Top contact hurts. SpikesP inherits this, so a pushed spike still hurts only from
        ' above.
        If Side = Module1.Side.Top Then t = t Or CollisionType.Hurt
        Return t
    End Function
End Class
