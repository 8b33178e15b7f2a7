''' <summary>
''' Moves a Monitor under gravity and settles it on solid objects each tick, after animating it.
''' While airborne it adds 7/8 to yspeed, applies both speeds, then pushes out of each solid hit:
''' landing on a Top side sets ground, zeroes yspeed, records objectstand and stops the scan, while
''' a Bottom hit pushes it below the object with yspeed 7/4. Once grounded, including a landing in
''' this same tick, a second collision pass records which sides touch. With no Top contact it loses
''' ground and objectstand; a Left or Right contact nudges it one unit away. A Middle hit ends
''' either scan early.
''' </summary>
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

        If ground Then GoTo checkground

        yspeed += 7 / 8

        X += xspeed
        Y += yspeed

        For Each info In CheckCollision()
            If Not isSet(info.CollisionType, CollisionType.Solid) Then Continue For
            If info.CollisionSide = Side.Middle Then
                Exit For
            End If

            Select Case info.CollisionSide
                Case Side.Top
                    Bottom = info.ObjectHit.Top
                    ground = True
                    yspeed = 0
                    objectstand = info.ObjectHit
                    Exit For
                Case Side.Bottom
                    Top = info.ObjectHit.Bottom
                    yspeed = 7 / 4
                Case Side.Left
                    Right = info.ObjectHit.Left
                Case Side.Right
                    Left = info.ObjectHit.Right
            End Select
        Next

        If Not ground Then Exit Sub

checkground:

        For Each info In CheckCollision()
            If Not isSet(info.CollisionType, CollisionType.Solid) Then Continue For
            If info.CollisionSide = Side.Middle Then
                Exit For
            End If

            Select Case info.CollisionSide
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

        If l Then
            Left += 1
        End If
        If r Then
            Right -= 1
        End If
    End Sub
End Class
