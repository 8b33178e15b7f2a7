''' <summary>
''' Explosion plays a sound, runs animation 0 from explosion.ini and can draw it scaled.
''' ExplosionFlicky spawns a Flicky and an Explosion at one point and then marks itself for
''' deletion.
''' </summary>
Public Class Explosion
    Inherits GameObject
    Private scale As Decimal = 1
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal)
        animationset = Animation.FromINI("explosion.ini")
        Me.X = x
        Me.Y = y
        PlaySound("explode.wav")
        ChangeAnimation(0)
    End Sub
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal scale As Decimal)
        animationset = Animation.FromINI("explosion.ini")
        Me.X = x
        Me.Y = y
        PlaySound("explode.wav")
        ChangeAnimation(0)
        Me.scale = scale
    End Sub
    Public Overrides Sub Draw(ByVal gfx As Graphics)
        ' Scales about the anchor: offset 10, width 20, scale 2 and X 100 give a 40-pixel image
        ' starting at 80. Drawing also advances the animation.
        gfx.DrawImage(CurrentImage, AdjustRect(New Rectangle(X - If(facingright, CurrentFrame.Offset.X, CurrentFrame(facingright).Width - CurrentFrame.Offset.X) * scale, Y - CurrentFrame.Offset.Y * scale, CurrentFrame(facingright).Width * scale, CurrentFrame(facingright).Height * scale)))
        Animate()
    End Sub
    ''' <summary>
    ''' Reached only for animations whose end type is Call; the explosion then marks itself for
    ''' deletion.
    ''' </summary>
    Public Overrides Sub AnimationEnded(ByVal anim As Integer)
        Me.delete = True
    End Sub
End Class
Public Class ExplosionFlicky
    Inherits GameObject
    Public Overrides ReadOnly Property Bounds() As System.Drawing.Rectangle
        Get
            Return Rectangle.Empty
        End Get
    End Property
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal)
        CreateObject(New Flicky(x, y))
        CreateObject(New Explosion(x, y))
        Me.delete = True
    End Sub
    Public Overrides Sub Draw(ByVal gfx As System.Drawing.Graphics)

    End Sub
End Class
