''' <summary>
''' Keys are held through XTest (xdotool), and the player reads them from the X server.
''' </summary>
Public Class KeyboardTests
    <Fact>
    Public Sub HeldRightRunsAndReleasingSlowsDown()
        Program()
        Dim p As Player = PlayerOnGround(300)
        ' The keys are held on the real X server, so Finally releases them even when Act throws,
        ' or they would stay down for later tests.
        Try
            Keys("keydown Right")
            Act(p, 10)
        Finally
            Keys("keyup Right")
        End Try
        ' The speed at release is saved so that the next three frames, with no key held, can be
        ' checked against it.
        Dim running As Decimal = p.xspeed
        Assert.True(running > 0 AndAlso p.X > 300, "runs right")
        Assert.True(p.facingright)
        Act(p, 3)
        ' Without input the speed must fall but not go below zero, so the player does not turn
        ' back.
        Assert.True(p.xspeed < running AndAlso p.xspeed >= 0, "slows down")
    End Sub

    <Fact>
    Public Sub DownAndSpaceChargeASpindashThatReleasesWithDown()
        Program()
        Dim p As Player = PlayerOnGround(300)
        Try
            Keys("keydown Down")
            Act(p)
            Assert.Equal(Player.Animations.Duck, CType(p.animnum, Player.Animations))
            Press("space", p)
            Assert.True(p.spindashing)
            Press("space", p)
            ' Two presses add 4, less about a 32nd a frame over four frames.
            Assert.Equal(3.640625D, p.spindashcount)
        Finally
            Keys("keyup Down")
        End Try
        ' Releasing Down ends the charge; one frame later the spindash has turned into a roll at
        ' 13.5.
        Act(p)
        Assert.False(p.spindashing)
        Assert.True(p.rolling)
        Assert.Equal(13.5D, p.xspeed)
    End Sub

    <Fact>
    Public Sub SpaceJumps()
        Program()
        Dim p As Player = PlayerOnGround(300)
        Press("space", p)
        ' Press runs a frame after the jump starts, so one frame of gravity has already been added
        ' to the jump speed scaled by 8/13.
        Assert.Equal(-p.jumpspeed * 8 / 13 + p.gravity, p.yspeed)
        Assert.True(p.jumping AndAlso p.rolling AndAlso Not p.ground)
    End Sub

    <Fact>
    Public Sub DebugPlacementTogglesStepsAndPlacesTheSelectedObject()
        Program()
        Dim p As Player = PlayerOnGround(300)
        newobjects.Clear()
        ' x toggles debug mode and a press of z steps debugselect; holding z through one more
        ' frame steps it again, to 2.
        Press("x", p)
        Assert.True(p.debug)
        Press("z", p)
        Assert.Equal(1UI, p.debugselect)
        Keys("keydown z")
        Try
            Act(p)
            Assert.Equal(2UI, p.debugselect)
            ' Space pressed while z is still held steps debugselect back to 1 and places nothing.
            Press("space", p)
        Finally
            Keys("keyup z")
        End Try
        Assert.Equal(1UI, p.debugselect)
        Assert.Empty(newobjects)
        ' Space on its own places one object of the type chosen by debugselect.
        Press("space", p)
        Assert.IsType(placeableobjects(CInt(p.debugselect)), Assert.Single(newobjects))
        Press("x", p)
        Assert.False(p.debug)
        ' newobjects is shared, so it is cleared on both sides of the test.
        newobjects.Clear()
    End Sub
End Class
