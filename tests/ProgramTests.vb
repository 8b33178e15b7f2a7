Imports System.Reflection
Imports WindowsZone.My

''' <summary>
''' The jobs of the program's own window: mouse, menu, dialogs, sounds and the session log.
''' </summary>
Public Class ProgramTests
    ''' <summary>
    ''' Reads a private instance field of Form1 by reflection; an unknown name makes GetField return
    ''' Nothing, and GetValue then throws.
    ''' </summary>
    Private Shared Function Field(ByVal form As WindowsZone.Form1, ByVal name As String) As Object
        Return GetType(WindowsZone.Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    ''' <summary>
    ''' The log keeps one block per session, each starting with "========", so the text from the
    ''' last marker on is the latest session.
    ''' </summary>
    Private Shared Function LastSession() As String
        Dim log As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log.log"))
        Return log.Substring(log.LastIndexOf("========"))
    End Function

    <Fact>
    Public Sub DraggedObjectsFollowAndKeepTheThrowSpeedRightClickRemovesThem()
        Dim form As ProgramForm = Program()
        PlayerOnGround(100)
        Dim monitor As New RingMonitor(400, 300, True)
        objects.Add(monitor)
        ' The drag follows the real pointer, so the pointer is moved as well as the mouse event
        ' sent.
        Keys("mousemove 400 300")
        form.Mouse(True, MouseButtons.Left, New Point(400, 300))
        Assert.True(monitor.clicked)
        Keys("mousemove 420 305")
        ' One tick after a 20 by 5 move puts the monitor on the pointer, with xspeed equal to the
        ' 20 pixels it moved.
        form.Tick()
        Assert.Equal(New PointF(420, 305), monitor.Position)
        Assert.Equal(20D, monitor.xspeed)
        form.Mouse(False, MouseButtons.Left, New Point(420, 305))
        form.Tick()
        Assert.False(monitor.clicked)
        ' Released at 420 with xspeed 20, it keeps moving; past 430 leaves room for slowing within
        ' the frame.
        Assert.True(monitor.X > 430, "thrown on to " & monitor.X)

        form.Mouse(True, MouseButtons.Right, Point.Round(monitor.Position))
        form.Tick()
        Assert.DoesNotContain(monitor, objects)
    End Sub

    <Fact>
    Public Sub RightClickOnThePlayerOpensTheMenu()
        Dim form As ProgramForm = Program()
        Dim p As Player = PlayerOnGround(300)
        ' Five pixels below the player's top is on the player, where a right click opens the menu
        ' instead of removing the object.
        form.Mouse(True, MouseButtons.Right, New Point(300, p.Top + 5))
        Assert.True(form.ContextMenuStrip1.Visible)
        form.ContextMenuStrip1.Close()
        form.Tick()
        ' Closing the menu and ticking must leave the player in objects.
        Assert.Contains(p, objects)
    End Sub

    <Fact>
    Public Sub PauseStopsAndResumesTheFrameLoop()
        Dim form As ProgramForm = Program()
        form.PauseToolStripMenuItem.PerformClick()
        Assert.False(form.Timer1.Enabled)
        Assert.True(form.PauseToolStripMenuItem.Checked)
        form.PauseToolStripMenuItem.PerformClick()
        Assert.True(form.Timer1.Enabled)
        Assert.False(form.PauseToolStripMenuItem.Checked)
    End Sub

    <Fact>
    Public Sub ResetPutsThePlayerBackAtTheStartWithItsLives()
        Dim form As ProgramForm = Program()
        Dim p As Player = PlayerOnGround(300)
        p.lives = 3
        ' The menu item moves the player to playerrestart and leaves its lives as they were.
        form.ResetPositionToolStripMenuItem.PerformClick()
        Assert.Equal(CType(playerrestart, PointF), p.Position)
        Assert.Equal(3, p.lives)
    End Sub

    <Fact>
    Public Sub OptionsAppliesEveryValueOfTheDialogOnOK()
        Dim form As ProgramForm = Program()
        Dim options As WindowsZone.Dialog1 = MyProject.Forms.Dialog1
        ' ClickOK presses OK as soon as the dialog shows, so the modal dialog the menu item opens
        ' returns on its own.
        AddHandler options.VisibleChanged, AddressOf ClickOK
        Try
            options.CheckBox5.Checked = False
            options.CheckBox9.Checked = False
            options.CheckBox10.Checked = True
            options.CheckBox11.Checked = True
            ' The dialog's seconds become the timer's milliseconds: 0.02 gives 20, and 0.016 below
            ' gives 16.
            options.NumericUpDown1.Value = 0.02D
            options.ComboBox1.SelectedIndex = 2
            options.NumericUpDown2.Value = 2
            options.ControllerMode.SelectedIndex = inputmodes.random
            form.OptionsToolStripMenuItem.PerformClick()
            ' In order, CheckBox5, CheckBox9, CheckBox10 and CheckBox11 set topsolid, playsounds,
            ' showdebug and standonscreenbottom, and ComboBox1 and NumericUpDown2 set
            ' screenboundmode and randkeys.
            Assert.Equal({False, False, True, True, 20, 2, 2, inputmodes.random}, {topsolid, playsounds, showdebug, standonscreenbottom, form.Timer1.Interval, screenboundmode, randkeys, CType(inputmode, inputmodes)})
            Assert.Equal("Stand-in controller", options.ComboBox3.Items(0))
            ' The frame timer runs again once the dialog is answered.
            Assert.True(form.Timer1.Enabled)

            options.CheckBox5.Checked = True
            options.CheckBox9.Checked = True
            options.CheckBox10.Checked = False
            options.NumericUpDown1.Value = 0.016D
            options.ComboBox1.SelectedIndex = 0
            options.NumericUpDown2.Value = 0
            options.ControllerMode.SelectedIndex = inputmodes.keyboard
            form.OptionsToolStripMenuItem.PerformClick()
            ' The second pass puts back the usual values that later tests rely on.
            Assert.Equal({True, True, False, 16, 0, inputmodes.keyboard}, {topsolid, playsounds, showdebug, form.Timer1.Interval, screenboundmode, CType(inputmode, inputmodes)})
        Finally
            ' The dialog is one shared instance, so the handler must go, or later showings would
            ' answer themselves.
            RemoveHandler options.VisibleChanged, AddressOf ClickOK
        End Try
    End Sub

    <Fact>
    Public Sub CreateRandomObjectsMakesTheCountOfCheckedTypesAndSetsThePeriodicTimer()
        Dim form As ProgramForm = Program()
        Dim create As WindowsZone.Dialog2 = MyProject.Forms.Dialog2
        AddHandler create.VisibleChanged, AddressOf ClickOK
        Try
            ' The test relies on the list's items being in placeableobjects order, so the Ring
            ' index finds its check box.
            Dim ring As Integer = placeableobjects.IndexOf(GetType(Ring))
            For i As Integer = 0 To create.CheckedListBox1.Items.Count - 1
                create.CheckedListBox1.SetItemChecked(i, i = ring)
            Next
            create.NumericUpDown1.Value = 4
            ' Three here becomes an objtimer interval of 3000 milliseconds once CheckBox1 turns
            ' the timer on.
            create.NumericUpDown2.Value = 3
            create.CheckBox1.Checked = True
            ' Cleared first so the counts below are only what the dialog made: four objects, all
            ' rings.
            newobjects.Clear()
            form.CreateRandomObjectsToolStripMenuItem.PerformClick()
            Assert.Equal(4, newobjects.OfType(Of Ring).Count)
            Assert.Equal(4, newobjects.Count)
            Assert.True(form.objtimer.Enabled)
            Assert.Equal(3000, form.objtimer.Interval)
            create.CheckBox1.Checked = False
            form.CreateRandomObjectsToolStripMenuItem.PerformClick()
            ' Unchecking CheckBox1 and answering again turns the timer off.
            Assert.False(form.objtimer.Enabled)
        Finally
            RemoveHandler create.VisibleChanged, AddressOf ClickOK
            ' Every type is checked again, as the shared dialog is expected to start with all 22
            ' checked.
            For i As Integer = 0 To create.CheckedListBox1.Items.Count - 1
                create.CheckedListBox1.SetItemChecked(i, True)
            Next
            newobjects.Clear()
        End Try
    End Sub

    <Fact>
    Public Sub SoundsOpenTheirFileAndCount()
        Dim form As ProgramForm = Program()
        Dim before As ULong = CULng(Field(form, "soundsplayed"))
        PlaySound("ring.wav")
        Assert.Equal(before + 1UL, CULng(Field(form, "soundsplayed")))
        Assert.Throws(Of IO.FileNotFoundException)(Sub() PlaySound("nothing.wav"))
        playsounds = False
        PlaySound("ring.wav")
        playsounds = True
        ' The count rises by one in all: neither the missing file, which throws
        ' FileNotFoundException, nor the call with sounds turned off adds to it.
        Assert.Equal(before + 1UL, CULng(Field(form, "soundsplayed")))
    End Sub

    <Fact>
    Public Sub QuitWritesTheSessionBlockToTheLog()
        Dim form As ProgramForm = Program()
        PlayerOnGround(300).rings = 7
        form.Tick(3)
        ' Sleeping over a second before the next tick makes that frame take at least 1000 ms, the
        ' floor the Max frame time check below expects.
        Threading.Thread.Sleep(1050)
        form.Tick()
        ' Read just before quitting, so the logged "Sounds played" must equal it.
        Dim sounds As ULong = CULng(Field(form, "soundsplayed"))
        form.QuitToolStripMenuItem.PerformClick()
        ' The form closes, so the next Program() starts a new one.
        Assert.True(form.IsDisposed OrElse Not form.Visible)
        Dim block As String = LastSession()
        For Each line As String In {"Session started: ", "Session ended: ", "Frame count: ", "Objects created: ", "Objects destroyed: ", "Sounds played: " & sounds, "Max frame time: ",
                                    "Min frame time: ", "Avg fps: ", "Max memory used: ", "Min memory used: ", "Rings: 7", "Lives: ", "Top Speed: "}
            Assert.Contains(line, block)
        Next
        Assert.DoesNotContain("Frame count: 0", block)
        Assert.InRange(CLng(Text.RegularExpressions.Regex.Match(block, "Max frame time: (\d+)").Groups(1).Value), 1000L, Long.MaxValue)
    End Sub
End Class
