''' <summary>
''' Attribute that tags a class with a name, a preview bitmap and whether the class may be flipped.
''' The preview comes either from one frame of an INI animation set or from an image file.
''' </summary>
Public Class DebugEntryAttribute
    Inherits System.Attribute
    Public name As String
    Public image As Bitmap
    Public flip As Boolean
    Public Sub New(ByVal name As String, ByVal INI As String, ByVal animnum As Integer, ByVal framenum As Integer, Optional ByVal canFlip As Boolean = True)
        Me.name = name
        ' Takes the right-facing image of the chosen animation and frame, loading the INI each
        ' time the attribute is constructed.
        image = Animation.FromINI(INI).Item(animnum).Frames(framenum).Image(True)
        flip = canFlip
    End Sub
    Public Sub New(ByVal name As String, ByVal img As String, Optional ByVal canFlip As Boolean = True)
        Me.name = name
        Me.image = New Bitmap(img)
        flip = canFlip
    End Sub
End Class
<DebugEntry("Life Monitor", "1upitem.png", False)>
Public Class LifeMonitor
    Inherits MonitorBase
    Public Sub New(ByVal x As Decimal, ByVal y As Decimal, ByVal right As Boolean)
        MyBase.New(x, y, right)
        image = New Bitmap("1upitem.png")
    End Sub
    Public Overrides Sub Powerup()
        objkilled.GiveLives(1)
    End Sub
End Class
