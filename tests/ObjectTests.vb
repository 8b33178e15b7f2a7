''' <summary>
''' The library's objects and the rules the player's hits rest on.
''' </summary>
Public Class ObjectTests
    <Fact>
    Public Sub EveryPlaceableTypeIsMadeActsAndDraws()
        ' Starting the program fills placeableobjects, which the loop below walks, so every type
        ' the program registers gets built, acted and drawn once.
        Program()
        Using frame As New Bitmap(screenbounds.Width, screenbounds.Height), gfx As Graphics = Graphics.FromImage(frame)
            For Each t As Type In placeableobjects
                ' CDec makes the boxed arguments Decimal so that Activator finds each type's
                ' (Decimal, Decimal, Boolean) constructor; Integer arguments would not match it.
                Dim obj As GameObject = DirectCast(Activator.CreateInstance(t, {CDec(200), CDec(200), True}), GameObject)
                ' Mirrors the frame loop, which records lastpos from Bounds before each Act.
                obj.lastpos = obj.Bounds
                obj.Act()
                obj.Draw(gfx)
            Next
        End Using
        ' Objects spawned while acting go to newobjects; clearing them keeps them out of later
        ' tests, which all share the one running program.
        newobjects.Clear()
    End Sub

    <Fact>
    Public Sub SpikesKillAPlayerWithoutRingsAndScatterTheRingsOfOneWithRings()
        Dim form As ProgramForm = Program()
        Dim spikes As New SpikesU(300, screenbounds.Bottom - 16)
        spikes.Bottom = screenbounds.Bottom
        objects.Add(spikes)
        Try
            Dim p As Player = PlayerOnGround(300)
            p.ground = False
            p.rings = 5
            ' Two pixels above the spikes and falling at 4 a frame, one Act carries the player's
            ' bottom 2 pixels into them.
            p.Bottom = spikes.Top - 2
            p.yspeed = 4
            p.lastpos = p.Bounds
            ' Both lastpos values are taken while the player is still above the spikes.
            spikes.lastpos = spikes.Bounds
            p.Act()
            Assert.Equal(0, p.rings)
            ' Five held rings end as five ScatteredRing objects and a count of 0.
            Assert.Equal(5, newobjects.OfType(Of ScatteredRing).Count)
            Assert.Equal(Player.Animations.Hurt, CType(p.animnum, Player.Animations))
            newobjects.Clear()

            ' PlayerOnGround clears dying and sets the Stand animation again, so the second fall
            ' starts from a plain state rather than Hurt.
            p = PlayerOnGround(300)
            p.ground = False
            p.rings = 0
            p.Bottom = spikes.Top - 2
            p.yspeed = 4
            p.lastpos = p.Bounds
            p.Act()
            ' The same fall with no rings sets dying instead of scattering.
            Assert.True(p.dying)
        Finally
            ' Removed even on failure, as objects is shared with every later test.
            objects.Remove(spikes)
        End Try
    End Sub

    <Fact>
    Public Sub PushedObjectsThatLandedOnTheScreenBottomAreNotLiftedOntoWhatTheyArePushedInto()
        Program()
        ' The player is kept at 100, away from the block at 600 and the falling objects at 500.
        PlayerOnGround(100)
        Dim block As New SpikesU(600, screenbounds.Bottom - 16)
        block.Bottom = screenbounds.Bottom
        block.lastpos = block.Bounds
        objects.Add(block)
        Try
            ' A built-in type and a plug-in type made through PluginTests.Make both start 150
            ' pixels above the screen bottom.
            For Each pushed As GameObject In {New SpikesP(500, screenbounds.Bottom - 150), PluginTests.Make("GHZRock", 500, screenbounds.Bottom - 150)}
                ' Forty frames are enough for each to fall and land, which the next line checks.
                Act(pushed, 40)
                Assert.True(pushed.ground)
                ' The player's push moves it into the block before its own frame.
                pushed.Right = block.Left + 1
                Act(pushed)
                ' A bottom still on the screen bottom means the one-pixel overlap with the block
                ' did not lift the object onto the block's top.
                Assert.Equal(screenbounds.Bottom, pushed.Bottom)
            Next
        Finally
            objects.Remove(block)
        End Try
    End Sub

    <Fact>
    Public Sub EveryHundredRingsGiveALife()
        Program()
        Dim p As Player = PlayerOnGround(300)
        p.rings = 95
        p.lives = 3
        ' 95 + 10 = 105 crosses one hundred once, so lives go from 3 to 4.
        p.AddRings(10)
        Assert.Equal(105, p.rings)
        Assert.Equal(4, p.lives)
        ' 105 + 2000 is capped at 999, and lives follow the capped count: 200 through 900 are
        ' eight more hundreds, 4 + 8 = 12, not the 24 that an uncapped 2105 would give.
        p.AddRings(2000)
        Assert.Equal(999, p.rings)
        Assert.Equal(12, p.lives)
        ' Restores the shared player for later tests.
        p.rings = 0
        p.lives = 3
    End Sub

    <Fact>
    Public Sub ARollingJumpPopsAMonitorAndItsItemPowersUp()
        Dim form As ProgramForm = Program()
        Dim monitor As New RingMonitor(300, screenbounds.Bottom - 16, True)
        objects.Add(monitor)
        Dim p As Player = PlayerOnGround(300)
        p.rings = 0
        p.ground = False
        p.jumping = True
        p.rolling = True
        p.yspeed = 6
        p.Bottom = monitor.Top - 3
        ' Twenty-five full frames from the form's own tick handler let the monitor break and its
        ' item grant its 10 rings.
        form.Tick(25)
        Assert.True(monitor.destroyed)
        Assert.Equal(10, p.rings)
        objects.Remove(monitor)
        p.rings = 0
    End Sub

    <Fact>
    Public Sub MegaMotoBreaksOnlyAfterFiveHits()
        Program()
        Dim boss As New MegaMoto(300, 300, True)
        Dim p As Player = PlayerOnGround(100)
        p.rolling = True
        For i As Integer = 1 To 5
            Assert.False(boss.delete)
            ' One counted hit per pass; the check above runs before each hit, so the boss must not
            ' be deleted before the fifth.
            Assert.Equal(CollisionType.Rebound, boss.Hit(p, Side.Left))
            ' A hit within the 30 hurt frames does not count.
            Assert.Equal(CollisionType.Rebound, boss.Hit(p, Side.Left))
            ' Thirty frames let the hurt frames run out, so the next pass's first hit counts
            ' again.
            For f As Integer = 1 To 30
                boss.Act()
            Next
        Next
        Assert.True(boss.delete)
        newobjects.Clear()
    End Sub
End Class
