' Implements the controllable character. Each frame, Act samples input through
' UpdateControllerData and then takes one of three paths: it follows the mouse while the object is
' dragged, flies freely and places objects in debug mode, or runs the platform physics for
' running, rolling, spindash, jumping and air control, followed by screen-edge handling and
' collision response. Contacts from CheckCollision are resolved by side and by flag, so one
' contact can block, hurt and bounce in a single pass. A hurt spends the shield or scatters the
' rings, and with neither the player dies. After a death fall Act calls Reset, which spends a life
' or starts the game-over timer, while AddRings and GiveLives keep the counters in range.
Imports Rat234
Imports System.Math
Public Class Player
    Inherits GameObject
    ''' <summary>
    ''' Holds two sets of button flags. ButtonsHeld reflects the current state and carries over
    ''' between frames. ButtonsPressed is cleared at the start of each UpdateControllerData and set
    ''' only on the frame a button goes from released to held.
    ''' </summary>
    Public mycontroller As New Controller
    ''' <summary>
    ''' rings and lives are the live counters, kept in range by AddRings and GiveLives. totrngs and
    ''' totlives only ever grow, because they sum just the positive amounts passed to those methods.
    ''' </summary>
    Public rings, lives, totrngs, totlives As Integer
    ''' <summary>
    ''' Tuning values read by FromINI. Speeds are added to the position once per Act call, so they
    ''' are distances per frame. brakes applies when steering against the current motion, and
    ''' acceleration and deceleration drive normal running.
    ''' </summary>
    Public gravity, jumpspeed, topspeed, acceleration, deceleration, brakes, glidinggrav, glidingacc As Decimal
    ''' <summary>
    ''' Largest absolute horizontal speed reached. Act raises it every frame, and nothing in this
    ''' class lowers it.
    ''' </summary>
    Public highestspeed As Decimal
    ''' <summary>
    ''' jumping stays true from takeoff until landing, and it enables the short-hop cut when the
    ''' jump button is released. dying turns off collisions and steering until Reset.
    ''' </summary>
    Public rolling, spindashing, dying, jumping, shielded As Boolean
    ''' <summary>
    ''' Spindash charge. Each jump tap while charging adds 2, capped at 8, and the charge decays on
    ''' every frame Down stays held. Only its whole part affects the launch speed.
    ''' </summary>
    Public spindashcount As Decimal
    ''' <summary>
    ''' Capability flags loaded by FromINI. canspindash can only end up True when canroll is True.
    ''' </summary>
    Public canroll, canspindash, canfly, canglide As Boolean
    Public debug As Boolean
    ''' <summary>
    ''' debugselect indexes placeableobjects and wraps in both directions. invulnerable counts the
    ''' frames of protection left after a hit: it is set to 120 on landing from a hurt and drops by
    ''' one each Act.
    ''' </summary>
    Public debugselect, invulnerable As UInteger
    Public shield As New Shield
    ''' <summary>
    ''' Preview bitmap of the selected placeable object, shown while debug is on and used for
    ''' Bounds. A fresh copy is made, and the old one disposed, whenever the selection or debug
    ''' state changes.
    ''' </summary>
    Private debugimg As Bitmap
    Public Overrides ReadOnly Property isPlayer() As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' In debug mode the rectangle is the preview image centred on X, Y, so the size of Bounds
    ''' depends on which object is selected.
    ''' </summary>
    Public Overrides ReadOnly Property Bounds() As Drawing.Rectangle
        Get
            If debug Then
                Return New Drawing.Rectangle(X - debugimg.Width \ 2, Y - debugimg.Height \ 2, debugimg.Width, debugimg.Height)
            Else : Return MyBase.Bounds
            End If
        End Get
    End Property
    ''' <summary>
    ''' Builds a player from a settings file. A missing key falls back to 0 or False, so a file
    ''' without any tuning gives a player that cannot move.
    ''' </summary>
    Public Shared Function FromINI(ByVal file As String) As Player
        Dim retobj As New Player
        Dim ini As IniFile = IniFile.FromFile(file)
        Dim CurrentDir As String = My.Computer.FileSystem.CurrentDirectory
        ' The working directory is switched to the settings file's folder so that a relative
        ' PlayerDLL path is found next to the file. Both branches below restore the original
        ' directory.
        System.Environment.CurrentDirectory = IO.Path.GetDirectoryName(IO.Path.Combine(My.Computer.FileSystem.CurrentDirectory, file))
        If ini.ValueExists("PlayerDLL") Then
            Dim playerdll As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(ini.GetValue("PlayerDLL").Value)
            ' The class name is matched case-insensitively, and the False argument makes an
            ' unknown name return Nothing instead of throwing.
            Dim playertype As Type = playerdll.GetType(ini.GetValue("PlayerClass").Value, False, True)
            Environment.CurrentDirectory = CurrentDir
            ' Only a public, non-abstract type deriving from Player is accepted; its result
            ' replaces retobj entirely. Any other type, or a missing one, falls through to
            ' building a plain Player from the same file.
            If ((Not playertype Is Nothing) AndAlso (playertype.IsPublic AndAlso ((playertype.Attributes And Reflection.TypeAttributes.Abstract) <> Reflection.TypeAttributes.Abstract) AndAlso playertype.IsSubclassOf(GetType(Player)))) = True Then
                Dim args() As String = {file}
                ' DeclaredOnly means the subclass must declare its own public shared FromINI and
                ' cannot reuse this one. The directory was restored first, so the same relative
                ' file path still resolves when the subclass reopens it.
                Return CType(playertype.InvokeMember("FromINI", Reflection.BindingFlags.InvokeMethod + Reflection.BindingFlags.IgnoreCase + Reflection.BindingFlags.DeclaredOnly + Reflection.BindingFlags.Public + Reflection.BindingFlags.Static, Nothing, Nothing, args), Player)
            End If
        End If
        Environment.CurrentDirectory = CurrentDir
        With retobj
            .animationset = Animation.FromINI(file)
            ' Numbers are parsed with the invariant culture, so a value such as 0.5 reads the same
            ' under any regional setting. A malformed value throws rather than defaulting.
            .gravity = Decimal.Parse(ini.GetValueOrDefault("gravity", "0"), Globalization.CultureInfo.InvariantCulture)
            .jumpspeed = Decimal.Parse(ini.GetValueOrDefault("jumpspeed", "0"), Globalization.CultureInfo.InvariantCulture)
            .topspeed = Decimal.Parse(ini.GetValueOrDefault("topspeed", "0"), Globalization.CultureInfo.InvariantCulture)
            .acceleration = Decimal.Parse(ini.GetValueOrDefault("acceleration", "0"), Globalization.CultureInfo.InvariantCulture)
            .deceleration = Decimal.Parse(ini.GetValueOrDefault("deceleration", "0"), Globalization.CultureInfo.InvariantCulture)
            .brakes = Decimal.Parse(ini.GetValueOrDefault("brakes", "0"), Globalization.CultureInfo.InvariantCulture)
            .canroll = Boolean.Parse(ini.GetValueOrDefault("canroll", "False"))
            ' Spindash depends on rolling, so both keys must say True for canspindash to be set.
            .canspindash = Boolean.Parse(ini.GetValueOrDefault("canspindash", "False")) And .canroll
            .canfly = Boolean.Parse(ini.GetValueOrDefault("canfly", "False"))
            .canglide = Boolean.Parse(ini.GetValueOrDefault("canglide", "False"))
            'because of tailsupdate, which requires animationset to not be nothing (dllnotfound)
            .animnum = Animations.Pickup
            ' Seeding lastpos with the starting bounds makes the displacement measured from
            ' lastpos zero on the first frame.
            .lastpos = .Bounds
        End With
        'Our quick hack to allow custom controls to work
        upkey = Windows.Forms.Keys.Up
        ' These key variables are not declared in this class, so every player load resets the
        ' shared bindings to the arrow keys, X, Z and Space.
        downkey = Windows.Forms.Keys.Down
        leftkey = Windows.Forms.Keys.Left
        rightkey = Windows.Forms.Keys.Right
        debugkey = Windows.Forms.Keys.X
        debugnextkey = Windows.Forms.Keys.Z
        jumpkey = Windows.Forms.Keys.Space
        ' The first debug preview comes from the first placeable type's DebugEntryAttribute, so
        ' placeableobjects must be non-empty and its first entry must carry that attribute, or
        ' this line throws.
        retobj.debugimg = CType(placeableobjects(0).GetCustomAttributes(GetType(DebugEntryAttribute), True)(0), DebugEntryAttribute).image
        Return retobj
    End Function

    ''' <summary>
    ''' Being picked up with the mouse cancels roll, spindash, death and jump. The Pickup pose then
    ''' stays until the player lands.
    ''' </summary>
    Public Overrides Sub Click(ByVal location As Point)
        MyBase.Click(location)
        ChangeAnimation(Animations.Pickup)
        rolling = False
        spindashing = False
        dying = False
        jumping = False
    End Sub

    ''' <summary>
    ''' Decides how a contact with another object is classed. Debug and dying players never collide.
    ''' When ObjectHit is a player who is not rolling, the result is Hurt if this player is rolling
    ''' and Solid otherwise. When both players are rolling, they rebound.
    ''' </summary>
    Public Overrides Function Hit(ByVal ObjectHit As GameObject, ByVal Side As Module1.Side) As Module1.CollisionType
        If debug Or dying Then Return CollisionType.None
        If ObjectHit.isPlayer Then
            With CType(ObjectHit, Player)
                If .rolling Then
                    If rolling Then 'Make them bounce off each other
                        Return CollisionType.Rebound
                    End If
                Else
                    If rolling Then Return CollisionType.Hurt
                    Return CollisionType.Solid
                End If
            End With
        End If
    End Function

    ''' <summary>
    ''' Runs one frame. Input is sampled first, so every ButtonsPressed test below sees only this
    ''' frame's edges. The branches then handle the debug toggle, mouse dragging, debug flight or
    ''' normal physics. Finally the leg animation is chosen from the resulting speed, and Animate
    ''' advances the frames.
    ''' </summary>
    Public Overrides Sub Act()
        UpdateControllerData()
        If mycontroller.ButtonsPressed.Debug Then
            ' Entering debug clears ground and dying so the player floats freely, and it replaces
            ' a death pose with Stand. It also builds a preview bitmap, mirrored when the entry
            ' asks for it and the player faces left.
            debug = Not debug
            If debug Then
                ground = False
                dying = False
                If animnum = Animations.Die Then ChangeAnimation(Animations.Stand)
                Dim attr As DebugEntryAttribute = CType(placeableobjects(debugselect).GetCustomAttributes(GetType(DebugEntryAttribute), True)(0), DebugEntryAttribute)
                If debugimg IsNot Nothing Then debugimg.Dispose()
                debugimg = New Bitmap(attr.image)
                If attr.flip And Not facingright Then debugimg.RotateFlip(RotateFlipType.RotateNoneFlipX)
            End If
        End If
        ' While the mouse holds this object, physics and input are skipped, and the final else
        ' branch drags it instead.
        If Not clicked Then
            If Not debug Then
                ' Marks the takeoff frame so that air steering and the jump-release cut run on the
                ' same frame the jump starts.
                Dim justjumped As Boolean = False
                If ground And Not dying Then
                    If mycontroller.ButtonsPressed.Jump Then
                        ' A jump happens when Down is not held, or when the player is already
                        ' moving faster than 1 in either direction. Only a nearly still player
                        ' holding Down starts a spindash instead, and each further jump tap while
                        ' Down stays held lands here again and adds charge.
                        If (Not mycontroller.ButtonsHeld.Down) Or Math.Abs(xspeed) > 1 Then
                            'Jump
                            yspeed = -jumpspeed
                            ground = False
                            rolling = True
                            jumping = True
                            ChangeAnimation(Animations.Roll)
                            PlaySound("jump.wav")
                            justjumped = True
                        Else
                            'Begin Spindash
                            ChangeAnimation(Animations.Spindash)
                            spindashing = True
                            rolling = True
                            ' Charging holds the player in place. With a cap of 8, four taps give
                            ' 2, 4, 6 and then 8.
                            xspeed = 0
                            spindashcount += 2
                            spindashcount = Math.Min(spindashcount, 8)
                            PlaySound("spindash.wav")
                        End If
                    End If
                End If
                ' This test is repeated rather than merged with the block above, because a jump
                ' has just cleared ground and that frame must go to the air branch instead.
                If ground And Not dying Then
                    If spindashing Then
                        If Not mycontroller.ButtonsHeld.Down Then
                            ' Launch speed is 12 plus half the whole part of the charge, in the
                            ' direction given by DirectionMultiplier. A charge of 8 gives 16, a
                            ' charge of 2 gives 13, and a charge that has decayed to 1.9 gives
                            ' 12.5.
                            xspeed = DirectionMultiplier * (12 + Math.Floor(spindashcount) / 2)
                            spindashing = False
                            spindashcount = 0
                            rolling = True
                            ChangeAnimation(Animations.Roll)
                            PlaySound("dashrelease.wav")
                        Else
                            ' While Down stays held, the charge shrinks by about 1/32 of itself,
                            ' rounded down to a multiple of 1/256. For a charge of 8, Int(8 /
                            ' 0.125) = 64 and 64 / 256 = 0.25, which leaves 7.75.
                            spindashcount -= Int(spindashcount / 0.125) / 256
                        End If
                    Else
                        ' Normal running. Holding a direction accelerates or brakes, and holding
                        ' nothing decelerates toward zero without passing it. With deceleration
                        ' 0.5, an xspeed of 2 becomes 1.5 and an xspeed of -0.3 becomes 0.
                        If Not rolling Then
                            ' Looking up requires a full stop. Releasing Up while in Lookup goes
                            ' back to Stand.
                            If mycontroller.ButtonsHeld.Up And xspeed = 0 Then
                                ChangeAnimation(Animations.Lookup)
                            ElseIf animnum = Animations.Lookup Then
                                ChangeAnimation(Animations.Stand)
                            End If

                            ' Holding Down while moving faster than 1 starts a roll. Below that
                            ' speed the player ducks and stops at once.
                            If mycontroller.ButtonsHeld.Down Then
                                If Math.Abs(xspeed) > 1 Then 'fast enough to roll
                                    rolling = True
                                    ChangeAnimation(Animations.Roll)
                                    PlaySound("roll.wav")
                                Else
                                    ChangeAnimation(Animations.Duck)
                                    xspeed = 0
                                End If
                            ElseIf animnum = Animations.Duck Then
                                ChangeAnimation(Animations.Stand)
                            ElseIf mycontroller.ButtonsHeld.Right Then
                                ' Holding toward the current motion, or from rest, accelerates up
                                ' to topspeed and never past it. Speeds already above topspeed,
                                ' such as after a spindash, are left alone rather than cut back.
                                If Math.Sign(xspeed) >= 0 Then
                                    If xspeed < topspeed Then
                                        xspeed += acceleration
                                        xspeed = Math.Min(xspeed, topspeed)
                                    End If
                                Else
                                    ' Holding against the motion applies brakes every frame. The
                                    ' braking pose only starts when the reverse speed is at least
                                    ' 9, and its sound plays only when that pose is first entered.
                                    If xspeed <= -9 And ground Then
                                        If Not animnum = Animations.Brake Then PlaySound("brake.wav")
                                        ChangeAnimation(Animations.Brake)
                                    End If
                                    xspeed += brakes
                                End If
                            ElseIf mycontroller.ButtonsHeld.Left Then
                                If Math.Sign(xspeed) <= 0 Then
                                    If xspeed > -topspeed Then
                                        xspeed -= acceleration
                                        xspeed = Math.Max(xspeed, -topspeed)
                                    End If
                                Else
                                    If xspeed >= 9 And ground Then
                                        If Not animnum = Animations.Brake Then PlaySound("brake.wav")
                                        ChangeAnimation(Animations.Brake)
                                    End If
                                    xspeed -= brakes
                                End If
                            Else
                                'Deceleration
                                xspeed -= Math.Min(deceleration, Math.Abs(xspeed)) * Sign(xspeed)
                            End If
                        End If
                        ' This also runs for a roll started this frame. A roll slower than 0.5
                        ' ends in Stand. Steering against the roll brakes it, while steering with
                        ' it adds no speed.
                        If rolling Then
                            'Rolling
                            If Math.Abs(xspeed) < 0.5 Then
                                rolling = False
                                ChangeAnimation(Animations.Stand)
                            End If
                            Select Case Sign(xspeed)
                                Case 1
                                    If mycontroller.ButtonsHeld.Left Then xspeed -= brakes
                                Case -1
                                    If mycontroller.ButtonsHeld.Right Then xspeed += brakes
                            End Select
                            ' Rolling friction is half of deceleration and is clamped so it cannot
                            ' reverse the roll. With deceleration 0.5, an xspeed of 3 becomes
                            ' 2.75.
                            xspeed -= Math.Min(deceleration / 2, Math.Abs(xspeed)) * Sign(xspeed)
                        End If
                    End If
                Else
                    ' Air control is skipped while dying or during hurt knockback, so knockback
                    ' cannot be steered. justjumped makes sure it runs on the takeoff frame.
                    If justjumped OrElse (dying = False And animnum <> Animations.Hurt) Then
                        'Sonic moving around in the air
                        If mycontroller.ButtonsHeld.Right Then
                            ' Acceleration is doubled in the air. Pushing against the motion has
                            ' no clamp, because it can only shrink the speed toward zero; once the
                            ' sign flips, the topspeed branch applies.
                            If Math.Sign(xspeed) >= 0 Then
                                If xspeed < topspeed Then
                                    xspeed += acceleration * 2
                                    xspeed = Math.Min(xspeed, topspeed)
                                End If
                            Else
                                xspeed += acceleration * 2
                            End If
                        ElseIf mycontroller.ButtonsHeld.Left Then
                            If Math.Sign(xspeed) <= 0 Then
                                If xspeed > -topspeed Then
                                    xspeed -= acceleration * 2
                                    xspeed = Math.Max(xspeed, -topspeed)
                                End If
                            Else
                                xspeed -= acceleration * 2
                            End If
                        End If
                        ' Releasing jump while rising fast caps the upward speed at 8/13 of
                        ' jumpspeed. With jumpspeed 6.5 the cap is -4, so a yspeed of -6 becomes
                        ' -4 and a yspeed of -2 is unchanged.
                        If jumping And Not mycontroller.ButtonsHeld.Jump Then yspeed = Math.Max((jumpspeed * -0.6153846153846153846153846154D), yspeed)
                        ' Near the top of the arc, while rising more slowly than that cap, xspeed
                        ' loses about 1/32 per frame in steps of 1/256. An xspeed of 4 gives
                        ' Int(32) / 256 = 0.125, which leaves 3.875.
                        If yspeed < 0 And yspeed > jumpspeed * -0.6153846153846153846153846154D Then 'Air controlling slows you down a little
                            xspeed -= Int(xspeed / 0.125) / 256
                        End If
                    End If
                    ' Gravity applies on every airborne frame, including the death fall.
                    yspeed += gravity
                End If

                ' Facing follows the sign of xspeed and is kept when the speed is zero. During
                ' Hurt the knockback pushes the player backwards without turning them round.
                If animnum <> Animations.Hurt Then
                    If Math.Sign(xspeed) = 1 Then
                        facingright = True
                    ElseIf Math.Sign(xspeed) = -1 Then
                        facingright = False
                    End If
                End If
                ' The player is moved before any collision checks, so the code below pushes the
                ' player back out of whatever this step entered.
                X += xspeed
                highestspeed = Math.Max(highestspeed, Math.Abs(xspeed))
                Y += yspeed
                ' A dying player skips screen bounds and collisions entirely and just falls until
                ' the off-screen check in the else branch.
                If Not dying Then
                    Dim onground As Boolean = False
                    Dim hitside As Boolean = False
                    'Detect hitting a side of the screen
                    Select Case screenboundmode
                        ' Leaving past one horizontal edge brings the player back at the other,
                        ' shifted by one screen width through AdjustH and UnAdjustH. lastpos
                        ' shifts by the same amount, so the player's frame-to-frame displacement
                        ' stays small across the wrap.
                        Case ScreenWindow.NonConstantHScrolling 'Allow wrapping around
                            If Left > screenbounds.Right Then
                                Left = UnAdjustH(AdjustH(Left) - screenbounds.Width)
                                lastpos.X = UnAdjustH(AdjustH(lastpos.X) - screenbounds.Width)
                            ElseIf Right < screenbounds.Left Then
                                Right = UnAdjustH(AdjustH(Right) + screenbounds.Width)
                                lastpos.X = UnAdjustH(AdjustH(lastpos.Right) + screenbounds.Width) - lastpos.Width
                            End If
                        ' Here the edges act as walls. The player is pinned to an edge only while
                        ' moving into it, and hitside lets the Push pose show.
                        Case ScreenWindow.ConstantHVScrolling 'Stay on-screen
                            If Right >= screenbounds.Right And xspeed > 0 Then
                                Right = screenbounds.Right
                                xspeed = 0
                                hitside = True
                            ElseIf Left <= screenbounds.Left And xspeed < 0 Then
                                Left = screenbounds.Left
                                xspeed = 0
                                hitside = True
                            End If
                    End Select
                    'Link to object under feet (ex: when you roll off a bridge or something)
                    If ground AndAlso objectstand IsNot Nothing Then
                        X += (objectstand.Left - objectstand.lastpos.Left)
                        Bottom = objectstand.Top
                    End If

                    ' CollisionType is tested with isSet, so one contact can be Solid, Hurt and
                    ' Rebound at once. For every contact the three responses run in that order.
                    For Each info As Module1.CollisionInfo In CheckCollision()
                        If isSet(info.CollisionType, CollisionType.Solid) Then
                            'Collide with object
                            If info.CollisionSide = Side.Middle Then
                                ' A contact reported in the middle gets a side from the main axis
                                ' of this player's motion. Moving mostly left means striking the
                                ' object's right side, and moving mostly up means striking its
                                ' bottom. When both speeds are zero, the side stays Middle and
                                ' there is no solid response.
                                If Math.Abs(xspeed) > Math.Abs(yspeed) Then
                                    Select Case Sign(xspeed) 'bump into it
                                        Case -1
                                            info.CollisionSide = Side.Right
                                        Case 1
                                            info.CollisionSide = Side.Left
                                        Case 0
                                    End Select
                                Else
                                    Select Case Sign(yspeed)
                                        Case -1
                                            info.CollisionSide = Side.Bottom
                                        Case 1
                                            info.CollisionSide = Side.Top
                                    End Select
                                End If
                            End If
                            Select Case info.CollisionSide
                                ' Landing snaps the feet to the object's top and records it as
                                ' objectstand, for the carry step on the next frame. Only downward
                                ' speed is cancelled, so an upward speed set earlier in this frame
                                ' survives.
                                Case Side.Top 'On the ground
                                    Bottom = info.ObjectHit.Top
                                    onground = True
                                    objectstand = info.ObjectHit
                                    yspeed = Math.Min(yspeed, 0)
                                Case Side.Bottom
                                    Top = info.ObjectHit.Bottom
                                    yspeed = Math.Max(yspeed, 0)
                                Case Side.Left 'Hit left side
                                    ' Walking into a pushable object nudges it 1 pixel per frame
                                    ' while the player is on the ground and the object's far edge
                                    ' is still inside the screen. Charging a spindash while facing
                                    ' the object nudges it too.
                                    If info.ObjectHit.Pushable Then
                                        If xspeed > 0 Then 'Moving fast enough to push things
                                            If info.ObjectHit.Right < screenbounds.Right And ground Then info.ObjectHit.X += 1
                                        ElseIf spindashing And facingright Then
                                            If info.ObjectHit.Right < screenbounds.Right Then info.ObjectHit.X += 1
                                        End If
                                    End If
                                    ' Only pressing into the wall counts as pushing for the
                                    ' animation. The player is then placed flush against the wall,
                                    ' and any speed into it is removed.
                                    If xspeed > 0 Then hitside = True
                                    Right = info.ObjectHit.Left
                                    xspeed = Math.Min(xspeed, 0)
                                Case Side.Right 'Hit right side
                                    If info.ObjectHit.Pushable Then
                                        If xspeed < 0 Then
                                            If info.ObjectHit.Left > screenbounds.Left And ground Then info.ObjectHit.X -= 1
                                        ElseIf spindashing And (Not facingright) Then
                                            If info.ObjectHit.Left > screenbounds.Left Then info.ObjectHit.X -= 1
                                        End If
                                    End If
                                    If xspeed < 0 Then hitside = True
                                    Left = info.ObjectHit.Right
                                    xspeed = Math.Max(xspeed, 0)
                            End Select
                        End If
                        If isSet(info.CollisionType, CollisionType.Hurt) Then
                            ' A hurt is taken only outside post-hit invulnerability, and never
                            ' again during the current knockback.
                            If invulnerable = 0 And animnum <> Animations.Hurt Then
                                If rings = 0 And Not shielded Then ' It would suck to be playing with rings, then get hit, not be able to respond to the hit, and feeling all that aniamtion...
                                    Die() 'Die when you have no rings
                                Else
                                    ChangeAnimation(Animations.Hurt)
                                    PlaySound("die.wav")
                                    'Knockback
                                    yspeed = -8 'Knock the player into the air an amount of pixels
                                    xspeed = 4 * Sign(X - info.ObjectHit.X) 'Move player to the opposite direction than they hit the enemy. (Not sure if real games work this way, but I like it better)
                                    If xspeed = 0 Then xspeed = 4 'if by some chance their at the same "X", make them fly right.
                                    ' onground is cleared so that a Top contact handled earlier in
                                    ' this loop does not count as landing this frame. A later
                                    ' contact in the same loop can still set it again.
                                    ground = False
                                    onground = False

                                    rolling = False
                                    spindashing = False
                                    dying = False
                                    jumping = False

                                    If Not shielded Then
                                        ' Rings fly out in mirrored pairs. The first ring of each
                                        ' pair uses the current angle, which starts up and
                                        ' slightly left; the second reverses that xspeed, and then
                                        ' the angle grows by 22.5 degrees. The starting speed is 3
                                        ' times (whole sixteens + 1), and it halves and the angle
                                        ' resets after every 16 rings. For 40 rings that gives
                                        ' speed 9 for the first 16, 4.5 for the next 16 and 2.25
                                        ' for the last 8.
                                        Dim angle As Decimal = 101.25 'degrees
                                        Dim ringspeed As Decimal = 3 * (Floor(rings / 16D) + 1)
                                        Dim direction As Boolean = False
                                        For i As Integer = 0 To rings - 1
                                            Dim ring As New ScatteredRing(X, Y)
                                            ring.yspeed = CDec(-Sin(angle * PI / 180)) * ringspeed
                                            ring.xspeed = CDec(Cos(angle * PI / 180)) * ringspeed
                                            If direction = True Then
                                                ring.xspeed *= -1
                                                angle += 22.5 '1/16th of a circle
                                            End If
                                            direction = Not direction
                                            If ((i + 1) Mod 16 = 0) Then 'Every 16th ring, reduce speed and angle and go off again.
                                                ringspeed /= 2
                                                angle = 101.25
                                            End If
                                            CreateObject(ring)
                                        Next
                                        ' The ring count drops to zero. With a shield, the shield
                                        ' is spent instead and all rings are kept.
                                        rings = 0
                                    Else
                                        shielded = False
                                    End If
                                End If
                            End If
                        End If
                        ' Rebound responses. Bosses reverse both speed components, while enemies
                        ' and other sources change only the vertical speed.
                        If isSet(info.CollisionType, CollisionType.Rebound) Then
                            'Bouncing
                            If info.ObjectHit.isBoss Then
                                xspeed = -xspeed
                                yspeed = -yspeed
                            ElseIf info.ObjectHit.isEnemy Then
                                ' Hitting an enemy from below, or while moving up, only takes one
                                ' unit of vertical speed toward zero; -5 becomes -4.
                                If Y > info.ObjectHit.Y Or yspeed < 0 Then
                                    yspeed -= 1 * Sign(yspeed)
                                ElseIf Y < info.ObjectHit.Y And yspeed > 0 Then 'jumping on top of an enemy kinda bounce you...if they have a Y greater than you...
                                    If Not jumping Or mycontroller.ButtonsHeld.Jump Then
                                        yspeed = -yspeed
                                    Else
                                        yspeed = Max(-4, -yspeed)
                                    End If
                                End If
                            ElseIf Not jumping Or mycontroller.ButtonsHeld.Jump Then
                                ' Any other rebound source follows the same rule as landing on an
                                ' enemy: a full reflection, or at most 4 upward once jump has been
                                ' released mid-jump.
                                yspeed = -yspeed
                            Else
                                yspeed = Max(-4, -yspeed)
                            End If
                        End If
                    Next
                    ' Without standonscreenbottom, the centre Y passing the current screen's
                    ' bottom is fatal. With it, the screen bottom acts as a floor that grounds the
                    ' player but gives no object to ride.
                    If Not standonscreenbottom Then
                        If Y >= CurrentScreenBounds(Point.Round(Position)).Bottom Then Die()
                    ElseIf Bottom >= CurrentScreenBounds(Point.Round(Position)).Bottom Then 'Keep on-screen
                        Me.Bottom = CurrentScreenBounds(Point.Round(Position)).Bottom
                        onground = True
                        objectstand = Nothing
                    End If
                    ' Touching down ends the roll from a jump or fall. Here ground still holds the
                    ' previous frame's value until the next line updates it.
                    If onground And ground = False Then rolling = False
                    ground = onground
                    If ground = True Then
                        jumping = False
                        ' On landing, the roll or pickup pose becomes Stand unless a roll carries
                        ' on.
                        If animnum = Animations.Roll Or animnum = Animations.Pickup Then
                            If rolling = False Then ChangeAnimation(Animations.Stand)
                        End If
                        ' Landing from hurt knockback stops the player and starts 120 frames of
                        ' invulnerability.
                        If animnum = Animations.Hurt Then
                            ChangeAnimation(Animations.Stand)
                            invulnerable = 120
                            xspeed = 0
                        End If
                        ' Push shows while pressing into a wall and not rolling, and it falls back
                        ' to Stand once the wall contact ends.
                        If hitside Then
                            If rolling = False Then ChangeAnimation(Animations.Push)
                        ElseIf animnum = Animations.Push Then
                            ChangeAnimation(Animations.Stand)
                        End If
                    Else
                        objectstand = Nothing
                    End If
                    If invulnerable > 0 Then
                        invulnerable -= 1
                    End If
                Else
                    ' The death fall ends once the whole body is below the screen. The gameover
                    ' check keeps Reset from running again while that timer is active.
                    If Top > CurrentScreenBounds(Point.Round(Position)).Bottom AndAlso gameover.Enabled = False Then
                        Reset()
                    End If
                End If
            Else 'debug-mode
                ' In debug, a jump press places the selected object, built through its constructor
                ' that takes X, Y and facing. With the next button held, the press instead steps
                ' the selection backwards, wrapping from 0 to the last entry.
                If mycontroller.ButtonsPressed.Jump Then
                    If mycontroller.ButtonsHeld.Debugnext Then
                        If debugselect = 0 Then debugselect = placeableobjects.Count
                        debugselect -= 1
                        Dim attr As DebugEntryAttribute = CType(placeableobjects(debugselect).GetCustomAttributes(GetType(DebugEntryAttribute), True)(0), DebugEntryAttribute)
                        If debugimg IsNot Nothing Then debugimg.Dispose()
                        debugimg = New Bitmap(attr.image)
                        If attr.flip And Not facingright Then debugimg.RotateFlip(RotateFlipType.RotateNoneFlipX)
                    Else
                        CreateObject(CType(Activator.CreateInstance(placeableobjects(debugselect), {X, Y, facingright}), GameObject))
                    End If
                End If
                ' Stepping forward wraps from the last entry to 0. Each change builds a new
                ' preview bitmap and disposes the old one.
                If mycontroller.ButtonsPressed.Debugnext Then
                    debugselect += 1
                    If debugselect = placeableobjects.Count Then debugselect = 0
                    Dim attr As DebugEntryAttribute = CType(placeableobjects(debugselect).GetCustomAttributes(GetType(DebugEntryAttribute), True)(0), DebugEntryAttribute)
                    If debugimg IsNot Nothing Then debugimg.Dispose()
                    debugimg = New Bitmap(attr.image)
                    If attr.flip And Not facingright Then debugimg.RotateFlip(RotateFlipType.RotateNoneFlipX)
                End If
                ' Debug flight moves 4 pixels per frame on each held axis, with no gravity or
                ' collisions.
                If mycontroller.ButtonsHeld.Left Then
                    X -= 4
                End If
                If mycontroller.ButtonsHeld.Right Then
                    X += 4
                End If
                If mycontroller.ButtonsHeld.Up Then
                    Y -= 4
                End If
                If mycontroller.ButtonsHeld.Down Then
                    Y += 4
                End If
            End If
        Else
            ' Dragging moves the player by the cursor's movement since the last frame. The speeds
            ' are recomputed from the displacement since lastpos, so after release the player
            ' keeps the motion of the drag.
            X += Cursor.X - lastmouse.X
            Y += Cursor.Y - lastmouse.Y
            lastmouse = Cursor
            xspeed = Left - lastpos.Left
            yspeed = Top - lastpos.Top
        End If
        'Make legs work right
        If ground And (animnum <= Animations.Run Or animnum = Animations.Balance1 Or animnum = Animations.Balance2) Then
            ' Leg poses only replace Stand, Walk1, Walk2 and Run (the enum values up to Run) and
            ' the balance poses, so rolls, ducks, pushes and hurts are left alone. Standing still
            ' with the centre at or past an edge of the supporting object picks a balance pose
            ' based on facing.
            If xspeed = 0 Then
                If objectstand IsNot Nothing Then
                    If X >= objectstand.Right Then
                        If facingright Then
                            ChangeAnimation(Animations.Balance1)
                        Else
                            ChangeAnimation(Animations.Balance2)
                        End If
                    ElseIf X <= objectstand.Left Then
                        If facingright Then
                            ChangeAnimation(Animations.Balance2)
                        Else
                            ChangeAnimation(Animations.Balance1)
                        End If
                    Else
                        ChangeAnimation(Animations.Stand)
                    End If
                Else
                    ChangeAnimation(Animations.Stand)
                End If
            ElseIf Math.Abs(xspeed) < topspeed Then
                ' The pose is chosen by speed bands against topspeed. With topspeed 6, speed 2
                ' uses Walk1, speed 4 uses Walk2, and 6 or more uses Run.
                If Math.Abs(xspeed) < topspeed / 2 Then
                    ChangeAnimation(Animations.Walk1)
                Else
                    ChangeAnimation(Animations.Walk2)
                End If
            Else
                ChangeAnimation(Animations.Run)
            End If
        End If
        Animate()
    End Sub
    Public Overrides Sub Draw(ByVal gfx As System.Drawing.Graphics)
        ' While invulnerable, the sprite is drawn on two frames out of every four: 120 and 117
        ' draw, while 119 and 118 hide. The shield is drawn whether or not the sprite is hidden,
        ' after being moved to the player's position.
        If debug = False Then
            'Don't draw every other frame of an animation if invulnerable, to show flashing
            If invulnerable Mod 4 < 2 Then MyBase.Draw(gfx)
            If shielded Then
                shield.Position = Position
                shield.Draw(gfx)
            End If
        Else
            ' In debug, the preview image is centred on the player and the selected entry's name
            ' is printed in yellow, centred just below it.
            Dim attr As DebugEntryAttribute = CType(placeableobjects(debugselect).GetCustomAttributes(GetType(DebugEntryAttribute), True)(0), DebugEntryAttribute)
            gfx.DrawImage(debugimg, AdjustH(X - debugimg.Width \ 2), AdjustV(Y - debugimg.Height \ 2), debugimg.Width, debugimg.Height)
            gfx.DrawString(attr.name, SystemFonts.DefaultFont, Brushes.Yellow, AdjustH(X - gfx.MeasureString(attr.name, SystemFonts.DefaultFont).Width / 2), AdjustV(Y - debugimg.Height \ 2) + debugimg.Height)
        End If
    End Sub
    ''' <summary>
    ''' Play dying animation/etc., prepare for Reset()
    ''' </summary>
    Public Overridable Sub Die()
        ' Clears every motion state so no steering or landing logic picks it up, then throws the
        ' body upward at speed 14 with no sideways motion. Act's dying branch lets gravity carry
        ' it off the bottom of the screen, and that check calls Reset.
        dying = True
        ground = False
        rolling = False
        spindashing = False
        jumping = False
        ChangeAnimation(Animations.Die)
        yspeed = -14
        xspeed = 0
        PlaySound("die.wav")
    End Sub
    ''' <summary>
    ''' Deducts one life, resets the screen, with sonic standing either at the start position, or at the latest checkpoint
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Reset()
        ' A life is taken first, so with 1 life left the count reaches 0 and the game-over branch
        ' runs instead of a respawn.
        GiveLives(-1)
        If lives > 0 Then
            ' The player respawns at playerrestart with motion, debug, charge and invulnerability
            ' cleared and no rings. lastpos is reset so the jump to the restart point is not read
            ' as movement.
            Position = playerrestart
            xspeed = 0
            yspeed = 0
            rolling = False
            jumping = False
            ground = False
            dying = False
            spindashing = False
            debug = False
            spindashcount = 0
            invulnerable = 0
            rings = 0
            ChangeAnimation(Animations.Pickup)
            lastpos = Bounds
        Else
            PlaySound("gameover.wav")
            gameover.Start()
        End If
    End Sub
    ''' <summary>
    ''' Changes rings by the indicated amount
    ''' </summary>
    ''' <param name="amount">The amount to change the number of rings</param>
    ''' <remarks>Keeps the rings between 0 and 999, gives a life for every 100 rings</remarks>
    Public Sub AddRings(ByVal amount As Integer)
        ' oldringamt is the hundreds count before the change. Going from 95 to 105 moves it from 0
        ' to 1 and awards one life, and going from 60 to 310 awards three. The clamp comes before
        ' the comparison, so losing rings never costs lives, while climbing back past a hundred
        ' awards that life again.
        Dim oldringamt As Integer = rings \ 100
        rings += amount
        totrngs += Max(0, amount)
        If rings < 0 Then rings = 0
        If rings > 999 Then rings = 999
        If oldringamt < (rings \ 100) Then GiveLives((rings \ 100) - oldringamt)
    End Sub
    ''' <summary>
    ''' Changes number of lives by indicated amount
    ''' </summary>
    ''' <param name="amount">The amount of lives to gain/lose (negative to lose)</param>
    ''' <remarks>Keeps lives between 0 and 99, plays a sound when a life is gained</remarks>
    Public Sub GiveLives(ByVal amount As Integer)
        ' The cap of 99 also silences the sound: at 99 lives, gaining one stays at 99 with no
        ' sound.
        lives += amount
        totlives += Max(0, amount)
        If lives < 0 Then lives = 0
        If lives > 99 Then
            lives = 99
        ElseIf amount > 0 Then
            PlaySound("1up.wav") 'Gaining a life plays a sound, but not losing one
        End If
    End Sub
    ''' <summary>
    ''' Resets controller data, detects button presses, etc.
    ''' </summary>
    Public Overridable Sub UpdateControllerData()
        ' ButtonsPressed is cleared on every call and set only when a button goes from released to
        ' held. So this must run exactly once per frame, before anything reads the buttons.
        ' ButtonsHeld carries over between calls and is what the edge test compares against.
        mycontroller.ButtonsPressed.Clear()
        Select Case inputmode
            Case inputmodes.keyboard
                If MyComputer.isKeyPressed(upkey) Then
                    If mycontroller.ButtonsHeld.Up = False Then mycontroller.ButtonsPressed.Up = True
                    mycontroller.ButtonsHeld.Up = True
                Else
                    mycontroller.ButtonsHeld.Up = False
                End If
                If MyComputer.isKeyPressed(downkey) Then
                    If mycontroller.ButtonsHeld.Down = False Then mycontroller.ButtonsPressed.Down = True
                    mycontroller.ButtonsHeld.Down = True
                Else
                    mycontroller.ButtonsHeld.Down = False
                End If
                If MyComputer.isKeyPressed(leftkey) Then
                    If mycontroller.ButtonsHeld.Left = False Then mycontroller.ButtonsPressed.Left = True
                    mycontroller.ButtonsHeld.Left = True
                Else
                    mycontroller.ButtonsHeld.Left = False
                End If
                If MyComputer.isKeyPressed(rightkey) Then
                    If mycontroller.ButtonsHeld.Right = False Then mycontroller.ButtonsPressed.Right = True
                    mycontroller.ButtonsHeld.Right = True
                Else
                    mycontroller.ButtonsHeld.Right = False
                End If
                If MyComputer.isKeyPressed(jumpkey) Then
                    If mycontroller.ButtonsHeld.Jump = False Then mycontroller.ButtonsPressed.Jump = True
                    mycontroller.ButtonsHeld.Jump = True
                Else
                    mycontroller.ButtonsHeld.Jump = False
                End If
                If MyComputer.isKeyPressed(debugkey) Then
                    If mycontroller.ButtonsHeld.Debug = False Then mycontroller.ButtonsPressed.Debug = True
                    mycontroller.ButtonsHeld.Debug = True
                Else
                    mycontroller.ButtonsHeld.Debug = False
                End If

                If MyComputer.isKeyPressed(debugnextkey) Then
                    If mycontroller.ButtonsHeld.Debugnext = False Then mycontroller.ButtonsPressed.Debugnext = True
                    mycontroller.ButtonsHeld.Debugnext = True
                Else
                    mycontroller.ButtonsHeld.Debugnext = False
                End If

            Case inputmodes.controller
                Dim mystate As Microsoft.DirectX.DirectInput.JoystickState
                ' The device is acquired, polled and then read. A lost-input error counts toward
                ' 10 failures in a row, after which input falls back to the keyboard. On a failed
                ' read, Exit Select leaves every held flag as it was, and the pressed flags stay
                ' cleared.
                ctldev.Acquire()
                ctldev.Poll()
                Try
                    mystate = ctldev.CurrentJoystickState
                Catch ex As Microsoft.DirectX.DirectInput.InputLostException
                    controllerreadfails += 1
                    If controllerreadfails = 10 Then
                        controllerreadfails = 0
                        inputmode = inputmodes.keyboard
                        MsgBox("Input reading failed 10 times in a row, resetting to keyboard...")
                    End If
                    Exit Select
                End Try
                ' A successful read resets the failure count and releases the device until the
                ' next frame.
                controllerreadfails = 0
                ctldev.Unacquire()
                Select Case controllerdirmode
                    ' Point-of-view readings are hundredths of a degree clockwise from up, so 4500
                    ' is 45 degrees. Each direction covers a 90-degree arc with both ends
                    ' included, so an exact diagonal such as 4500 sets both Up and Right. The >= 0
                    ' test keeps a negative, centred reading from counting as Up.
                    Case dirmodes.pov
                        'PointOfView Changes
                        If mystate.GetPointOfView(0) >= (315 * 100) Or ((mystate.GetPointOfView(0) <= (45 * 100)) And (mystate.GetPointOfView(0) >= 0)) Then
                            If mycontroller.ButtonsHeld.Up = False Then mycontroller.ButtonsPressed.Up = True
                            mycontroller.ButtonsHeld.Up = True
                        Else
                            mycontroller.ButtonsHeld.Up = False
                        End If
                        If mystate.GetPointOfView(0) >= (135 * 100) And mystate.GetPointOfView(0) <= (225 * 100) Then
                            If mycontroller.ButtonsHeld.Down = False Then mycontroller.ButtonsPressed.Down = True
                            mycontroller.ButtonsHeld.Down = True
                        Else
                            mycontroller.ButtonsHeld.Down = False
                        End If
                        If mystate.GetPointOfView(0) >= (225 * 100) And mystate.GetPointOfView(0) <= (315 * 100) Then
                            If mycontroller.ButtonsHeld.Left = False Then mycontroller.ButtonsPressed.Left = True
                            mycontroller.ButtonsHeld.Left = True
                        Else
                            mycontroller.ButtonsHeld.Left = False
                        End If
                        If mystate.GetPointOfView(0) >= (45 * 100) And mystate.GetPointOfView(0) <= (135 * 100) Then
                            If mycontroller.ButtonsHeld.Right = False Then mycontroller.ButtonsPressed.Right = True
                            mycontroller.ButtonsHeld.Right = True
                        Else
                            mycontroller.ButtonsHeld.Right = False
                        End If
                    Case dirmodes.stick
                        ' 16384 and 49152 are one quarter and three quarters of 65536. On an axis
                        ' reporting 0 to 65535, only the outer quarter on each side counts as a
                        ' direction, and the middle half is a dead zone.
                        If mystate.Y < 16384 Then
                            'stick pointing up
                            If mycontroller.ButtonsHeld.Up = False Then mycontroller.ButtonsPressed.Up = True
                            mycontroller.ButtonsHeld.Up = True
                        Else
                            mycontroller.ButtonsHeld.Up = False
                        End If
                        If mystate.Y > 49152 Then
                            'stick pointing down
                            If mycontroller.ButtonsHeld.Down = False Then mycontroller.ButtonsPressed.Down = True
                            mycontroller.ButtonsHeld.Down = True
                        Else
                            mycontroller.ButtonsHeld.Down = False
                        End If
                        If mystate.X < 16384 Then
                            'stick pointing left
                            If mycontroller.ButtonsHeld.Left = False Then mycontroller.ButtonsPressed.Left = True
                            mycontroller.ButtonsHeld.Left = True
                        Else
                            mycontroller.ButtonsHeld.Left = False
                        End If
                        If mystate.X > 49152 Then
                            'stick pointing right
                            If mycontroller.ButtonsHeld.Right = False Then mycontroller.ButtonsPressed.Right = True
                            mycontroller.ButtonsHeld.Right = True
                        Else
                            mycontroller.ButtonsHeld.Right = False
                        End If
                    ' Direction buttons are read through the configured button numbers. A button
                    ' byte with its high bit (&H80) set counts as down.
                    Case dirmodes.buttons
                        'Buttons
                        If isSet(mystate.GetButtons(controllerupbutton), &H80) Then
                            'up button pressed
                            If mycontroller.ButtonsHeld.Up = False Then mycontroller.ButtonsPressed.Up = True
                            mycontroller.ButtonsHeld.Up = True
                        Else
                            mycontroller.ButtonsHeld.Up = False
                        End If
                        If isSet(mystate.GetButtons(controllerdownbutton), &H80) Then
                            'down button pressed
                            If mycontroller.ButtonsHeld.Down = False Then mycontroller.ButtonsPressed.Down = True
                            mycontroller.ButtonsHeld.Down = True
                        Else
                            mycontroller.ButtonsHeld.Down = False
                        End If
                        If isSet(mystate.GetButtons(controllerleftbutton), &H80) Then
                            'left button pressed
                            If mycontroller.ButtonsHeld.Left = False Then mycontroller.ButtonsPressed.Left = True
                            mycontroller.ButtonsHeld.Left = True
                        Else
                            mycontroller.ButtonsHeld.Left = False
                        End If
                        If isSet(mystate.GetButtons(controllerrightbutton), &H80) Then
                            'right button pressed
                            If mycontroller.ButtonsHeld.Right = False Then mycontroller.ButtonsPressed.Right = True
                            mycontroller.ButtonsHeld.Right = True
                        Else
                            mycontroller.ButtonsHeld.Right = False
                        End If
                End Select
                ' Jump, debug and next are read from the same state in every direction mode.
                If isSet(mystate.GetButtons(controllerjumpbutton), &H80) Then
                    'jump button presses
                    If mycontroller.ButtonsHeld.Jump = False Then mycontroller.ButtonsPressed.Jump = True
                    mycontroller.ButtonsHeld.Jump = True
                Else
                    mycontroller.ButtonsHeld.Jump = False
                End If

                If isSet(mystate.GetButtons(controllerdebugbutton), &H80) Then
                    If mycontroller.ButtonsHeld.Debug = False Then mycontroller.ButtonsPressed.Debug = True
                    mycontroller.ButtonsHeld.Debug = True
                Else
                    mycontroller.ButtonsHeld.Debug = False
                End If

                If isSet(mystate.GetButtons(controllerdebugnextbutton), &H80) Then
                    If mycontroller.ButtonsHeld.Debugnext = False Then mycontroller.ButtonsPressed.Debugnext = True
                    mycontroller.ButtonsHeld.Debugnext = True
                Else
                    mycontroller.ButtonsHeld.Debugnext = False
                End If

            Case inputmodes.random
                ' Random input keeps one set of buttons for randomtime frames. It then picks a new
                ' duration from 1 to maxrandtime and makes randkeys random choices; a choice of 0
                ' adds no button, and a repeated choice just sets the same button again.
                randomtime -= 1
                If randomtime = 0 Then
                    'randomize
                    mycontroller.ButtonsHeld.Clear()
                    randomtime = randomgen.Next(1, maxrandtime + 1)
                    For i As Integer = 0 To randkeys - 1
                        Select Case randomgen.Next(0, 6)
                            Case 1
                                mycontroller.ButtonsHeld.Up = True
                            Case 2
                                mycontroller.ButtonsHeld.Down = True
                            Case 3
                                mycontroller.ButtonsHeld.Left = True
                            Case 4
                                mycontroller.ButtonsHeld.Right = True
                            Case 5
                                mycontroller.ButtonsHeld.Jump = True
                            Case 6
                                mycontroller.ButtonsHeld.Debug = True
                            Case 7
                                mycontroller.ButtonsHeld.Debugnext = True
                        End Select
                    Next
                    ' Every button chosen at a re-roll counts as freshly pressed on that frame,
                    ' even if it was already held before. On all other frames nothing counts as
                    ' pressed.
                    mycontroller.ButtonsPressed.Up = mycontroller.ButtonsHeld.Up
                    mycontroller.ButtonsPressed.Down = mycontroller.ButtonsHeld.Down
                    mycontroller.ButtonsPressed.Left = mycontroller.ButtonsHeld.Left
                    mycontroller.ButtonsPressed.Right = mycontroller.ButtonsHeld.Right
                    mycontroller.ButtonsPressed.Jump = mycontroller.ButtonsHeld.Jump
                    mycontroller.ButtonsPressed.Debug = mycontroller.ButtonsHeld.Debug
                    mycontroller.ButtonsPressed.Debugnext = mycontroller.ButtonsHeld.Debugnext
                End If
            Case inputmodes.AI
                ' Searches for the nearest object that hurts the player within a distance of 400.
                ' If nothing is found, the point stays empty.
                Dim nearesthurter As PointF = Nothing
                For Each entry As GameObject In objects
                    If entry.hurtsPlayer Then
                        If nearesthurter = Nothing Then
                            If Math.Sqrt((X - entry.X) ^ 2 + (Y - entry.Y) ^ 2) < 400 Then 'Search for enemies nearby
                                nearesthurter = entry.Position
                            End If
                        ElseIf Math.Sqrt((X - entry.X) ^ 2 + (Y - entry.Y) ^ 2) < Math.Sqrt((X - nearesthurter.X) ^ 2 + (Y - nearesthurter.Y) ^ 2) And Math.Sqrt((X - entry.X) ^ 2 + (Y - entry.Y) ^ 2) < 400 Then
                            nearesthurter = entry.Position
                        End If
                    End If
                Next
                ' With no threat nearby, both horizontal buttons are released. Otherwise the
                ' player holds the direction away from the threat's X and releases the other one.
                ' A threat at exactly the same X leaves the buttons unchanged.
                If nearesthurter = Nothing Then 'Run away from closest object
                    mycontroller.ButtonsHeld.Left = False
                    mycontroller.ButtonsHeld.Right = False
                ElseIf nearesthurter.X < X Then
                    'Run away to right
                    If mycontroller.ButtonsHeld.Right = False Then mycontroller.ButtonsPressed.Right = True
                    mycontroller.ButtonsHeld.Right = True
                    mycontroller.ButtonsHeld.Left = False
                ElseIf nearesthurter.X > X Then
                    If mycontroller.ButtonsHeld.Left = False Then mycontroller.ButtonsPressed.Left = True
                    mycontroller.ButtonsHeld.Left = True
                    mycontroller.ButtonsHeld.Right = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' The order of these values matters, because the leg-pose check in Act treats every value up
    ''' to Run as a walking pose.
    ''' </summary>
    Public Enum Animations
        Stand
        Walk1
        Walk2
        Run
        Roll
        Brake
        Pickup
        Lookup
        Duck
        Spindash
        Push
        Die
        Hurt
        Balance1
        Balance2
    End Enum
End Class
