Imports Microsoft.DirectX.DirectInput

''' <summary>
''' The game controller, read through the DirectInput stand-in's one attached controller.
''' </summary>
Public Class ControllerTests
    <Fact>
    Public Sub StickRightAndJumpButtonRunAndJump()
        ' X=65535 is the far right of the 0 to 65535 axis. The &H80 bit marks button byte 2 as
        ' down, matching controllerjumpbutton.
        Program()
        Dim p As Player = PlayerOnGround(300)
        inputmode = inputmodes.controller
        controllerdirmode = dirmodes.stick
        controllerjumpbutton = 2
        ctldev = New Device(Manager.StandInController.InstanceGuid)
        Manager.StandInState = New JoystickState With {.X = 65535}
        Manager.StandInState.Buttons(2) = &H80
        Try
            Act(p)
        Finally
            Manager.StandInState = New JoystickState
            inputmode = inputmodes.keyboard
        End Try
        Assert.True(p.mycontroller.ButtonsHeld.Right)
        Assert.True(p.xspeed > 0)
        Assert.True(p.jumping AndAlso p.yspeed < 0)
    End Sub

    <Fact>
    Public Sub PointOfViewReadsAsDirections()
        Program()
        Dim p As Player = PlayerOnGround(300)
        inputmode = inputmodes.controller
        controllerdirmode = dirmodes.pov
        ctldev = New Device(Manager.StandInController.InstanceGuid)
        Try
            ' The point of view is in hundredths of a degree: 9000 is 90°, straight right, and
            ' 31500 is 315°, a diagonal that sets both U and L; -1 is centred and sets nothing.
            Manager.StandInState.PointOfView(0) = 9000
            p.UpdateControllerData()
            Assert.Equal("   R    ", p.mycontroller.ButtonsHeld.ToString & " ")
            Manager.StandInState.PointOfView(0) = 31500
            p.UpdateControllerData()
            Assert.Equal("U L    ", p.mycontroller.ButtonsHeld.ToString)
            Manager.StandInState.PointOfView(0) = -1
            p.UpdateControllerData()
            Assert.Equal("       ", p.mycontroller.ButtonsHeld.ToString)
        Finally
            Manager.StandInState = New JoystickState
            inputmode = inputmodes.keyboard
        End Try
    End Sub
End Class
