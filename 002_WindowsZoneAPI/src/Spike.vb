''' <summary>
''' A Motobug variant with the spike animation set. It returns Hurt to any touching player, except
''' that a rolling player meeting it on a side other than Top destroys it, spawns an ExplosionFlicky
''' and gets Rebound. Enemies get Solid.
''' </summary>
<DebugEntry("Spike", "spike.ini", 0, 0, True)> _
Public Class Spike

    Inherits Motobug

    Public Sub New(ByVal X As Decimal, ByVal Y As Decimal, ByVal right As Boolean)
        MyBase.New(X, Y, right)
        animationset = Animation.FromINI("spike.ini")
    End Sub

    Public Overloads Overrides Function Hit(ByVal ObjectHit As GameObject, ByVal Side As Side) As CollisionType
        If ObjectHit.isPlayer Then
            With DirectCast(ObjectHit, Player)
                If .rolling And (Not Side = Module1.Side.Top) Then
                    CreateObject(New ExplosionFlicky(X, Y))
                    delete = True
                    Return CollisionType.Rebound
                Else
                    Return CollisionType.Hurt
                End If
            End With
        ElseIf ObjectHit.isEnemy Then
            Return CollisionType.Solid
        End If
    End Function
End Class
