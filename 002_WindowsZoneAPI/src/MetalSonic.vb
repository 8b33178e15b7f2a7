''' <summary>
''' A computer-controlled boss built on the Player class. Instead of reading input,
''' UpdateControllerData fills its controller's held and pressed buttons each frame from where the
''' first entry in Module1.objects is relative to it, and can start a spindash directly. The
''' constructor reads movement constants from metalsonic.ini. Reset respawns it at the shared
''' restart point while lives remain and deletes it otherwise.
''' </summary>
<DebugEntry("Metal Sonic", "metalsonic.ini", 0, 0, True)> _
Public Class MetalSonic
    Inherits Player
    Public Overrides ReadOnly Property isBoss() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        Me.X = x
        Me.Y = y
        Me.facingright = right
        Dim infoset As Rat234.IniFile = Rat234.IniFile.FromFile("metalsonic.ini")
        Me.animationset = Animation.FromINI("metalsonic.ini")
        ' Each constant defaults to 0 when its key is missing and is parsed with the invariant
        ' culture, so a value such as 0.5 reads the same under any system locale.
        Me.gravity = Decimal.Parse(infoset.GetValueOrDefault("gravity", "0"), Globalization.CultureInfo.InvariantCulture)
        Me.jumpspeed = Decimal.Parse(infoset.GetValueOrDefault("jumpspeed", "0"), Globalization.CultureInfo.InvariantCulture)
        Me.topspeed = Decimal.Parse(infoset.GetValueOrDefault("topspeed", "0"), Globalization.CultureInfo.InvariantCulture)
        Me.acceleration = Decimal.Parse(infoset.GetValueOrDefault("acceleration", "0"), Globalization.CultureInfo.InvariantCulture)
        Me.deceleration = Decimal.Parse(infoset.GetValueOrDefault("deceleration", "0"), Globalization.CultureInfo.InvariantCulture)
        Me.brakes = Decimal.Parse(infoset.GetValueOrDefault("brakes", "0"), Globalization.CultureInfo.InvariantCulture)
        Me.canroll = True
        Me.canspindash = True
        Me.animnum = Animations.Pickup
        ' Seeding lastpos with the current bounds keeps the first frame's movement delta at zero.
        Me.lastpos = Me.Bounds
        Me.lives = 1
    End Sub
    Public Overrides Sub UpdateControllerData()
        ' ButtonsPressed is cleared on every call and set only when a button goes from not held to
        ' held, so it marks a one-frame press; Jump below is the exception.
        Me.mycontroller.ButtonsPressed.Clear()
        If Module1.objects.Item(0).Y < Me.Y Then
            If Not Me.mycontroller.ButtonsHeld.Up Then
                Me.mycontroller.ButtonsPressed.Up = True
            End If
            Me.mycontroller.ButtonsHeld.Up = True
        Else
            Me.mycontroller.ButtonsHeld.Up = False
        End If
        ' Between 10 and 100 pixels away horizontally: if their speeds differ by more than 5 it
        ' holds Down; otherwise, when not jumping, rolling or dying, it starts a short spindash
        ' with a charge count of 2.
        If Math.Abs(Module1.objects.Item(0).X - Me.X) < 100 And Math.Abs(Module1.objects.Item(0).X - Me.X) > 10 Then
            If Math.Abs(Module1.objects.Item(0).xspeed - Me.xspeed) > 5 Then
                If Not Me.mycontroller.ButtonsHeld.Down Then
                    Me.mycontroller.ButtonsPressed.Down = True
                End If
                Me.mycontroller.ButtonsHeld.Down = True
            ElseIf Not Me.jumping And Not Me.rolling And Not Me.dying Then
                Me.mycontroller.ButtonsHeld.Down = False
                Me.ChangeAnimation(Animations.Spindash)
                If Not Me.spindashing Then PlaySound("roll.wav")
                Me.spindashing = True
                Me.rolling = True
                Me.xspeed = 0
                Me.spindashcount = 2
            End If
        Else
            Me.mycontroller.ButtonsHeld.Down = False
        End If
        ' Within 14 pixels the left and right held states keep their previous values, so it
        ' doesn't flip direction every frame near the target.
        If Math.Abs(Module1.objects.Item(0).X - Me.X) > 14 Then
            Select Case Math.Sign(Module1.objects.Item(0).X - Me.X)
                Case -1
                    If Not Me.mycontroller.ButtonsHeld.Left Then
                        Me.mycontroller.ButtonsPressed.Left = True
                    End If
                    Me.mycontroller.ButtonsHeld.Left = True
                    Me.mycontroller.ButtonsHeld.Right = False
                Case 1
                    If Not Me.mycontroller.ButtonsHeld.Right Then
                        Me.mycontroller.ButtonsPressed.Right = True
                    End If
                    Me.mycontroller.ButtonsHeld.Right = True
                    Me.mycontroller.ButtonsHeld.Left = False
            End Select
        End If
        If Module1.objects.Item(0).Y < Me.Y Then
            ' Jump is pressed on every grounded frame while the target is above, not only on the
            ' first.
            If Me.ground Then Me.mycontroller.ButtonsPressed.Jump = True
            Me.mycontroller.ButtonsHeld.Jump = True

        Else
            Me.mycontroller.ButtonsHeld.Jump = False
        End If
        ' When more than 400 pixels away, grounded, not rolling and slower than 12, it charges a
        ' larger spindash with count 8 to close the distance.
        If Math.Abs(Module1.objects.Item(0).X - Me.X) > 400 And Me.ground And Not Me.rolling And Not Me.dying And Math.Abs(Me.xspeed) < 12 Then
            Me.ChangeAnimation(Animations.Spindash)
            If Not Me.spindashing Then PlaySound("roll.wav")
            Me.spindashing = True
            Me.rolling = True
            Me.xspeed = 0
            Me.spindashcount = 8
        End If
    End Sub
    ''' <summary>
    ''' After GiveLives(-1), a positive lives count restores position and clears motion, rolling,
    ''' dying, invulnerability and rings; otherwise the boss is deleted.
    ''' </summary>
    Public Overrides Sub Reset()
        GiveLives(-1)
        If Me.lives > 0 Then
            Me.Position = Module1.playerrestart
            Me.xspeed = 0
            Me.yspeed = 0
            Me.rolling = False
            Me.jumping = False
            Me.ground = False
            Me.dying = False
            Me.spindashing = False
            Me.spindashcount = 0
            Me.invulnerable = 0
            Me.rings = 0
            Me.ChangeAnimation(Animations.Pickup)
            ' Resetting lastpos avoids a large delta from the old position to the restart point.
            Me.lastpos = Me.Bounds
        Else
            Me.delete = True
        End If
    End Sub
End Class
