''' <summary>
''' A player type of its own, loaded from an INI's PlayerDLL and PlayerClass.
''' </summary>
Public Class PluginPlayer
    Inherits Player
    ''' <summary>
    ''' Ignores its file and builds a PluginPlayer with the sonic.ini animation set, so the test
    ''' only needs to check the type it gets.
    ''' </summary>
    Public Shared Shadows Function FromINI(ByVal file As String) As Player
        Return New PluginPlayer With {.animationset = Animation.FromINI("sonic.ini"), .animnum = Animations.Pickup}
    End Function
End Class

Public Class PlayerTests
    <Fact>
    Public Sub APlayerDLLAndPlayerClassLoadAPlugInPlayerType()
        Program()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "plugin-player.ini")
        ' The INI names this test assembly's file as PlayerDLL and the full type name as
        ' PlayerClass, one key per vbLf-separated line.
        IO.File.WriteAllText(file, "PlayerDLL=" & GetType(PluginPlayer).Assembly.Location & vbLf & "PlayerClass=WindowsZone.Tests.PluginPlayer" & vbLf)
        Assert.IsType(Of PluginPlayer)(Player.FromINI(file))
        ' After loading the DLL, the current directory must still be the program's folder,
        ' compared without a trailing slash.
        Assert.Equal(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c), Environment.CurrentDirectory)
        Dim plain As Player = Player.FromINI("sonic.ini")
        ' A plain INI still gives the usual player: jump speed 13, gravity 0.875 and spin dash.
        Assert.Equal({13D, 0.875D}, {plain.jumpspeed, plain.gravity})
        Assert.True(plain.canspindash)
    End Sub

    <Fact>
    Public Sub RunningOutOfLivesShowsGameOverAndClosesTheProgramTenSecondsLater()
        Dim form As ProgramForm = Program()
        Dim p As Player = PlayerOnGround(300)
        p.lives = 1
        ' Resetting with one life leaves 0 lives and starts the gameover timer.
        p.Reset()
        Try
            Assert.Equal(0, p.lives)
            Assert.True(gameover.Enabled)
            form.Tick()
            Dim closing As Stopwatch = Stopwatch.StartNew()
            ' DoEvents lets the timer's message run; the loop ends when the form closes or after
            ' 12 seconds, so a close that never comes fails the 9 to 11 second range below.
            While Not form.IsDisposed AndAlso form.Visible AndAlso closing.ElapsedMilliseconds < 12000
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.InRange(closing.ElapsedMilliseconds, 9000, 11000)
        Finally
            ' Stops the timer and gives back the lives even on failure, as the player is shared.
            gameover.Stop()
            p.lives = 3
        End Try
    End Sub
End Class
