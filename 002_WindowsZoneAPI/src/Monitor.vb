''' <summary>
''' A monitor placed at x, y that holds a power-up item.
''' </summary>
Public Class Monitor
    Inherits GameObject
    Public item As MonitorBase
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal item As MonitorBase)
        Me.X = x
        Me.Y = y
        Me.item = item
    End Sub
End Class
