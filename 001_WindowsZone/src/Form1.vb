' Runs a desktop game on a form sized to the union of all screens. Each frame is drawn into an
' off-screen bitmap, and Form1_Paint copies that bitmap to the form. Form1_Load either hands off
' to an updater and ends the process, or it loads the HUD glyphs, gathers placeable GameObject
' types, creates the player as objects(0) and starts Timer1. Each Timer1 tick syncs the tracked
' desktop windows, runs Act on every object, draws windows and then objects, merges queued
' objects, removes flagged ones and renders the HUD. The menu and mouse handlers share the
' objects, hwnds and screenbounds collections, and session statistics are appended to a log when
' the form closes.
Imports WindowsZoneAPI
Imports System.IO
Imports Microsoft.DirectX.DirectSound
Imports System.Drawing.Drawing2D
Imports ManagedWinapi.Windows
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Class Form1
    ''' <summary>
    ''' Back buffer covering the combined screen area. Timer1_Tick draws into it through gfx, and
    ''' Form1_Paint copies it to the form.
    ''' </summary>
    Dim level As Bitmap
    Friend gfx As Graphics
    Dim time As DateTime = Now
    Dim starttime As DateTime
    Dim snddev As New Microsoft.DirectX.DirectSound.Device
    ''' <summary>
    ''' Glyphs are added in the order spc.png, 0-9, '.', '-', ':', A-Z. Lookups use HUDchars.IndexOf
    ''' + 1, so '7' (index 7) selects HUDfont(8), which is 7.png. Any character missing from
    ''' HUDchars, including a space, gives -1 + 1 = 0, which is spc.png.
    ''' </summary>
    Dim HUDfont As New Collection(Of Bitmap)
    Dim HUDchars As String = "0123456789.-:ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    ''' <summary>
    ''' Rolling list of recent frame durations in milliseconds, kept to at most 10 entries for the
    ''' averaged "Frame" readout.
    ''' </summary>
    Dim times As New List(Of UInt32)
    ''' <summary>
    ''' maxtime starts at 0 and mintime at UInt32.MaxValue, so the first measured frame replaces
    ''' both.
    ''' </summary>
    Dim maxtime As UInt32 = 0
    Dim mintime As UInt32 = UInt32.MaxValue
    ''' <summary>
    ''' Starts at 1 to count the player, which Form1_Load adds directly rather than through
    ''' newobjects.
    ''' </summary>
    Dim objectscreated As UInt32 = 1
    Dim objectsdestroyed As UInt32
    ''' <summary>
    ''' Start at the opposite extremes so the first memory sample replaces both.
    ''' </summary>
    Dim maxmem As Double = Double.MinValue
    Dim minmem As Double = Double.MaxValue
    Dim framecount As UInt64
    Dim soundsplayed As UInt64
    Dim infinitelives As Boolean
    ''' <summary>
    ''' Spawns random objects on each tick once the Create Random Objects dialog enables it. The
    ''' default interval is 10 seconds.
    ''' </summary>
    Friend WithEvents objtimer As New Timer With {.Interval = 10000}

    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim endtime As DateTime = Now
        ' The True argument appends to log.log, so each session adds a block after a "========"
        ' separator instead of overwriting earlier ones.
        Dim log As New StreamWriter("log.log", True)
        log.WriteLine("========")
        ' Reports the executable's last write time as the build's update time.
        log.WriteLine("Last updated: " & File.GetLastWriteTime(Path.Combine(My.Application.Info.DirectoryPath, My.Application.Info.AssemblyName & ".exe")))
        log.WriteLine("Session started: " & starttime)
        log.WriteLine("Session ended: " & endtime)
        log.WriteLine("Frame count: " & framecount)
        log.WriteLine("Objects created: " & objectscreated)
        log.WriteLine("Objects destroyed: " & objectsdestroyed)
        log.WriteLine("Sounds played: " & soundsplayed)
        log.WriteLine("Max frame time: " & maxtime)
        log.WriteLine("Min frame time: " & mintime)
        ' Average over the whole session, for example 3000 frames over 100 seconds gives 30.
        log.WriteLine("Avg fps: " & framecount / (endtime - starttime).TotalSeconds)
        log.WriteLine("Max memory used: " & maxmem & " MB")
        log.WriteLine("Min memory used: " & minmem & " MB")
        ' objects(0) must be a Player here.
        Dim sonic As Player = objects(0)
        log.WriteLine("Rings: " & sonic.rings)
        log.WriteLine("Rings Collected: " & sonic.totrngs)
        log.WriteLine("Lives: " & sonic.lives)
        log.WriteLine("Lives Collected: " & sonic.totlives)
        log.WriteLine("Top Speed: " & sonic.highestspeed)
        log.Close()
    End Sub

    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' With a debugger attached, the debug HUD rows are on from the start.
        If Debugger.IsAttached Then showdebug = True
        ' On OK, the build number of each checked group is written into myini and saved as
        ' updated.ini. The updater is launched with the group names as quoted arguments, and End
        ' stops the process, so nothing below runs. For example, groups A and B give ` "A" "B"`
        ' before TrimStart drops the leading space.
        If Form3.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim arguments As String = String.Empty
            For Each it As Integer In Form3.CheckedListBox1.CheckedIndices
                arguments &= " """ & Form3.groups(it).Name & """"
                If Form3.myini.ValueExists(Form3.groups(it).Name) Then
                    Form3.myini.GetValue(Form3.groups(it).Name).Value = Form3.groups(it).GetValue("buildnum").Value
                Else
                    Form3.myini.AddValue(Form3.groups(it).Name, Form3.groups(it).GetValue("buildnum").Value)
                End If
            Next
            Form3.myini.Save("updated.ini")
            Process.Start("WindowsZoneUpdater.exe", arguments.TrimStart(" "))
            End
        End If
        ' Reached only when no update was started.
        File.Delete("update.ini")
        NotifyIcon1.Visible = True
        'Load HUD font
        HUDfont.Add(New Bitmap("HUD/spc.png"))
        Dim i As Integer
        For i = 0 To 9
            HUDfont.Add(New Bitmap("HUD/" & i & ".png"))
        Next
        HUDfont.Add(New Bitmap("HUD/..png"))
        HUDfont.Add(New Bitmap("HUD/-.png"))
        HUDfont.Add(New Bitmap("HUD/col.png"))
        For i = Asc("A") To Asc("Z")
            HUDfont.Add(New Bitmap("HUD/" & ChrW(i) & ".png"))
        Next
        'Load placeable objects
        AddHandler Sound, AddressOf PlaySound
        AddHandler CloseApp, AddressOf Close
        AddHandler DrawHUD, AddressOf DrawHUDStr
        ' Only GameObject subclasses carrying DebugEntryAttribute become placeable.
        ' placeableobjects and Dialog2's list grow in step, so a list index selects the matching
        ' type.
        For Each oType As Type In System.Reflection.Assembly.GetAssembly(GetType(GameObject)).GetTypes
            If oType.IsSubclassOf(GetType(GameObject)) Then
                Dim attr() As Object = oType.GetCustomAttributes(GetType(DebugEntryAttribute), False)
                If attr.Length > 0 Then
                    placeableobjects.Add(oType)
                    Dialog2.CheckedListBox1.Items.Add(DirectCast(attr(0), DebugEntryAttribute).name)
                End If
            End If
        Next
        If Directory.Exists("objects") Then
            For Each it As String In Directory.GetFiles("objects/", "*.dll", SearchOption.AllDirectories)
                Try
                    Dim dll As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(it)
                    For Each oType As Type In dll.GetTypes()
                        ' Plug-in types must also be public and non-abstract, since they are later
                        ' built with Activator.CreateInstance.
                        If oType.IsPublic AndAlso (oType.Attributes And System.Reflection.TypeAttributes.Abstract) <> System.Reflection.TypeAttributes.Abstract Then
                            If oType.IsSubclassOf(GetType(GameObject)) Then
                                Dim attr() As Object = oType.GetCustomAttributes(GetType(DebugEntryAttribute), False)
                                If attr.Length > 0 Then
                                    placeableobjects.Add(oType)
                                    Dialog2.CheckedListBox1.Items.Add(DirectCast(attr(0), DebugEntryAttribute).name)
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' A DLL that fails to load or enumerate shows its message, and the scan moves
                    ' on to the next file.
                    MsgBox(ex.Message)
                End Try
            Next
        End If
        ' Every placeable type starts checked for random spawning.
        For i = 0 To Dialog2.CheckedListBox1.Items.Count - 1
            Dialog2.CheckedListBox1.SetItemChecked(i, True)
        Next
        ' Paths opened after this point, such as sonic.ini, GAMEOVER.png and log.log, resolve
        ' against the application folder. The HUD and objects folders above resolve against the
        ' directory the process started in.
        My.Computer.FileSystem.CurrentDirectory = My.Application.Info.DirectoryPath
        snddev.SetCooperativeLevel(Handle, CooperativeLevel.Priority)
        ' An existing file named by the first command-line argument replaces sonic.ini as the
        ' player definition.
        If My.Application.CommandLineArgs.Count > 0 AndAlso My.Computer.FileSystem.FileExists(My.Application.CommandLineArgs(0)) Then
            objects.Add(Player.FromINI(My.Application.CommandLineArgs(0)))
        Else
            objects.Add(Player.FromINI("sonic.ini"))
        End If
        ' Lives are forced to 3 whatever the INI contained.
        DirectCast(objects(0), Player).lives = 3
        ' Opaque plus AllPaintingInWmPaint skips background erasing, because Form1_Paint covers
        ' the whole area with the bitmap.
        SetStyle(ControlStyles.Opaque Or ControlStyles.AllPaintingInWmPaint, True)
        ' screenbounds grows to cover every monitor, and both the back buffer and the form take
        ' its size.
        For Each screen As Screen In Screen.AllScreens
            screenbounds = Rectangle.Union(screenbounds, screen.Bounds)
        Next
        level = New Bitmap(screenbounds.Width, screenbounds.Height)
        gfx = Graphics.FromImage(level)
        gfx.InterpolationMode = InterpolationMode.NearestNeighbor
        gfx.SmoothingMode = SmoothingMode.HighSpeed
        gfx.CompositingQuality = CompositingQuality.HighSpeed
        Bounds = screenbounds
        ' Windows whose class is "Button" or whose title is "Start" are never tracked. Timer1_Tick
        ' applies the same filter.
        For Each wnd As SystemWindow In ManagedWinapi.Windows.SystemWindow.AllToplevelWindows
            If Not wnd.ClassName = "Button" And Not wnd.Title = "Start" Then
                hwnds.Add(New Window(wnd))
            End If
        Next
        ' Centres the player horizontally, 10 pixels above the top of the combined area. For
        ' example, screens spanning X -1920 to 1920 give width 3840 and Left -1920, so X = 1920 -
        ' 1920 = 0.
        objects(0).X = (screenbounds.Width / 2) + screenbounds.Left
        objects(0).Y = screenbounds.Y - 10
        playerrestart = Point.Round(objects(0).Position)
        ' Set just before the timer starts, so elapsed time and fps exclude loading.
        starttime = Now
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        ' Filling with the form's TransparencyKey colour leaves every undrawn pixel see-through.
        gfx.Clear(TransparencyKey)
        Dim avgTime As Double
        Dim elapsed As TimeSpan
        Dim wnds() As SystemWindow = ManagedWinapi.Windows.SystemWindow.AllToplevelWindows
        Dim hudlabels As String
        Dim hudvalues As String
        Dim i As Integer
        ' Each tracked window is first marked for deletion and unmarked if its handle is still
        ' live. Survivors move their old Bounds into lastpos and take the new rectangle. The index
        ' advances only when nothing was removed, because RemoveAt shifts the next window into
        ' slot i.
        While i < hwnds.Count
            hwnds(i).delete = True
            For Each wnd As SystemWindow In wnds
                If hwnds(i).WindowObj.HWnd = wnd.HWnd Then
                    hwnds(i).delete = False
                    hwnds(i).lastpos = hwnds(i).Bounds
                    hwnds(i).curbnds = wnd.Rectangle.ToRectangle
                End If
            Next
            If hwnds(i).delete Then
                hwnds.RemoveAt(i)
            Else
                i += 1
            End If
        End While
        ' Starts tracking new top-level windows with the same filter as Form1_Load. A
        ' Win32Exception while reading a window skips only that window.
        For Each wnd As SystemWindow In wnds
            Try
                Dim add As Boolean = True
                For i = 0 To hwnds.Count - 1
                    If hwnds(i).WindowObj.HWnd = wnd.HWnd Then
                        add = False
                    End If
                Next
                If add And Not wnd.ClassName = "Button" And Not wnd.Title = "Start" Then
                    hwnds.Add(New Window(wnd))
                End If
            Catch ex As Win32Exception

            End Try
        Next
        For i = 0 To objects.Count - 1
            ' Bounds are saved before Act, so the pre-move position is available after the object
            ' moves.
            objects(i).lastpos = objects(i).Bounds
            objects(i).Act()
        Next
        ' Windows are drawn first so objects appear on top of them.
        For i = 0 To hwnds.Count - 1
            hwnds(i).Draw(gfx)
        Next
        For i = 0 To objects.Count - 1
            objects(i).Draw(gfx)
        Next
        ' Queued objects join only after Act and Draw have finished iterating objects. Setting
        ' lastpos to their current bounds means their first frame shows no movement.
        For Each newobj As GameObject In newobjects
            objects.Add(newobj)
            newobj.lastpos = newobj.Bounds
            objectscreated += 1
        Next
        newobjects.Clear()
        ' Starting at 1 means objects(0) is never removed, even when a right-click sets its delete
        ' flag. Code throughout casts objects(0) to Player.
        i = 1
        While i < objects.Count
            If objects(i).delete Then
                ' Deleted runs before the object leaves the list.
                objects(i).Deleted()
                objects.RemoveAt(i)
                objectsdestroyed += 1
            Else
                i += 1
            End If
        End While
        If infinitelives Then
            DirectCast(objects(0), Player).lives = 3
        End If
        Dim nowtime As DateTime = Now
        ' Each sample is the gap since the previous tick, for example ticks at 100 ms and 116 ms
        ' give 16. The first sample counts from form construction, so it includes loading.
        times.Add((nowtime - time).TotalMilliseconds)
        maxtime = Math.Max(times(times.Count - 1), maxtime)
        mintime = Math.Min(times(times.Count - 1), mintime)
        ' When the 11th sample arrives, the oldest is dropped. Ten samples summing to 160 give an
        ' average of 16.
        If times.Count = 11 Then times.RemoveAt(0)
        For Each t As Integer In times
            avgTime += t
        Next
        avgTime /= times.Count
        elapsed = nowtime - starttime
        hudlabels = "Time " & vbNewLine &
            "Rings " & vbNewLine &
            "Lives "
        ' Elapsed time shows as whole minutes, then seconds and milliseconds. For example, 125.5
        ' seconds gives "2:05.500".
        hudvalues = Format(Math.Floor(elapsed.TotalMinutes), "##0") & ":" & Format(elapsed.Seconds, "00") & "." & Format(elapsed.Milliseconds, "000") & vbNewLine &
            Format(DirectCast(objects(0), Player).rings, "##0") & vbNewLine &
            Format(DirectCast(objects(0), Player).lives, "#0")
        If showdebug Then
            ' Labels and values are drawn as two separate columns, so their lines must stay in the
            ' same order to pair up.
            hudlabels &= vbNewLine &
                "X Pos " & vbNewLine &
                "Y Pos" & vbNewLine &
                "X Spd " & vbNewLine &
                "Y Spd " & vbNewLine &
                "Frame " & vbNewLine &
                "FPS " & vbNewLine &
                "Wnds " & vbNewLine &
                "Objs " & vbNewLine &
                "RAM " & vbNewLine &
                "BTNS "
            hudvalues &= vbNewLine &
                Format(objects(0).X, "###0.###") & vbNewLine &
                Format(objects(0).Y, "###0.###") & vbNewLine &
                Format(objects(0).xspeed, "###0.###") & vbNewLine &
                Format(objects(0).yspeed, "###0.###") & vbNewLine &
                Format(avgTime, "##0.##") & vbNewLine &
                Format(framecount / elapsed.TotalSeconds, "###0.###") & vbNewLine &
                hwnds.Count & vbNewLine &
                objects.Count & vbNewLine &
                Format(Process.GetCurrentProcess.WorkingSet64 / 1024 / 1024, "##0.###") & " M" & vbNewLine &
                DirectCast(objects(0), Player).mycontroller.ToString
            ' Outlines the rectangle CurrentScreenBounds returns for the player's position. The
            ' size shrinks by one because DrawRectangle covers width + 1 pixels, which keeps the
            ' right and bottom edges visible.
            Dim plrScreen As Rectangle = CurrentScreenBounds(Point.Round(objects(0).Position))
            plrScreen.Size -= New Size(1, 1)
            gfx.DrawRectangle(Pens.Aqua, plrScreen)
        End If
        ' Working set converted from bytes to megabytes.
        maxmem = Math.Max(Process.GetCurrentProcess.WorkingSet64 / 1024 / 1024, maxmem)
        minmem = Math.Min(Process.GetCurrentProcess.WorkingSet64 / 1024 / 1024, minmem)
        time = nowtime
        DrawHUDStr(0, 0, hudlabels)
        ' The values column starts at the width of the widest label line.
        DrawHUDStr(MeasureHUDStr(hudlabels).Width, 0, hudvalues)
        If gameover.Enabled Then
            ' While gameover is enabled, GAMEOVER.png is read from disk every tick and centred on
            ' the combined area.
            Using gameoverImg As New Bitmap("GAMEOVER.png")
                gfx.DrawImage(gameoverImg, CInt(screenbounds.Width / 2) - CInt(gameoverImg.Width / 2), CInt(screenbounds.Height / 2) - CInt(gameoverImg.Height / 2), gameoverImg.Width, gameoverImg.Height)
            End Using
        End If
        framecount += 1
        ' Queues Form1_Paint to show the finished frame.
        Invalidate()
    End Sub

    Private Sub Form1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Paint can occur before Form1_Load creates the bitmap.
        If level Is Nothing Then Exit Sub
        e.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor
        e.Graphics.SmoothingMode = SmoothingMode.HighSpeed
        e.Graphics.CompositingQuality = CompositingQuality.HighSpeed
        e.Graphics.DrawImage(level, 0, 0, screenbounds.Width, screenbounds.Height)
    End Sub

    Private Sub QuitToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles QuitToolStripMenuItem.Click
        NotifyIcon1.Visible = False
        Close()
    End Sub

    Private Sub Form1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Select Case e.Button
            ' A left click calls Click on every object whose AdjustRect bounds contain the cursor,
            ' passing the point through UnAdjustPoint.
            Case Windows.Forms.MouseButtons.Left
                For Each obj As GameObject In objects
                    If AdjustRect(obj.Bounds).Contains(e.Location) Then
                        obj.Click(UnAdjustPoint(e.Location))
                    End If
                Next
            Case Windows.Forms.MouseButtons.Right
                ' A right click flags every hit object for deletion. The player is flagged too,
                ' but the removal loop in Timer1_Tick starts at 1 and keeps it. Hitting the player
                ' opens the context menu instead.
                For Each obj As GameObject In objects
                    If AdjustRect(obj.Bounds).Contains(e.Location) Then
                        obj.delete = True
                    End If
                Next
                If AdjustRect(objects(0).Bounds).Contains(e.Location) Then
                    ContextMenuStrip1.Show(Me, e.Location)
                End If
        End Select
    End Sub

    Private Sub Form1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' Every object receives Unclick, not only those that were clicked.
        For Each obj As GameObject In objects
            obj.Unclick()
        Next
    End Sub

    Private Sub PauseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PauseToolStripMenuItem.Click
        Timer1.Enabled = Not Timer1.Enabled
        ' The menu check mark shows the paused state.
        PauseToolStripMenuItem.Checked = Not Timer1.Enabled
    End Sub

    Friend Sub OptionsToolStripMenuItem_Click() Handles OptionsToolStripMenuItem.Click
        With My.Forms.Dialog1
            ' The game is paused while the dialog is open and resumes only if it was running
            ' before, so a paused game stays paused.
            Dim enabled As Boolean = Timer1.Enabled
            Timer1.Stop()
            ' Settings apply only on OK. Cancelling keeps every current value.
            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                leftsolid = .CheckBox1.Checked
                inleftsolid = .CheckBox2.Checked
                rightsolid = .CheckBox3.Checked
                inrightsolid = .CheckBox4.Checked
                topsolid = .CheckBox5.Checked
                intopsolid = .CheckBox6.Checked
                bottomsolid = .CheckBox7.Checked
                inbottomsolid = .CheckBox8.Checked
                playsounds = .CheckBox9.Checked
                showdebug = .CheckBox10.Checked
                standonscreenbottom = .CheckBox11.Checked
                infinitelives = .CheckBox12.Checked
                ' Converts seconds to milliseconds, for example 0.016 gives a 16 ms tick.
                Timer1.Interval = My.Forms.Dialog1.NumericUpDown1.Value * 1000
                screenboundmode = .ComboBox1.SelectedIndex
                randkeys = .NumericUpDown2.Value
                maxrandtime = .NumericUpDown3.Value
                inputmode = .ControllerMode.SelectedIndex
                ' A selection of -1 keeps the existing controller device.
                If .ComboBox3.SelectedIndex > -1 Then
                    ctldev = New Microsoft.DirectX.DirectInput.Device(.GUIDs(.ComboBox3.SelectedIndex))
                End If
                controllerdirmode = .ComboBox2.SelectedIndex
                controllerjumpbutton = .NumericUpDown4.Value
                controllerupbutton = .NumericUpDown5.Value
                controllerdownbutton = .NumericUpDown6.Value
                controllerleftbutton = .NumericUpDown7.Value
                controllerrightbutton = .NumericUpDown8.Value
            End If
            If enabled Then Timer1.Start()
        End With
    End Sub

    Sub Reset() Handles ResetPositionToolStripMenuItem.Click
        DirectCast(objects(0), Player).lives += 1
        DirectCast(objects(0), Player).Reset()
    End Sub

    Private Sub LoadPlayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadPlayerToolStripMenuItem.Click
        Dim openini As New OpenFileDialog With {.DefaultExt = "ini", .Filter = "INI files|*.ini"}
        Dim enabled As Boolean = Timer1.Enabled
        Timer1.Stop()
        If openini.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim lives As Integer = DirectCast(objects(0), Player).lives
            ' The new player takes slot 0 so objects(0) stays a Player, and the old life count
            ' carries over. Reset then adds one life before calling Player.Reset.
            objects(0) = Player.FromINI(openini.FileName)
            DirectCast(objects(0), Player).lives = lives
            Reset()
        End If
        If enabled Then Timer1.Start()
    End Sub

    Friend Sub PlaySound(name As String)
        ' Each call builds a new secondary buffer from the named file and plays it once. The
        ' buffer is not stored.
        Dim toPlay As New SecondaryBuffer(name, New Microsoft.DirectX.DirectSound.BufferDescription With {.ControlFrequency = True, .ControlEffects = True, .ControlPan = True, .ControlPositionNotify = True, .ControlVolume = True, .GlobalFocus = True}, snddev)
        toPlay.Play(0, Microsoft.DirectX.DirectSound.BufferPlayFlags.Default)
        soundsplayed += 1
    End Sub

    Private Sub CreateRandomObjectsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateRandomObjectsToolStripMenuItem.Click
        Dim enabled As Boolean = Timer1.Enabled
        Timer1.Stop()
        Dim DRes As DialogResult = Dialog2.ShowDialog
        ' The game resumes before spawning, and spawning happens only on OK.
        If enabled Then Timer1.Start()
        If DRes = Windows.Forms.DialogResult.OK Then
            For i As Integer = 1 To Dialog2.NumericUpDown1.Value
                ' Picks a random checked entry. Its CheckedIndices value indexes placeableobjects,
                ' and the type is built with (x, y, facingright), so every placeable type needs a
                ' constructor of that shape.
                Dim chooser As Integer = randomgen.Next(Dialog2.CheckedListBox1.CheckedIndices.Count)
                Dim x As Decimal = randomgen.Next(screenbounds.Width) + screenbounds.Left
                Dim y As Decimal = randomgen.Next(screenbounds.Height) + screenbounds.Top
                Dim facingright As Boolean = randomgen.Next(2) = 0
                CreateObject(Activator.CreateInstance(placeableobjects(Dialog2.CheckedListBox1.CheckedIndices(chooser)), {x, y, facingright}))
            Next
        End If
        ' Any result other than Cancel updates the spawn interval (seconds to milliseconds) and
        ' whether periodic spawning is on.
        If DRes <> Windows.Forms.DialogResult.Cancel Then
            objtimer.Interval = Dialog2.NumericUpDown2.Value * 1000
            objtimer.Enabled = Dialog2.CheckBox1.Checked
        End If
    End Sub

    ''' <summary>
    ''' Draws glyphs left to right and returns to X for each vbNewLine-separated line. height is not
    ''' reset between lines, because a VB Dim without an initializer inside a loop keeps its value,
    ''' so each line advances by the tallest glyph seen so far.
    ''' </summary>
    Public Sub DrawHUDStr(X As Integer, Y As Integer, Str As String)
        Dim curX As Integer = X
        Dim curY As Integer = Y
        For Each s As String In Str.Split(newline, StringSplitOptions.None)
            Dim height As Integer
            For Each c As Char In s
                Dim b As Bitmap = HUDfont(HUDchars.IndexOf(Char.ToUpper(c)) + 1)
                gfx.DrawImage(b, curX, curY, b.Width, b.Height)
                curX += b.Width
                height = Math.Max(height, b.Height)
            Next
            curY += height
            curX = X
        Next
    End Sub
    ''' <summary>
    ''' Separator array for String.Split, so a two-character vbNewLine splits as one unit.
    ''' </summary>
    Dim newline() As String = {vbNewLine}

    ''' <summary>
    ''' Repeats DrawHUDStr's layout without drawing and returns the widest line and the summed line
    ''' heights. Both methods must keep the same layout for the HUD columns to line up.
    ''' </summary>
    Public Function MeasureHUDStr(Str As String) As Size
        Dim curX As Integer
        Dim curY As Integer
        Dim maxX As Integer
        For Each s As String In Str.Split(newline, StringSplitOptions.None)
            Dim height As Integer
            For Each c As Char In s
                Dim b As Bitmap = HUDfont(HUDchars.IndexOf(Char.ToUpper(c)) + 1)
                curX += b.Width
                height = Math.Max(height, b.Height)
            Next
            curY += height
            maxX = Math.Max(maxX, curX)
            curX = 0
        Next
        Return New Size(maxX, curY)
    End Function

    ''' <summary>
    ''' Uses the dialog's current count and checked entries on each tick, so later dialog changes
    ''' affect periodic spawning.
    ''' </summary>
    Private Sub objtimer_Tick(sender As Object, e As EventArgs) Handles objtimer.Tick
        For j As Integer = 1 To Dialog2.NumericUpDown1.Value
            Dim chooser As Integer = randomgen.Next(Dialog2.CheckedListBox1.CheckedIndices.Count)
            Dim x As Decimal = randomgen.Next(screenbounds.Width) + screenbounds.Left
            Dim y As Decimal = randomgen.Next(screenbounds.Height) + screenbounds.Top
            Dim facingright As Boolean = randomgen.Next(2) = 0
            CreateObject(Activator.CreateInstance(placeableobjects(Dialog2.CheckedListBox1.CheckedIndices(chooser)), {x, y, facingright}))
        Next
    End Sub
End Class
