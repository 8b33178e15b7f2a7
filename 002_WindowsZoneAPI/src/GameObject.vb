''' <summary>
''' Base class for on-screen sprites. It stores an anchor point (X, Y), picks the current frame from
''' its animation set, and derives its hit rectangle and drawn image rectangle from that frame's
''' offset, bounds and facing. Edge properties such as Left, Top, Right and Bottom read from Bounds
''' and, when set, solve back for the anchor. Act drags the object with the mouse while it is
''' clicked and then advances the animation. CheckCollision compares the current rectangles and the
''' lastpos rectangles against the shared hwnds and objects lists and calls Hit on each thing
''' touched.
''' </summary>
Public MustInherit Class GameObject
    Public lastmouse As Point
    Public ground As Boolean
    Public animationset As Collections.ObjectModel.Collection(Of Animation)
    Public animnum As Integer
    Public framenum As Integer
    Public framecount As Integer
    Public facingright As Boolean = True
    Public clicked As Boolean
    Public delete As Boolean
    Private xpos As Decimal
    Private ypos As Decimal
    Public xspeed As Decimal
    Public yspeed As Decimal

    ''' <summary>
    ''' The previous rectangle; CheckCollision uses it to tell which side an overlap came from.
    ''' </summary>
    Public lastpos As Rectangle
    Public objectstand As GameObject
    Public ReadOnly Property CurrentAnimation() As Animation
        Get
            Return animationset(animnum)
        End Get
    End Property
    Public ReadOnly Property CurrentFrame() As Animation.Frame
        Get
            Return CurrentAnimation.Frames(framenum)
        End Get
    End Property
    ''' <summary>
    ''' Mirrors the frame's hit box when facing left. Example: bounds at (2,3) of size 8x10, offset
    ''' (5,6), anchor (100,50) and a 16-pixel-wide image give left 97 and top 47 facing right.
    ''' Facing left, the image starts at 89 and the box sits 16-10=6 pixels in, so left is 95.
    ''' </summary>
    Public Overridable ReadOnly Property Bounds() As Rectangle
        Get
            Dim cframe As Rectangle = Me.CurrentFrame.Bounds
            Dim offset As Point = Me.CurrentFrame.Offset
            Dim drawnx As Integer = If(facingright, cframe.X, Me.ImageBounds.Width - cframe.Right)
            Return New Rectangle(drawnx + If(facingright, CInt(X) - offset.X, Me.ImageBounds.X), cframe.Y - offset.Y + CInt(Y), cframe.Width, cframe.Height)
        End Get
    End Property
    Public Property Bottom As Integer
        Get
            Return Me.Bounds.Bottom
        End Get
        Set(ByVal value As Integer)
            ' Moves the object so that its hit box ends at value, keeping the current height.
            Top = value - Height()
        End Set
    End Property
    Public ReadOnly Property Height() As Integer
        Get
            Return Me.Bounds.Height()
        End Get
    End Property
    Public Overridable Property Left() As Integer
        Get
            Return Me.Bounds.Left()
        End Get
        Set(ByVal value As Integer)
            If facingright Then
                xpos = value - (Me.CurrentFrame.Bounds.X - Me.CurrentFrame.Offset.X)
            Else
                xpos = value - (Me.CurrentFrame.Offset.X - Me.CurrentFrame.Bounds.Right)
            End If
        End Set
    End Property
    Public Property Right As Integer
        Get
            Return Me.Bounds.Right
        End Get
        Set(ByVal value As Integer)
            Left = value - Width()
        End Set
    End Property
    Public ReadOnly Property Size() As Size
        Get
            Return Me.Bounds.Size()
        End Get
    End Property
    Public Overridable Property Top() As Integer
        Get
            Return Me.Bounds.Top()
        End Get
        Set(ByVal value As Integer)
            ' Same inversion done vertically, where facing does not matter: setting 47 with bounds
            ' Y 3 and offset Y 6 gives Y = 50.
            ypos = value - (Me.CurrentFrame.Bounds.Y - Me.CurrentFrame.Offset.Y)
        End Set
    End Property
    Public ReadOnly Property Width() As Integer
        Get
            Return Me.Bounds.Width()
        End Get
    End Property
    Public Overridable Property Position() As PointF
        Get
            Return New PointF(xpos, ypos)
        End Get
        Set(ByVal value As PointF)
            xpos = value.X
            ypos = value.Y
        End Set
    End Property
    Public Overridable Property X() As Decimal
        Get
            Return xpos
        End Get
        Set(ByVal value As Decimal)
            xpos = value
        End Set
    End Property
    Public Overridable Property Y() As Decimal
        Get
            Return ypos
        End Get
        Set(ByVal value As Decimal)
            ypos = value
        End Set
    End Property
    ''' <summary>
    ''' The whole drawn image rectangle: the anchor sits offset pixels into the image, measured from
    ''' the mirrored side when facing left.
    ''' </summary>
    Public ReadOnly Property ImageBounds() As Rectangle
        Get
            Return New Rectangle(X - If(facingright, CurrentFrame.Offset.X, CurrentFrame(facingright).Width - CurrentFrame.Offset.X), Y - CurrentFrame.Offset.Y, CurrentFrame(facingright).Width, CurrentFrame(facingright).Height)
        End Get
    End Property
    Public ReadOnly Property CurrentImage() As Bitmap
        Get
            Return CurrentFrame.Image(facingright)
        End Get
    End Property
    Public Overridable ReadOnly Property Pushable() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property isPlayer() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property isEnemy() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property isBoss() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property hurtsPlayer() As Boolean
        Get
            ' Enemies and bosses hurt the player unless a subclass overrides this.
            Return isBoss Or isEnemy
        End Get
    End Property
    Public Overridable ReadOnly Property canAttack() As Boolean
        Get
            Return isBoss Or isEnemy
        End Get
    End Property

    Public ReadOnly Property DirectionMultiplier() As Integer
        Get
            ' Gives 1 when facing right and -1 when facing left, for scaling horizontal amounts by
            ' facing.
            Return If(facingright, 1, -1)
        End Get
    End Property
    Public ReadOnly Property Cursor() As Point
        Get
            Return Windows.Forms.Cursor.Position
        End Get
    End Property
    ''' <summary>
    ''' Starts a drag: it remembers where the mouse was and takes the object off the ground.
    ''' </summary>
    Public Overridable Sub Click(ByVal location As Point)
        clicked = True
        lastmouse = location
        ground = False
    End Sub
    Public Overridable Sub Unclick()
        clicked = False
    End Sub
    ''' <summary>
    ''' While clicked, the object moves by the cursor's movement since the previous call, so it
    ''' follows a drag one tick at a time; the animation advances on every call either way.
    ''' </summary>
    Public Overridable Sub Act()
        If clicked Then
            X = X + (Cursor.X - lastmouse.X)
            Y = Y + (Cursor.Y - lastmouse.Y)
            lastmouse = Cursor
        End If

        Animate()
    End Sub
    Public Overridable Sub Draw(ByVal gfx As Graphics)
        gfx.DrawImage(CurrentImage, AdjustRect(Me.ImageBounds))
        ' Debug overlay: a yellow previous rectangle, a lime hit box and a small lime cross at the
        ' anchor point.
        If showdebug Then
            gfx.DrawRectangle(Pens.Yellow, AdjustRect(lastpos))
            gfx.DrawRectangle(Pens.Lime, AdjustRect(Bounds))
            gfx.DrawLine(Pens.Lime, AdjustH(CInt(X) - 1), AdjustV(Y), AdjustH(CInt(X) + 1), AdjustV(Y))
            gfx.DrawLine(Pens.Lime, AdjustH(X), AdjustV(CInt(Y) - 1), AdjustH(X), AdjustV(CInt(Y) + 1))
        End If
    End Sub
    ''' <summary>
    ''' Called on the object that was touched; the base returns the default CollisionType value.
    ''' </summary>
    Public Overridable Function Hit(ByVal ObjectHit As GameObject, ByVal Side As Side) As CollisionType

    End Function
    ''' <summary>
    ''' Each frame is shown for Time calls. With 3 frames of Time 2, framenum reaches 3 on the sixth
    ''' call and the end rule applies. For Call, the frame is pulled back and AnimationEnded runs
    ''' again each time the last frame's Time elapses, until the animation changes.
    ''' </summary>
    Public Sub Animate()
        framecount += 1
        If framecount >= Me.CurrentFrame.Time Then
            framecount = 0
            framenum += 1
            If framenum >= Me.CurrentAnimation.FrameCount Then
                Select Case Me.CurrentAnimation.OnReachEnd
                    Case Animation.EndType.DoNothing
                        framenum -= 1
                    Case Animation.EndType.Loop
                        framenum = Me.CurrentAnimation.loopstart
                    ' GoTo reuses loopstart as the next animation index and starts that animation
                    ' at frame 0.
                    Case Animation.EndType.GoTo
                        framenum = 0
                        animnum = Me.CurrentAnimation.loopstart
                    Case Animation.EndType.Call
                        framenum -= 1
                        AnimationEnded(animnum)
                End Select
            End If
        End If
    End Sub
    Public Overridable Sub AnimationEnded(ByVal anim As Integer)

    End Sub
    Public Overridable Sub ChangeAnimation(ByVal num As Integer)
        ' Asking for the animation already playing does not restart it, so this can be called
        ' every tick.
        If animnum <> num Then
            framecount = 0
            framenum = 0
            animnum = num
        End If
    End Sub
    Public Function CheckCollision() As List(Of CollisionInfo)
        Dim cols As New List(Of CollisionInfo)
        ' Visible, non-minimized windows are checked first. A top or bottom hit needs strict
        ' horizontal overlap and the edge crossed since lastpos, and Continue For keeps it to one
        ' entry per window. Window edges at or beyond the matching screenbounds edge are ignored.
        For Each i In hwnds
            If Not (i.WindowObj.WindowState = FormWindowState.Minimized) And i.WindowObj.Visible Then
                If Right > i.Left And Left < i.Right Then
                    ' Side names the other thing's side: Top means this object's bottom passed its
                    ' top coming from above.
                    If Bottom >= i.Top And lastpos.Bottom <= i.lastpos.Top And i.Top > screenbounds.Top Then
                        cols.Add(New CollisionInfo(i, Side.Top, i.Hit(Me, Side.Top)))
                        Continue For
                    ElseIf Top <= i.Bottom And lastpos.Top >= i.lastpos.Bottom And i.Bottom < screenbounds.Bottom Then
                        cols.Add(New CollisionInfo(i, Side.Bottom, i.Hit(Me, Side.Bottom)))
                        Continue For
                    End If
                End If
                ' The left and right check runs only when no top or bottom hit was recorded.
                If Bottom >= i.Top And Top <= i.Bottom Then
                    If Right >= i.Left And lastpos.Right <= i.lastpos.Left And i.Left > screenbounds.Left Then
                        cols.Add(New CollisionInfo(i, Side.Left, i.Hit(Me, Side.Left)))
                    ElseIf Left <= i.Right And lastpos.Left >= i.lastpos.Right And i.Right < screenbounds.Right Then
                        cols.Add(New CollisionInfo(i, Side.Right, i.Hit(Me, Side.Right)))
                    End If
                End If
            End If
        Next
        ' Other game objects get the same tests without the screen-edge filter, plus a Middle
        ' entry when the boxes overlap but no edge was crossed.
        For i = 0 To objects.Count - 1
            If objects(i) IsNot Me Then
                If (Right > objects(i).Left And Left < objects(i).Right) Then
                    If (Bottom >= objects(i).Top And lastpos.Bottom <= objects(i).lastpos.Top) Then
                        cols.Add(New CollisionInfo(objects(i), Side.Top, objects(i).Hit(Me, Side.Top)))
                        Continue For
                    ElseIf (Top <= objects(i).Bottom And lastpos.Top >= objects(i).lastpos.Bottom) Then
                        cols.Add(New CollisionInfo(objects(i), Side.Bottom, objects(i).Hit(Me, Side.Bottom)))
                        Continue For

                    End If
                End If
                If (Bottom >= objects(i).Top And Top <= objects(i).Bottom) Then
                    If (Right >= objects(i).Left And lastpos.Right <= objects(i).lastpos.Left) Then
                        cols.Add(New CollisionInfo(objects(i), Side.Left, objects(i).Hit(Me, Side.Left)))
                        Continue For
                    ElseIf (Left <= objects(i).Right And lastpos.Left >= objects(i).lastpos.Right) Then
                        cols.Add(New CollisionInfo(objects(i), Side.Right, objects(i).Hit(Me, Side.Right)))
                        Continue For

                    End If
                End If
                If Bounds.IntersectsWith(objects(i).Bounds) Then
                    cols.Add(New CollisionInfo(objects(i), Side.Middle, objects(i).Hit(Me, Side.Middle)))
                End If
            End If
        Next
        Return cols
    End Function
    Public Overridable Sub Deleted()

    End Sub
End Class
