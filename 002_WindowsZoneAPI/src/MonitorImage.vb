' A bitmap that rises 2 units per tick for 19 ticks, raises ReachedTop on tick 20 and marks itself
' for deletion on tick 40.
Imports System.Drawing

Public Class MonitorImage
    Inherits GameObject

    Private ticks As Integer
    Private img As Bitmap

    Public Event ReachedTop()

    Public Overrides ReadOnly Property Bounds() As System.Drawing.Rectangle
        Get
            Return Nothing
        End Get
    End Property

    Public Sub New(ByVal X As Decimal, ByVal Y As Decimal, ByVal image As Bitmap)
        Me.X = X
        Me.Y = Y
        img = image
    End Sub

    Public Overrides Sub Act()
        ticks += 1

        If ticks < 20 Then
            Y -= 2
        ElseIf ticks = 20 Then
            RaiseEvent ReachedTop()
        ElseIf ticks = 40 Then
            delete = True
        End If
    End Sub

    Public Overrides Sub Draw(ByVal gfx As System.Drawing.Graphics)
        ' Subtracting half the image size centres the bitmap on X and Y.
        gfx.DrawImage(img, AdjustH(X - img.Width / 2), AdjustV(Y - img.Height / 2), img.Width, img.Height)
    End Sub
End Class
