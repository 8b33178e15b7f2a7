' Holds sprite animations: each Animation is an ordered set of Frames plus a rule for what happens
' after the last frame, and FromINI builds a whole set of them from an INI file. Each Frame keeps
' the supplied bitmap as its right-facing image and a mirrored copy as its left-facing one, with a
' display time, an anchor offset and a hit rectangle in image pixels. GameObject steps through
' these frames and applies OnReachEnd and loopstart when a sequence runs out.
Imports System.IO

Public Class Animation
    ''' <summary>
    ''' GameObject.Animate applies these at the end of the frames: DoNothing holds the last frame,
    ''' Loop jumps back to frame loopstart, GoTo switches to animation number loopstart, and Call
    ''' holds the last frame and raises AnimationEnded.
    ''' </summary>
    Public Enum EndType
        DoNothing
        [Loop]
        [GoTo]
        [Call]
    End Enum
    Public Class Frame
        Private leftImage As Bitmap
        Private rightImage As Bitmap
        Public Time As Integer
        Public Offset As Point
        Public Bounds As Rectangle
        ''' <summary>
        ''' True returns the supplied image and False returns its horizontally mirrored copy.
        ''' </summary>
        Default ReadOnly Property Image(ByVal right As Boolean) As Bitmap
            Get
                If right Then Return rightImage
                Return leftImage
            End Get
        End Property

        Public Sub New(ByVal img As Bitmap, ByVal time As Integer, ByVal point As Point, ByVal bounds As Rectangle)
            rightImage = img
            leftImage = New Bitmap(img)
            leftImage.RotateFlip(RotateFlipType.RotateNoneFlipX)
            Me.Time = time
            Offset = point
            Me.Bounds = bounds
        End Sub
    End Class
    Public Frames As New Collections.ObjectModel.Collection(Of Frame)
    Public ReadOnly Property FrameCount() As Integer
        Get
            Return Frames.Count()
        End Get
    End Property
    Public OnReachEnd As EndType
    ''' <summary>
    ''' Used as a frame index for Loop but as an animation index for GoTo.
    ''' </summary>
    Public loopstart As Integer
    Public Sub New(ByVal frame As Collections.ObjectModel.Collection(Of Frame), ByVal endtype As EndType, Optional ByVal loopst As Integer = 0)
        Frames = frame
        OnReachEnd = endtype
        loopstart = loopst
    End Sub
    Public Sub New(ByVal frames As Frame(), ByVal endtype As EndType, Optional ByVal loopst As Integer = 0)
        Me.Frames = New Collections.ObjectModel.Collection(Of Frame)
        For Each frm In frames
            Me.Frames.Add(frm)
        Next
        OnReachEnd = endtype
        loopstart = loopst
    End Sub
    Public Shared Function FromINI(ByVal file As String) As Collections.ObjectModel.Collection(Of Animation)
        Dim myini As Rat234.IniFile
        myini = Rat234.IniFile.FromFile(file)
        Dim olddir As String = My.Computer.FileSystem.CurrentDirectory
        ' Switches to the INI file's folder so that relative image paths inside it resolve there;
        ' the Finally restores the old directory even if loading throws.
        My.Computer.FileSystem.CurrentDirectory = IO.Path.GetDirectoryName(IO.Path.Combine(My.Computer.FileSystem.CurrentDirectory, file))
        Try
            Dim newcol As New Collections.ObjectModel.Collection(Of Animation)

            For Each animid In myini.GetValueOrDefault("anims", "").Split(","c)
                Dim frames As New Collections.ObjectModel.Collection(Of Frame)

                ' Each animation group lists its frame group names separated by commas. A point is
                ' "x,y" and bounds are "left,top,right,bottom", so bounds "2,3,10,20" give a
                ' rectangle at (2,3) of size 8x17. The string pieces become Integers by implicit
                ' conversion.
                For Each frameid In myini.GetGroup(animid).GetValueOrDefault("frames", "").Split(","c)
                    Dim pointdata As String = myini.GetGroup(frameid).GetValueOrDefault("point", "0,0")
                    Dim bounds As String = myini.GetGroup(frameid).GetValueOrDefault("bounds", "0,0,0,0")
                    ' A frame without an image gets a blank 1x1 bitmap but keeps its time, point
                    ' and bounds.
                    If myini.GetGroup(frameid).GetValueOrDefault("image", "") = "" Then
                        frames.Add(New Frame(New Bitmap(1, 1), myini.GetGroup(frameid).GetValueOrDefault("time", "1"), New Point(pointdata.Split(","c)(0), pointdata.Split(","c)(1)), Rectangle.FromLTRB(bounds.Split(","c)(0), bounds.Split(","c)(1), bounds.Split(","c)(2), bounds.Split(","c)(3))))
                    Else
                        frames.Add(New Frame(DirectCast(Image.FromFile(myini.GetGroup(frameid).GetValueOrDefault("image", "")), Bitmap), myini.GetGroup(frameid).GetValueOrDefault("time", "1"), New Point(pointdata.Split(","c)(0), pointdata.Split(","c)(1)), Rectangle.FromLTRB(bounds.Split(","c)(0), bounds.Split(","c)(1), bounds.Split(","c)(2), bounds.Split(","c)(3))))
                    End If

                Next
                ' The endtype text is parsed by enum name and falls back to DoNothing; loopstart
                ' falls back to 0.
                newcol.Add(New Animation(frames, CType(EndType.Parse(GetType(EndType), myini.GetGroup(animid).GetValueOrDefault("endtype", "DoNothing")), EndType), myini.GetGroup(animid).GetValueOrDefault("loopstart", "0")))
            Next
            Return newcol
        Finally
            My.Computer.FileSystem.CurrentDirectory = olddir
        End Try
    End Function
End Class
