Imports System.Reflection
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tests are built into the program's folder and run there, as the program reads its data
''' relative to it. Program starts the program's Form1 the way its My application does.
''' </summary>
Friend Module Setup
    Public Sub InProgramDir()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
    End Sub

    Private started As ProgramForm

    ''' <summary>
    ''' The running program, started once and again after a test closes it.
    ''' </summary>
    Public Function Program() As ProgramForm
        InProgramDir()
        If started Is Nothing OrElse started.IsDisposed Then
            objects.Clear()
            newobjects.Clear()
            hwnds.Clear()
            placeableobjects.Clear()
            WindowsZone.My.MyProject.Forms.Dialog2 = Nothing
            started = New ProgramForm
            started.Show()
        End If
        Return started
    End Function

    Public Function RunningPlayer() As Player
        Return DirectCast(objects(0), Player)
    End Function

    ''' <summary>
    ''' The player standing still at x, on the screen bottom.
    ''' </summary>
    Public Function PlayerOnGround(ByVal x As Integer) As Player
        Dim p As Player = RunningPlayer()
        standonscreenbottom = True
        inputmode = inputmodes.keyboard
        p.debug = False
        p.dying = False
        p.rolling = False
        p.spindashing = False
        p.xspeed = 0
        p.yspeed = 0
        p.ChangeAnimation(Player.Animations.Stand)
        p.X = x
        p.Bottom = screenbounds.Bottom
        p.ground = True
        p.lastpos = p.Bounds
        Return p
    End Function

    Public Sub Keys(ByVal args As String)
        Using xdotool As Process = Process.Start("xdotool", args)
            xdotool.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Holds the key down for one frame of obj, and lets it go for the next.
    ''' </summary>
    Public Sub Press(ByVal key As String, ByVal obj As GameObject)
        Keys("keydown " & key)
        Try
            Act(obj)
        Finally
            Keys("keyup " & key)
        End Try
        Act(obj)
    End Sub

    ''' <summary>
    ''' Answers a dialog with OK once it shows, as a user would (handles VisibleChanged).
    ''' </summary>
    Public Sub ClickOK(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As Form = DirectCast(sender, Form)
        If dialog.Visible Then dialog.BeginInvoke(New Action(AddressOf dialog.AcceptButton.PerformClick))
    End Sub

    ''' <summary>
    ''' Acts as the program's frame loop does for one object.
    ''' </summary>
    Public Sub Act(ByVal obj As GameObject, Optional ByVal times As Integer = 1)
        For i As Integer = 1 To times
            obj.lastpos = obj.Bounds
            obj.Act()
        Next
    End Sub
End Module

''' <summary>
''' Form1 with its frame tick and mouse events reachable from a test.
''' </summary>
Friend Class ProgramForm
    Inherits WindowsZone.Form1

    Public Sub Tick(Optional ByVal times As Integer = 1)
        Dim handler As MethodInfo = GetType(WindowsZone.Form1).GetMethod("Timer1_Tick", BindingFlags.NonPublic Or BindingFlags.Instance)
        For i As Integer = 1 To times
            handler.Invoke(Me, {Me, EventArgs.Empty})
        Next
    End Sub

    Public Sub Mouse(ByVal down As Boolean, ByVal button As MouseButtons, ByVal location As Point)
        Dim e As New MouseEventArgs(button, 1, AdjustH(location.X), AdjustV(location.Y), 0)
        If down Then OnMouseDown(e) Else OnMouseUp(e)
    End Sub
End Class
