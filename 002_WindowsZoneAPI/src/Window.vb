' Wraps a real desktop window as a GameObject so it takes part in collisions like other objects.
' Bounds and the position getters read curbnds, a rectangle taken from the window at construction.
' The position setters update curbnds and move the actual window to match, so moving the object
' moves the window on screen. Hit reports Solid only for sides whose solidity flags are set, Draw
' outlines those sides when debugging, and Equals matches wrappers by window handle.
Imports System.Drawing, System.Windows.Forms, ManagedWinapi, ManagedWinapi.Windows
Public Class Window
    Inherits GameObject
    Public WindowObj As ManagedWinapi.Windows.SystemWindow
    ''' <summary>
    ''' Cached bounds, read from the window in New and changed by the position setters below. Bounds
    ''' returns this cache without querying the window.
    ''' </summary>
    Public curbnds As Rectangle
    Public Overrides ReadOnly Property Bounds() As Rectangle
        Get
            Return curbnds
        End Get
    End Property
    Public Overrides ReadOnly Property Pushable() As Boolean
        Get
            Return WindowObj.Movable
        End Get
    End Property
    Public Overrides Property Position() As System.Drawing.PointF
        Get
            Return curbnds.Location
        End Get
        Set(ByVal value As System.Drawing.PointF)
            ' Point.Round snaps the fractional game position to whole pixels before the window is
            ' moved there.
            curbnds.Location = Point.Round(value)
            WindowObj.Location = curbnds.Location
        End Set
    End Property
    Public Overrides Property X() As Decimal
        Get
            Return curbnds.X
        End Get
        Set(ByVal value As Decimal)
            curbnds.X = value
            WindowObj.Location = New Point(value, curbnds.Y)
        End Set
    End Property
    Public Overrides Property Y() As Decimal
        Get
            Return curbnds.Y
        End Get
        Set(ByVal value As Decimal)
            curbnds.Y = value
            WindowObj.Location = New Point(curbnds.X, value)
        End Set
    End Property
    Public Sub New(ByVal wnd As SystemWindow)
        WindowObj = wnd
        curbnds = WindowObj.Rectangle.ToRectangle()
        lastpos = curbnds
    End Sub
    Public Overrides Sub Draw(ByVal gfx As System.Drawing.Graphics)
        ' Debug lines are skipped for hidden or minimized windows, and an edge lying on or beyond
        ' the matching screenbounds edge is not drawn.
        If showdebug And WindowObj.Visible And Not WindowObj.WindowState = FormWindowState.Minimized Then
            If leftsolid And Left > screenbounds.Left Then gfx.DrawLine(Pens.Red, AdjustH(Left), AdjustV(Top), AdjustH(Left), AdjustV(Bottom))
            If rightsolid And Right < screenbounds.Right Then gfx.DrawLine(Pens.Red, AdjustH(Right), AdjustV(Top), AdjustH(Right), AdjustV(Bottom))
            If topsolid And Top > screenbounds.Top Then gfx.DrawLine(Pens.Red, AdjustH(Left), AdjustV(Top), AdjustH(Right), AdjustV(Top))
            If bottomsolid And Bottom < screenbounds.Bottom Then gfx.DrawLine(Pens.Red, AdjustH(Left), AdjustV(Bottom), AdjustH(Right), AdjustV(Bottom))
        End If
    End Sub
    Public Overrides Function Hit(ByVal ObjectHit As WindowsZoneAPI.GameObject, ByVal Side As WindowsZoneAPI.Side) As WindowsZoneAPI.CollisionType
        Select Case Side
            Case Module1.Side.Left
                If leftsolid Then Return CollisionType.Solid
            Case Module1.Side.Right
                If rightsolid Then Return CollisionType.Solid
            Case Module1.Side.Top
                If topsolid Then Return CollisionType.Solid
            Case Module1.Side.Bottom
                If bottomsolid Then Return CollisionType.Solid
        End Select
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim w = TryCast(obj, Window)
        If w IsNot Nothing Then
            ' Compares native handles, so two wrappers created for the same window are equal.
            Return WindowObj.HWnd = w.WindowObj.HWnd
        End If
    End Function
End Class
