Imports ManagedWinapi.Windows

''' <summary>
''' Real X windows as platforms, through the ManagedWinapi stand-in.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub APlayerLandsOnAnXWindowAndSettingItsXMovesIt()
        Program()
        ' The process id in the title lets the search match only this test's window.
        Dim title As String = "platform" & Process.GetCurrentProcess.Id
        Using xmessage As Process = Process.Start("xmessage", "-title " & title & " -geometry 300x80+362+400 platform")
            Try
                Dim wnd As SystemWindow = Nothing
                ' Polls for up to 100 tries of 50 ms for the window to appear and become visible.
                For tries As Integer = 1 To 100
                    wnd = Array.Find(SystemWindow.AllToplevelWindows, Function(w) w.Title = title AndAlso w.ClassName = "Xmessage" AndAlso w.Visible)
                    If wnd IsNot Nothing Then Exit For
                    Threading.Thread.Sleep(50)
                Next
                Assert.NotNull(wnd)
                Dim platform As New Window(wnd)
                ' The window is found two pixels wider and taller than the 300 by 80 asked for.
                Assert.Equal(New Rectangle(362, 400, 302, 82), platform.Bounds)
                hwnds.Add(platform)

                ' At x 450 the player is over the window, which spans 362 to 664, and falls from
                ' 300 with the screen bottom turned off.
                Dim p As Player = PlayerOnGround(450)
                standonscreenbottom = False
                p.ground = False
                p.Bottom = 300
                For i As Integer = 1 To 30
                    Act(p)
                Next
                Assert.True(p.ground)
                Assert.Same(platform, p.objectstand)
                ' Standing on the window means the player's bottom is the window's top edge at
                ' 400.
                Assert.Equal(400, p.Bottom)

                platform.X = 300
                ' Setting X on the platform moves the real window.
                Assert.Equal(New Point(300, 400), wnd.Rectangle.ToRectangle.Location)
            Finally
                ' Runs even on failure, so no window is left in hwnds or on screen.
                hwnds.Clear()
                xmessage.Kill()
            End Try
        End Using
    End Sub
End Class
