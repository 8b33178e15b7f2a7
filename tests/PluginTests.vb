''' <summary>
''' The plug-in objects, made from the types the program's start registered.
''' </summary>
Public Class PluginTests
    ''' <summary>
    ''' Finds a registered type by its class name and calls its (x, y, right) constructor; a name
    ''' not in placeableobjects leaves t as Nothing, and CreateInstance then throws.
    ''' </summary>
    Friend Shared Function Make(ByVal name As String, ByVal x As Decimal, ByVal y As Decimal, Optional ByVal right As Boolean = True) As GameObject
        Dim t As Type = placeableobjects.Find(Function(p) p.Name = name)
        Return DirectCast(Activator.CreateInstance(t, {x, y, right}), GameObject)
    End Function

    <Fact>
    Public Sub AnUpSpringLaunchesThePlayerLandingOnIt()
        Dim form As ProgramForm = Program()
        Dim p As Player = PlayerOnGround(300)
        Dim spring As GameObject = Make("SpringUR", 300, screenbounds.Bottom - 100)
        objects.Add(spring)
        spring.lastpos = spring.Bounds
        ' With this off, the screen bottom no longer holds the player, so only the spring can stop
        ' the fall.
        standonscreenbottom = False
        p.ground = False
        p.Bottom = spring.Top - 20
        Dim lowest As Decimal = 0
        For i As Integer = 1 To 14
            form.Tick()
            ' lowest keeps the most negative, that is most upward, yspeed seen over the 14 frames;
            ' the spring's launch must reach exactly -24.
            lowest = Math.Min(lowest, p.yspeed)
        Next
        objects.Remove(spring)
        Assert.Equal(-24D, lowest)
        Assert.True(p.Bottom < spring.Top)
    End Sub

    <Fact>
    Public Sub ARollingPlayerBreaksACrabmeatAndBouncesOff()
        Dim form As ProgramForm = Program()
        Dim p As Player = PlayerOnGround(300)
        Dim crab As GameObject = Make("Crabmeat", 300, screenbounds.Bottom - 16)
        objects.Add(crab)
        crab.Bottom = screenbounds.Bottom
        crab.lastpos = crab.Bounds
        p.ground = False
        p.jumping = True
        p.rolling = True
        p.yspeed = 6
        ' A rolling jump from 3 pixels above at 6 a frame reaches the crab within one tick.
        p.Bottom = crab.Top - 3
        form.Tick()
        Assert.DoesNotContain(crab, objects)
        Assert.True(p.yspeed < 0, "bounces up at " & p.yspeed)
        ' The explosion is looked for in objects, so it must already be there after the single
        ' tick.
        Assert.Contains(objects, Function(o) TypeOf o Is Explosion)
    End Sub

    <Fact>
    Public Sub CrabmeatProjectilesAreRemovedOnceTheyFallBelowTheScreen()
        Dim form As ProgramForm = Program()
        PlayerOnGround(100)
        Dim crab As Type = placeableobjects.Find(Function(p) p.Name = "Crabmeat")
        ' The projectile is Crabmeat's nested Projectile type, built directly 50 pixels above the
        ' screen bottom.
        Dim ball As GameObject = DirectCast(Activator.CreateInstance(crab.GetNestedType("Projectile"), {CDec(500), CDec(screenbounds.Bottom - 50), True}), GameObject)
        objects.Add(ball)
        Try
            ' Forty ticks give it time to fall past the bottom; the Finally removes it should it
            ' still be there.
            form.Tick(40)
            Assert.DoesNotContain(ball, objects)
        Finally
            objects.Remove(ball)
        End Try
    End Sub
End Class
