''' <summary>
''' Marks itself for deletion as soon as it is built, reports empty bounds and draws nothing.
''' </summary>
Public Class Flicky
    Inherits GameObject
    Public Overrides ReadOnly Property Bounds() As System.Drawing.Rectangle
        Get
            Return Rectangle.Empty
        End Get
    End Property
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal)
        Me.X = x
        Me.Y = y
        Me.delete = True
    End Sub
    Public Overrides Sub Draw(ByVal gfx As System.Drawing.Graphics)

    End Sub
End Class
