''' <summary>
''' Animation.FromINI, reading through the Rat234 stand-in.
''' </summary>
Public Class AnimationTests
    ''' <summary>
    ''' Each call gets its own random temp folder, so tests share no files. The folder holds a 6x4
    ''' a.png, which the image= keys name, beside test.ini.
    ''' </summary>
    Private Function WriteIni(ByVal text As String) As String
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(dir)
        Using img As New Bitmap(6, 4)
            img.Save(IO.Path.Combine(dir, "a.png"), Imaging.ImageFormat.Png)
        End Using
        Dim file As String = IO.Path.Combine(dir, "test.ini")
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    <Fact>
    Public Sub FromINIKeepsFramesPointsBoundsAndEndTypes()
        InProgramDir()
        Dim file As String = WriteIni("anims=walk,blank" & vbLf &
            "[walk]" & vbLf & "frames=second,first" & vbLf & "endtype=Loop" & vbLf & "loopstart=1" & vbLf &
            "[first]" & vbLf & "image=a.png" & vbLf & "time=3" & vbLf & "point=1,2" & vbLf & "bounds=2,4,10,20" & vbLf &
            "[second]" & vbLf & "image=a.png" & vbLf & "time=5" & vbLf & "point=6,7" & vbLf & "bounds=0,0,6,4" & vbLf &
            "[blank]" & vbLf & "frames=none" & vbLf & "endtype=Call" & vbLf &
            "[none]" & vbLf & "point=3,3")
        ' Only the sections listed in anims become animations; first, second and none are frame
        ' sections, which is why the count is 2.
        Dim anims = Animation.FromINI(file)
        ' FromINI must leave the working directory at the program folder. BaseDirectory ends with
        ' a separator, hence the TrimEnd.
        Assert.Equal(Environment.CurrentDirectory, AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c))
        Assert.Equal(2, anims.Count)
        Dim walk As Animation = anims(0)
        Assert.Equal(Animation.EndType.Loop, walk.OnReachEnd)
        Assert.Equal(1, walk.loopstart)
        ' Frames follow the frames= list, not section order: "second,first" puts second (time 5)
        ' at index 0 and first (time 3) at index 1.
        Assert.Equal({5, 3}, {walk.Frames(0).Time, walk.Frames(1).Time})
        Assert.Equal(New Point(1, 2), walk.Frames(1).Offset)
        ' bounds=2,4,10,20 is read as left, top, right, bottom, so the width is 10-2=8 and the
        ' height is 20-4=16.
        Assert.Equal(New Rectangle(2, 4, 8, 16), walk.Frames(1).Bounds)
        Assert.Equal(New Size(6, 4), walk.Frames(0).Image(True).Size)
        Assert.Equal(Animation.EndType.Call, anims(1).OnReachEnd)
        ' A frame with only point= still gets a 1x1 image, a time of 1 and an empty Bounds.
        Assert.Equal(New Size(1, 1), anims(1).Frames(0).Image(True).Size)
        Assert.Equal(1, anims(1).Frames(0).Time)
        Assert.Equal(Rectangle.Empty, anims(1).Frames(0).Bounds)
    End Sub

    ''' <summary>
    ''' An object whose Call animation switches to the next animation when it ends.
    ''' </summary>
    Private Class Piece
        Inherits GameObject
        Public Overrides Sub AnimationEnded(ByVal anim As Integer)
            ' Moving from index anim to anim + 1 takes the one-frame "once" animation on to
            ' "after".
            ChangeAnimation(anim + 1)
        End Sub
    End Class

    <Fact>
    Public Sub ACallEndCanSwitchAnimationAndMirroredBoundsStayOnTheImage()
        InProgramDir()
        Dim file As String = WriteIni("anims=once,after" & vbLf &
            "[once]" & vbLf & "frames=f" & vbLf & "endtype=Call" & vbLf &
            "[after]" & vbLf & "frames=f,f" & vbLf &
            "[f]" & vbLf & "image=a.png" & vbLf & "point=1,2" & vbLf & "bounds=0,0,6,4")
        Dim obj As New Piece With {.animationset = Animation.FromINI(file), .X = 100, .Y = 100}
        ' The single frame of "once" uses the default time, so one Animate reaches the end, fires
        ' AnimationEnded(0) and lands on animation 1, frame 0.
        obj.Animate()
        Assert.Equal({1, 0}, {obj.animnum, obj.framenum})
        ' bounds=0,0,6,4 covers the whole 6x4 image, so Bounds must equal ImageBounds both before
        ' and after mirroring.
        Assert.Equal(obj.ImageBounds, obj.Bounds)
        obj.facingright = False
        Assert.Equal(obj.ImageBounds, obj.Bounds)
        ' Left is written and read back to check that the setter undoes the getter's use of the
        ' bounds.
        obj.Left = 50
        Assert.Equal(50, obj.Left)
    End Sub

    <Fact>
    Public Sub FromINIThrowsOnMalformedBounds()
        InProgramDir()
        ' Only three numbers are given for bounds, which needs four.
        Dim file As String = WriteIni("anims=a" & vbLf & "[a]" & vbLf & "frames=f" & vbLf & "[f]" & vbLf & "bounds=1,2,3")
        Assert.ThrowsAny(Of Exception)(Sub() Animation.FromINI(file))
    End Sub
End Class
