Public Class MonitorBump
    Inherits Monitor

    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal item As MonitorBase)
        MyBase.New(x, y, item)
    End Sub

    Public Overrides Sub Act()
        Me.Animate()

        Dim l As Boolean
        Dim r As Boolean
        Dim t As Boolean
        Dim b As Boolean

        ' Once grounded, falling is skipped and only support is rechecked.
        If ground Then GoTo checkground

        yspeed += 7 / 8

        X += xspeed
        Y += yspeed

        For Each k In CheckCollision()
            If Not isSet(k.CollisionType, CollisionType.Solid) Then Continue For
            ' A Middle overlap ends collision handling for this tick.
            If k.CollisionSide = Side.Middle Then
                Exit For
            End If

            Select Case k.CollisionSide
                Case Side.Top
                    Bottom = k.ObjectHit.Top
                    ground = True
                    yspeed = 0
                    objectstand = k.ObjectHit
                    Exit For
                Case Side.Bottom
                    Top = k.ObjectHit.Bottom
                    yspeed = 7 / 4
                Case Side.Left
                    Right = k.ObjectHit.Left
                Case Side.Right
                    Left = k.ObjectHit.Right
            End Select
        Next

        If Not ground Then Exit Sub

checkground:

        ' Without a Top contact it loses ground and its platform and starts falling next tick.
        For Each k In CheckCollision()
            If Not isSet(k.CollisionType, CollisionType.Solid) Then Continue For
            If k.CollisionSide = Side.Middle Then
                Exit For
            End If

            Select Case k.CollisionSide
                Case Side.Top
                    t = True
                Case Side.Bottom
                    b = True
                Case Side.Left
                    r = True
                Case Side.Right
                    l = True
            End Select
        Next

        If Not t Then
            ground = False
            objectstand = Nothing
        End If

        ' Side contacts nudge it 1 unit per tick away from the obstacle rather than snapping it
        ' clear.
        If l Then
            Left += 1
        End If
        If r Then
            Right -= 1
        End If
    End Sub
End Class
